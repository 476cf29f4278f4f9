/*
 * Prints a page document through a printer by splitting each report page into paper-sized tiles.
 * Print builds a lazy sequence of tiles over the printer's page range, moves a shared enumerator
 * to the first tile, and then hooks the printer's page-settings and print-page events. Both
 * handlers read the enumerator's current tile. The print-page handler then advances the enumerator
 * and reports whether more tiles remain. Pages are rendered only as the enumerator reaches them.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Linq;
using System.Security;
using System.Threading;
using GrapeCity.ActiveReports.Viewer.Win.Rendering;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Model;
namespace GrapeCity.ActiveReports.Viewer.Win.Printing
{
	internal sealed class DocumentPrinter
	{
		public const double PaperSizeEpsilon = 0.01;
		private readonly IPageDocument _pageDocument;
		private readonly IDocumentRenderer _documentRenderer;
		private readonly Extensibility.Printing.Printer _printer;
		/// <summary>
		/// Shared by Print and both event handlers; Current is the tile being printed.
		/// </summary>
		private IEnumerator<PrintPage> _pagesEnumerator;
		public DocumentPrinter(IPageDocument pageDocument, IDocumentRenderer documentRenderer, Extensibility.Printing.Printer printer)
		{
			_pageDocument = pageDocument;
			_documentRenderer = documentRenderer;
			_printer = printer;
		}
		public void Print(bool async)
		{
			// The same body runs on a new thread or inline. In both modes, errors go to
			// HandleAsyncPrintingError and the handlers are detached afterwards.
			ThreadStart start = () => 
			{
				try
				{
					_pagesEnumerator = GetPrintPages().GetEnumerator();
					// Moving to the first tile gives the handlers a current tile. An empty range
					// prints nothing and never starts the printer.
					if (!_pagesEnumerator.MoveNext())
					{
						return;
					}
					_printer.QueryPageSettings += OnQueryPageSettings;
					_printer.PrintPage += OnPrintPage;
					_printer.Print();
				}
				catch (Exception ex)
				{
					_printer.HandleAsyncPrintingError(ex);
				}
				finally
				{
					_printer.PrintPage -= OnPrintPage;
					_printer.QueryPageSettings -= OnQueryPageSettings;
				}
			};
			if (async)
			{
				var t = new Thread(start);
				// The apartment state can only be set before Start.
				t.SetApartmentState(ApartmentState.STA);
				t.Start();
			}
			else start();
		}
		private void OnQueryPageSettings(object sender, QueryPageSettingsEventArgs e)
		{
			var page = _pagesEnumerator.Current;
			// A null tile prints portrait.
			e.PageSettings.Landscape = page != null && page.Landscape;
		}
		private IEnumerable<PageViewInfo> GetPageViewsInRange()
		{
			// FromPage is 1-based while rendering uses 0-based indexes. Any PrintRange other than
			// AllPages ends at ToPage.
			int currentPrintingPage = _printer.PrinterSettings.FromPage - 1;
			while (!IsPageInRange(currentPrintingPage))
			{
				var pageView = _documentRenderer.RenderPage(currentPrintingPage);
				var page = _pageDocument != null ? _pageDocument.GetPage(currentPrintingPage) : null;
				// Uses the document page's paper size and orientation when the document has that
				// page; otherwise it uses the rendered view's size and portrait.
				yield return new PageViewInfo(pageView, page == null ? pageView.Size : page.PaperInfo.SizeIn, page != null && page.PaperInfo.IsLandscape);
				currentPrintingPage++;
			}
		}
		internal IEnumerable<PrintPage> GetPrintPages()
		{
			// Paper dimensions are in hundredths of an inch, so scaling by 0.01 gives inches; for
			// example, 850 x 1100 becomes 8.5 x 11.
			var paperSize = new Size(_printer.DefaultPageSettings.PaperSize.Width, _printer.DefaultPageSettings.PaperSize.Height);

			var paperSizeInInches = paperSize.Scale(PaperSizeEpsilon, PaperSizeEpsilon);
			return GetPageViewsInRange().SelectMany(pageView => SplitPage(pageView, paperSizeInInches, pageView.Landscape));
		}
		/// <summary>
		/// Returns true once the index reaches the end of the range, which stops the loop in
		/// GetPageViewsInRange. With AllPages, the end is MaximumPage.
		/// </summary>
		private bool IsPageInRange(int pageIndex)
		{
			switch (_printer.PrinterSettings.PrintRange)
			{
				case PrintRange.AllPages: return pageIndex >= _printer.PrinterSettings.MaximumPage;
				case PrintRange.SomePages: return pageIndex >= _printer.PrinterSettings.ToPage;
				default: return pageIndex >= _printer.PrinterSettings.ToPage;
			}
		}
		private void OnPrintPage(object sender, PrintPageEventArgs ppea)
		{
			try 
			{
				if (ppea == null || ppea.Graphics == null)
				{
					return;
				}
				// Hard margins are in hundredths of an inch. Dividing by 100/Dpi turns them into
				// dots (for example, 25 at 600 dpi gives 150), and the origin is shifted back by
				// that amount.
				if (ppea.PageSettings.HardMarginX > 0 || ppea.PageSettings.HardMarginY > 0)
				{
					var hundredthOfInch = 100f / ppea.Graphics.DpiX;
					var hardMarginsX = ppea.PageSettings.HardMarginX / hundredthOfInch;
					hundredthOfInch = 100f / ppea.Graphics.DpiY;
					var hardMarginsY = ppea.PageSettings.HardMarginY / hundredthOfInch;
					ppea.Graphics.TranslateTransform(-hardMarginsX, -hardMarginsY);
				}
				var page = _pagesEnumerator.Current;
				page.Render(ppea.Graphics);
			}
			catch (SecurityException)
			{
			}
			finally
			{
				// Advancing in finally moves to the next tile even when rendering throws.
				// HasMorePages is false after the last tile.
				ppea.HasMorePages = _pagesEnumerator.MoveNext();
			}
		}
		internal struct PageViewInfo
		{
			public readonly PageView PageView;
			public readonly Size Size;
			public readonly bool Landscape;
			public PageViewInfo(PageView pageView, Size size, bool landscape)
			{
				PageView = pageView;
				Size = size;
				Landscape = landscape;
			}
		}

		internal sealed class PrintPage
		{
			public readonly bool Landscape;
			public readonly PageView PageView;
			public readonly Point Offset;
			public PrintPage(PageView pageView, Point offset, bool landscape)
			{
				Landscape = landscape;
				PageView = pageView;
				Offset = offset;
			}
			public void Render(System.Drawing.Graphics graphics)
			{
				// A view that cannot draw to a Graphics leaves its tile blank.
				var page = PageView as IGraphicsRenderer;
				if (page == null)
				{
					return;
				}
				// The saved transform is put back after drawing, so the next tile starts from the
				// handler's transform.
				var matrix = graphics.Transform.Clone();
				graphics.PageScale = 100f / System.Math.Min(graphics.DpiX, graphics.DpiY);
				// Offset is in inches and is never positive, so multiplying it by DPI shifts the
				// page left and up to bring this tile's part onto the paper.
				graphics.TranslateTransform((float)Offset.X * graphics.DpiX, (float)Offset.Y * graphics.DpiY);
				page.Render(graphics);
				graphics.Transform = matrix;
			}
		}
		internal static IEnumerable<PrintPage> SplitPage(PageViewInfo pageViewInfo, Size paperSize, bool paperLandscape)
		{
			// Landscape paper swaps its width and height before tiling.
			paperSize = paperLandscape ? new Size(paperSize.Height, paperSize.Width) : paperSize;
			var pageSize = pageViewInfo.Size;

			// Tiles run row by row. For example, a 17 x 11 page on 8.5 x 11 paper gives offsets
			// (0,0) and (-8.5,0), while landscape paper of 11 x 8.5 gives four tiles. The epsilon
			// stops a leftover under 0.01 from adding a tile.
			for (double dy = 0; pageSize.Height - dy > PaperSizeEpsilon ; dy += paperSize.Height)
			{
				for (double dx = 0; pageSize.Width - dx > PaperSizeEpsilon; dx += paperSize.Width)
				{
					yield return new PrintPage(pageViewInfo.PageView, new Point(-dx, -dy), pageViewInfo.Landscape);
				}
			}
		}
	}
}
