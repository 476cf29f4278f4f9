// Stand-in for what the viewer uses of the report component's section document (GrapeCity.ActiveReports.Document:
// SectionDocument state, events and UserPreferences; GrapeCity.ActiveReports.Document.Section: page identity and
// annotations, StateChangedArgs, State and the picture items of a page), written for this project from what
// part 001 calls. Adds to the SectionDocument, PagesCollection and Page in ../SectionDocument.cs. The document
// is also the page document and renderer that part 001's DocumentPrinter prints: each page drawn on the
// printer's Graphics by the page walk the PDF export uses (PageDrawing), text in IPA Gothic.
using System;
using System.Drawing;
using System.IO;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.Document.Section.Annotations;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Implementation;
using GrapeCity.Viewer.Common.Model;

namespace GrapeCity.ActiveReports.Document
{
    public partial class SectionDocument : IDisposable, IPageDocument, IDocumentRenderer
    {
        /// <summary>True while a report is laying out pages into the document.</summary>
        public bool InProgress { get; private set; }

        public UserPreferences UserPreferences { get; } = new UserPreferences();

        public event EventHandler<StateChangedArgs> StateChanged;

        public event EventHandler SearchResultChanged;

        /// <summary>Drops the document's own find-text selection and tells the listeners.</summary>
        public void ClearFindTextSelection()
        {
            SearchResultChanged?.Invoke(this, EventArgs.Empty);
        }

        internal void SetState(State state)
        {
            InProgress = state == State.Running;
            StateChanged?.Invoke(this, new StateChangedArgs(state));
        }

        public void Dispose()
        {
            Pages.List.Clear();
        }

        /// <summary>The page's paper: its size in inches, landscape when wider than high.</summary>
        public DocumentPage GetPage(int pageIndex)
        {
            var page = Pages[pageIndex];
            return new DocumentPage(new PaperInfo(new GrapeCity.Viewer.Common.Size(page.Width / 25.4, page.Height / 25.4), page.Width > page.Height));
        }

        public PageView RenderPage(int pageIndex) => new SectionPageView(Pages[pageIndex]);
    }

    /// <summary>How the document shows hyperlinks.</summary>
    public class UserPreferences
    {
        public Color HyperLinkBackColor { get; set; } = Color.Transparent;
        public Color HyperLinkForeColor { get; set; } = Color.Blue;
        public bool HyperLinkUnderline { get; set; } = true;
        public bool UseHyperLinkSettings { get; set; }
    }
}

namespace GrapeCity.ActiveReports.Document.Section
{
    public partial class PagesCollection
    {
        /// <summary>Raised after a page is added or inserted.</summary>
        public event EventHandler Changed;

        internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
    }

    public partial class Page
    {
        public Guid Identifier { get; } = Guid.NewGuid();

        public AnnotationCollection Annotations { get; } = new AnnotationCollection();
    }

    /// <summary>A page drawn on a Graphics at its DpiX and DpiY (see Rendering.cs); not cached, as
    /// the printer draws it directly.</summary>
    internal sealed class SectionPageView : PageView, IGraphicsRenderer
    {
        private readonly Page _page;

        public SectionPageView(Page page) { _page = page; }

        public override GrapeCity.Viewer.Common.Size Size => new GrapeCity.Viewer.Common.Size(_page.Width / 25.4, _page.Height / 25.4);

        public override CachedPageView AsCachable(CacheFormat format) => throw new NotSupportedException();

        public void Render(Graphics graphics)
        {
            var state = graphics.Save();
            graphics.ScaleTransform(graphics.DpiX / 25.4f, graphics.DpiY / 25.4f);
            new GraphicsPageDrawing(graphics).Draw(_page);
            graphics.Restore(state);
        }
    }

    /// <summary>The page walk on a Graphics scaled to millimetres; fonts and pens are sized in millimetres.</summary>
    internal sealed class GraphicsPageDrawing : PageDrawing
    {
        private const float MmPerPt = 25.4f / 72;
        private readonly Graphics _g;
        private Font _font;

        public GraphicsPageDrawing(Graphics g) { _g = g; }

        protected override double PerMm => 1;

        protected override void Font(float size)
        {
            _font?.Dispose();
            _font = new Font("IPAGothic", size * MmPerPt, GraphicsUnit.World);
        }

        protected override double LineHeight => _font.Size * _font.FontFamily.GetLineSpacing(FontStyle.Regular) / _font.FontFamily.GetEmHeight(FontStyle.Regular);

        protected override double Measure(string text) => _g.MeasureString(text, _font, PointF.Empty, StringFormat.GenericTypographic).Width;

        protected override void Text(string text, string align, double x, double y, double width, double height)
        {
            var alignment = align == "Center" ? StringAlignment.Center : align == "Right" ? StringAlignment.Far : StringAlignment.Near;
            using (var format = new StringFormat(StringFormat.GenericTypographic) { Alignment = alignment, FormatFlags = StringFormatFlags.NoWrap | StringFormatFlags.NoClip })
                _g.DrawString(text, _font, Brushes.Black, new RectangleF((float)x, (float)y, (float)width, (float)height), format);
        }

        protected override void Line(Color color, double x1, double y1, double x2, double y2)
        {
            using (var pen = new Pen(color, 0.5f * MmPerPt))
                _g.DrawLine(pen, (float)x1, (float)y1, (float)x2, (float)y2);
        }
    }

    public enum State
    {
        Running,
        DocumentAvailable,
    }

    public class StateChangedArgs : EventArgs
    {
        public StateChangedArgs(State state)
        {
            State = state;
        }

        public State State { get; }
    }

    /// <summary>A picture on a page, held as its file bytes or as a link to the file.</summary>
    public abstract class ResourcedCanvasItem
    {
        private readonly byte[] _data;
        private readonly string _path;

        protected ResourcedCanvasItem(RectangleF bounds, byte[] data, string path)
        {
            Bounds = bounds;
            _data = data;
            _path = path;
        }

        public RectangleF Bounds { get; }

        public ImageResource GetImage() => new ImageResource(_data != null ? Image.FromStream(new MemoryStream(_data)) : Image.FromFile(_path));
    }

    public sealed class ImageResource
    {
        public ImageResource(Image image)
        {
            Image = image;
        }

        public Image Image { get; }
    }

    public class JPEGImage : ResourcedCanvasItem
    {
        public JPEGImage(RectangleF bounds, byte[] data) : base(bounds, data, null) { }
    }

    public class PngImage : ResourcedCanvasItem
    {
        public PngImage(RectangleF bounds, byte[] data) : base(bounds, data, null) { }
    }

    public class EnhMeta : ResourcedCanvasItem
    {
        public EnhMeta(RectangleF bounds, byte[] data) : base(bounds, data, null) { }
    }

    public class JPEGLink : ResourcedCanvasItem
    {
        public JPEGLink(RectangleF bounds, string path) : base(bounds, null, path) { }
    }

    public class PngLink : ResourcedCanvasItem
    {
        public PngLink(RectangleF bounds, string path) : base(bounds, null, path) { }
    }

    public class EnhMetaLink : ResourcedCanvasItem
    {
        public EnhMetaLink(RectangleF bounds, string path) : base(bounds, null, path) { }
    }
}
