/*
 * Base for page views that draw themselves onto a Graphics. Each subclass supplies Render, and the
 * base turns a view into a cached form chosen by format.
 */
using System.Drawing;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Implementation;
using Point = GrapeCity.Viewer.Common.Point;
namespace GrapeCity.ActiveReports.Viewer.Win.Rendering
{
	abstract class GraphicsPageView : PageView, IGraphicsRenderer
	{
		/// <summary>
		/// Screen DPI is measured on first use and then shared by every instance.
		/// </summary>
		private static Point? _resolution;
		public abstract void Render(Graphics graphics);
		public static Point ScreenResolution
		{
			get 
			{
				if (!_resolution.HasValue)
				{
					using (var bitmap = new Bitmap(1, 1))
					using (var graphics = Graphics.FromImage(bitmap))
					{
						// Read from a Graphics of the bitmap: under Mono (libgdiplus) a new bitmap's own
						// resolution is 0.
						_resolution = new Point(graphics.DpiX, graphics.DpiY);
					}
				}
				return _resolution.Value;
			}
		}
		public override CachedPageView AsCachable(CacheFormat format)
		{
			// Metafile and Bitmap have cached forms, with the bitmap made at screen resolution;
			// any other format throws.
			switch (format)
			{
				case CacheFormat.Metafile:
					return new MetafileCachedPageView(this);
				case CacheFormat.Bitmap:
					return new BitmapCachedPageView(this, ScreenResolution);
				default:
					throw new System.NotImplementedException("Caching for this format is not implemented");
			}
		}
	}
}
