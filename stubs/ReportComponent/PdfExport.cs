// Stand-in for the report component's PdfExport (section-report PDF export), written for this project.
// Writes the laid-out pages with PDFsharp (the page walk of SectionDocument.cs), in the IPA Gothic font so that
// Japanese text stays readable.
using System.IO;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;

namespace GrapeCity.ActiveReports.Export.Pdf.Section
{
    public partial class PdfExport
    {
        public bool Pagination { get; set; }

        public void Export(SectionDocument document, string filePath) => Write(document.Pages, filePath);

        public void Export(PageDocument document, string filePath) => Write(document.Render(), filePath);

        private static void Write(PagesCollection pages, string filePath)
        {
            if (GlobalFontSettings.FontResolver == null) GlobalFontSettings.FontResolver = new IpaFontResolver();
            using (var pdf = new PdfDocument())
            {
                for (int i = 0; i < pages.Count; i++)
                {
                    var p = pages[i];
                    var pp = pdf.AddPage();
                    pp.Width = XUnit.FromMillimeter(p.Width);
                    pp.Height = XUnit.FromMillimeter(p.Height);
                    using (var g = XGraphics.FromPdfPage(pp))
                        new PdfPageDrawing(g).Draw(p);
                }
                pdf.Save(filePath);
            }
        }

        /// <summary>The shared page walk on a PDF page, in points.</summary>
        private sealed class PdfPageDrawing : PageDrawing
        {
            private readonly XGraphics _g;
            private XFont _font;

            public PdfPageDrawing(XGraphics g) { _g = g; }

            protected override double PerMm => 72.0 / 25.4;

            protected override void Font(float size) => _font = new XFont(IpaFontResolver.Family, size);

            protected override double LineHeight => _font.GetHeight();

            protected override double Measure(string text) => _g.MeasureString(text, _font).Width;

            protected override void Text(string text, string align, double x, double y, double width, double height)
            {
                var fmt = align == "Center" ? XStringFormats.TopCenter : align == "Right" ? XStringFormats.TopRight : XStringFormats.TopLeft;
                _g.DrawString(text, _font, XBrushes.Black, new XRect(x, y, width, height), fmt);
            }

            protected override void Line(System.Drawing.Color c, double x1, double y1, double x2, double y2)
                => _g.DrawLine(new XPen(XColor.FromArgb(c.ToArgb()), 0.5), x1, y1, x2, y2);
        }

        /// <summary>Gives PDFsharp the one font the reports use: IPA Gothic from the system font folder.</summary>
        private sealed class IpaFontResolver : IFontResolver
        {
            internal const string Family = "IPAGothic";
            private const string FontFile = "/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf";

            public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic) => new FontResolverInfo(Family);

            public byte[] GetFont(string faceName) => File.ReadAllBytes(FontFile);
        }
    }
}
