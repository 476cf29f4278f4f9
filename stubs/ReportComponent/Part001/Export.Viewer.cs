// Stand-in for the report component's export and rendering interfaces used by the viewer
// (GrapeCity.ActiveReports.Export.IDocumentExportEx, GrapeCity.ActiveReports.Extensibility.Rendering.
// IRenderingExtension, GrapeCity.ActiveReports.Extensibility.Rendering.IO.StreamProvider), written for this
// project from what part 001 calls. PdfExport (../PdfExport.cs) is such an export filter.
//
// A page range is a list of pages and spans separated by commas, counted from 1: "2", "1-3,5", "4-" (to the
// end). Empty or null means all pages; pages past the end are left out.
using System;
using System.Collections.Specialized;
using System.IO;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.Extensibility.Rendering;
using GrapeCity.ActiveReports.Extensibility.Rendering.IO;

namespace GrapeCity.ActiveReports.Export
{
    /// <summary>Writes the pages of a document in a page range to a file or a stream.</summary>
    public interface IDocumentExportEx
    {
        void Export(SectionDocument document, string filePath, string pageRange);

        void Export(SectionDocument document, Stream stream, string pageRange);

        void Export(PageDocument document, string filePath, string pageRange);

        void Export(PageDocument document, Stream stream, string pageRange);
    }

    internal static class PageRange
    {
        public static PagesCollection Select(PagesCollection pages, string range)
        {
            if (string.IsNullOrWhiteSpace(range))
                return pages;
            var selected = new PagesCollection();
            foreach (var part in range.Split(','))
            {
                var ends = part.Split('-');
                var from = int.Parse(ends[0].Trim());
                var to = ends.Length == 1 ? from : ends[1].Trim().Length == 0 ? pages.Count : int.Parse(ends[1].Trim());
                for (var i = Math.Max(from, 1); i <= Math.Min(to, pages.Count); i++)
                    selected.Add(pages[i - 1]);
            }
            return selected;
        }
    }
}

namespace GrapeCity.ActiveReports.Export.Pdf.Section
{
    public partial class PdfExport : IDocumentExportEx
    {
        public void Export(SectionDocument document, string filePath, string pageRange) => Write(PageRange.Select(document.Pages, pageRange), filePath);

        public void Export(SectionDocument document, Stream stream, string pageRange) => Write(PageRange.Select(document.Pages, pageRange), stream);

        public void Export(PageDocument document, string filePath, string pageRange) => Write(PageRange.Select(document.Render(), pageRange), filePath);

        public void Export(PageDocument document, Stream stream, string pageRange) => Write(PageRange.Select(document.Render(), pageRange), stream);

        private static void Write(PagesCollection pages, Stream stream)
        {
            var file = Path.GetTempFileName();
            try
            {
                Write(pages, file);
                using (var written = File.OpenRead(file))
                    written.CopyTo(stream);
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}

namespace GrapeCity.ActiveReports.Extensibility.Rendering
{
    /// <summary>Renders laid-out pages to the streams a StreamProvider hands out.</summary>
    public interface IRenderingExtension
    {
        void Render(PagesCollection pages, StreamProvider streams, NameValueCollection settings);
    }
}

namespace GrapeCity.ActiveReports.Extensibility.Rendering.IO
{
    /// <summary>Hands out the stream a rendering writes its output to.</summary>
    public abstract class StreamProvider
    {
        public abstract Stream GetPrimaryStream();
    }
}

namespace GrapeCity.ActiveReports.Document
{
    public partial class PageDocument
    {
        /// <summary>Lays the report out (asking for its data) and lets the extension render the pages.</summary>
        public void Render(IRenderingExtension extension, StreamProvider streams, NameValueCollection settings)
        {
            extension.Render(Render(), streams, settings);
        }
    }
}
