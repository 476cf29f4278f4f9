// Stand-in for the viewer's page rendering types (GrapeCity.Viewer.Common: PageView, IGraphicsRenderer and the
// cached page views; GrapeCity.Viewer.Common.Model: IPageDocument, IDocumentRenderer), written for this project
// from what part 001 calls. A renderer draws a page with one graphics unit per device pixel (Graphics.DpiX/DpiY
// per inch); page sizes are in inches.
using System.Drawing;
using System.Drawing.Imaging;
using GrapeCity.Viewer.Common.Implementation;

namespace GrapeCity.Viewer.Common
{
    /// <summary>A rendered page.</summary>
    public abstract class PageView
    {
        public abstract Size Size { get; }

        /// <summary>A copy of the page that can be drawn again without rendering it again.</summary>
        public abstract CachedPageView AsCachable(CacheFormat format);
    }

    public interface IGraphicsRenderer
    {
        void Render(Graphics graphics);
    }

    public enum CacheFormat
    {
        Metafile,
        Bitmap,
    }
}

namespace GrapeCity.Viewer.Common.Implementation
{
    /// <summary>A page recorded once; Render draws the record at the page's size.</summary>
    public abstract class CachedPageView : PageView, IGraphicsRenderer
    {
        private readonly Size _size;

        protected CachedPageView(PageView page)
        {
            _size = page.Size;
        }

        public override Size Size => _size;

        public override CachedPageView AsCachable(CacheFormat format) => this;

        public abstract void Render(Graphics graphics);
    }

    /// <summary>Keeps the page's drawing as vector commands.</summary>
    public sealed class MetafileCachedPageView : CachedPageView
    {
        private readonly Metafile _metafile;

        public MetafileCachedPageView(PageView page) : base(page)
        {
            using (var bitmap = new Bitmap(1, 1))
            using (var reference = Graphics.FromImage(bitmap))
            {
                var hdc = reference.GetHdc();
                try
                {
                    var frame = new RectangleF(0, 0, (float)page.Size.Width, (float)page.Size.Height);
                    _metafile = new Metafile(hdc, frame, MetafileFrameUnit.Inch, EmfType.EmfPlusDual);
                }
                finally
                {
                    reference.ReleaseHdc(hdc);
                }
            }
            using (var g = Graphics.FromImage(_metafile))
                ((IGraphicsRenderer)page).Render(g);
        }

        public override void Render(Graphics graphics) => graphics.DrawImage(_metafile, 0, 0);
    }

    /// <summary>Keeps the page as a picture at the given resolution (dots per inch).</summary>
    public sealed class BitmapCachedPageView : CachedPageView
    {
        private readonly Bitmap _bitmap;

        public BitmapCachedPageView(PageView page, Point resolution) : base(page)
        {
            var pixels = page.Size.Scale(resolution.X, resolution.Y).ToSystemRound();
            _bitmap = new Bitmap(System.Math.Max(1, pixels.Width), System.Math.Max(1, pixels.Height));
            _bitmap.SetResolution((float)resolution.X, (float)resolution.Y);
            using (var g = Graphics.FromImage(_bitmap))
            {
                g.Clear(Color.White);
                ((IGraphicsRenderer)page).Render(g);
            }
        }

        public override void Render(Graphics graphics) => graphics.DrawImage(_bitmap, 0, 0);
    }
}

namespace GrapeCity.Viewer.Common.Model
{
    /// <summary>The pages of a document with their paper.</summary>
    public interface IPageDocument
    {
        DocumentPage GetPage(int pageIndex);
    }

    public class DocumentPage
    {
        public DocumentPage(PaperInfo paperInfo)
        {
            PaperInfo = paperInfo;
        }

        public PaperInfo PaperInfo { get; }
    }

    public class PaperInfo
    {
        public PaperInfo(GrapeCity.Viewer.Common.Size sizeIn, bool isLandscape)
        {
            SizeIn = sizeIn;
            IsLandscape = isLandscape;
        }

        /// <summary>Paper size in inches.</summary>
        public GrapeCity.Viewer.Common.Size SizeIn { get; }

        public bool IsLandscape { get; }
    }

    public interface IDocumentRenderer
    {
        PageView RenderPage(int pageIndex);
    }
}
