// Stand-in for the report component's PdfExport (section-report PDF export), written for this project.
// Writes the laid-out pages with PDFsharp, in the IPA Gothic font so that Japanese text stays readable.
using System;
using System.Collections.Generic;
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

        private static double Pt(float mm) => mm * 72.0 / 25.4;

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
                        foreach (var t in p.Items) Draw(g, t, p.Width);
                }
                pdf.Save(filePath);
            }
        }

        private static void Draw(XGraphics g, TextItem t, float pageWidth)
        {
            float w = t.Width > 0 ? t.Width : pageWidth - t.Left;
            var rect = new XRect(Pt(t.Left), Pt(t.Top), Pt(w), Pt(t.Height > 0 ? t.Height : t.FontSize * 0.5f));
            if (t.Text.Length > 0)
            {
                // lines broken by character, as Japanese text has no spaces; the block is centred vertically
                var font = new XFont(IpaFontResolver.Family, t.FontSize > 0 ? t.FontSize : 9);
                double pad = Pt(0.5f), width = rect.Width - 2 * pad, lh = font.GetHeight();
                var lines = new List<string>();
                foreach (var para in t.Text.Replace("\r\n", "\n").Split('\n'))
                {
                    var line = "";
                    foreach (char ch in para)
                    {
                        if (line.Length > 0 && !char.IsLowSurrogate(ch) && g.MeasureString(line + ch, font).Width > width)
                        {
                            lines.Add(line);
                            line = "";
                        }
                        line += ch;
                    }
                    lines.Add(line);
                }
                var fmt = t.Align == "Center" ? XStringFormats.TopCenter : t.Align == "Right" ? XStringFormats.TopRight : XStringFormats.TopLeft;
                double y = rect.Top + Math.Max(0, (rect.Height - lines.Count * lh) / 2);
                foreach (var line in lines)
                {
                    g.DrawString(line, font, XBrushes.Black, new XRect(rect.Left + pad, y, width, lh), fmt);
                    y += lh;
                }
            }
            var s = t.BorderSides;
            if (s.IndexOf('T') >= 0) Line(g, t.TopColor, rect.Left, rect.Top, rect.Right, rect.Top);
            if (s.IndexOf('B') >= 0) Line(g, t.BottomColor, rect.Left, rect.Bottom, rect.Right, rect.Bottom);
            if (s.IndexOf('L') >= 0) Line(g, System.Drawing.Color.Black, rect.Left, rect.Top, rect.Left, rect.Bottom);
            if (s.IndexOf('R') >= 0) Line(g, System.Drawing.Color.Black, rect.Right, rect.Top, rect.Right, rect.Bottom);
        }

        private static void Line(XGraphics g, System.Drawing.Color c, double x1, double y1, double x2, double y2)
            => g.DrawLine(new XPen(XColor.FromArgb(c.ToArgb()), 0.5), x1, y1, x2, y2);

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
