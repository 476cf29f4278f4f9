// Stand-in for the report component's SectionDocument, its page collection and Page, written for this project.
// A page holds laid-out text items; positions in millimetres from the page's top left corner.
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
}
