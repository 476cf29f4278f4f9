// Stand-in for the report component's SectionDocument, its page collection and Page, written for this project.
// A page holds laid-out text items; positions in millimetres from the page's top left corner. PageDrawing
// walks a page's items for the surfaces that draw it: the PDF export and the printed page (Part001).
using System;
using System.Collections.Generic;
using System.Drawing;

namespace GrapeCity.ActiveReports.Document
{
    public partial class SectionDocument
    {
        public Section.PagesCollection Pages { get; } = new Section.PagesCollection();
    }
}

namespace GrapeCity.ActiveReports.Document.Section
{
    public partial class PagesCollection
    {
        internal readonly List<Page> List = new List<Page>();

        public int Count => List.Count;
        public Page this[int index] => List[index];
        internal void Add(Page page) { List.Add(page); OnChanged(); }
        public void Insert(int index, Page page) { List.Insert(index, page); OnChanged(); }
    }

    public partial class Page
    {
        internal float Width = 210f, Height = 297f;
        internal readonly List<TextItem> Items = new List<TextItem>();

        public Page Clone()
        {
            var p = new Page { Width = Width, Height = Height };
            foreach (var i in Items) p.Items.Add(i.Clone());
            return p;
        }
    }

    /// <summary>One laid-out text: where it sits, its text, and the sides of its box drawn with their colours.</summary>
    internal sealed class TextItem
    {
        internal string Text = "";
        internal float Left, Top, Width, Height;
        internal float FontSize = 9f;
        internal string Align = "Left";
        internal string BorderSides = "";
        internal Color TopColor = Color.Black, BottomColor = Color.Black;

        internal TextItem Clone() => (TextItem)MemberwiseClone();
    }

    /// <summary>Draws a page's text items on a surface: each text in lines broken by character, as Japanese
    /// text has no spaces, the block centred vertically in its box, then the sides of the box. A surface gives
    /// its units per millimetre, its font (sized in points), measuring and drawing.</summary>
    internal abstract class PageDrawing
    {
        protected abstract double PerMm { get; }
        protected abstract void Font(float size);
        protected abstract double LineHeight { get; }
        protected abstract double Measure(string text);
        protected abstract void Text(string text, string align, double x, double y, double width, double height);
        protected abstract void Line(Color color, double x1, double y1, double x2, double y2);

        internal void Draw(Page page)
        {
            foreach (var t in page.Items) Draw(t, page.Width);
        }

        private void Draw(TextItem t, float pageWidth)
        {
            float w = t.Width > 0 ? t.Width : pageWidth - t.Left;
            double left = t.Left * PerMm, top = t.Top * PerMm, right = left + w * PerMm;
            double bottom = top + (t.Height > 0 ? t.Height : t.FontSize * 0.5f) * PerMm;
            if (t.Text.Length > 0)
            {
                Font(t.FontSize > 0 ? t.FontSize : 9);
                double pad = 0.5 * PerMm, width = right - left - 2 * pad, lh = LineHeight;
                var lines = new List<string>();
                foreach (var para in t.Text.Replace("\r\n", "\n").Split('\n'))
                {
                    var line = "";
                    foreach (char ch in para)
                    {
                        if (line.Length > 0 && !char.IsLowSurrogate(ch) && Measure(line + ch) > width)
                        {
                            lines.Add(line);
                            line = "";
                        }
                        line += ch;
                    }
                    lines.Add(line);
                }
                double y = top + Math.Max(0, (bottom - top - lines.Count * lh) / 2);
                foreach (var line in lines)
                {
                    Text(line, t.Align, left + pad, y, width, lh);
                    y += lh;
                }
            }
            var s = t.BorderSides;
            if (s.IndexOf('T') >= 0) Line(t.TopColor, left, top, right, top);
            if (s.IndexOf('B') >= 0) Line(t.BottomColor, left, bottom, right, bottom);
            if (s.IndexOf('L') >= 0) Line(Color.Black, left, top, left, bottom);
            if (s.IndexOf('R') >= 0) Line(Color.Black, right, top, right, bottom);
        }
    }
}
