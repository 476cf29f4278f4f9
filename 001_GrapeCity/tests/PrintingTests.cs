using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using GrapeCity.ActiveReports.Extensibility.Printing;
using GrapeCity.ActiveReports.Viewer.Win.Printing;
using GrapeCity.ActiveReports.Viewer.Win.Rendering;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Model;
using Xunit;
using Size = GrapeCity.Viewer.Common.Size;

public class PrintingTests
{
    private sealed class A4Document : IPageDocument, IDocumentRenderer
    {
        public readonly List<int> Drawn = new List<int>();

        public DocumentPage GetPage(int pageIndex) => new DocumentPage(new PaperInfo(new Size(8.27, 11.69), false));

        public PageView RenderPage(int pageIndex) => new View(this, pageIndex);

        private sealed class View : GraphicsPageView
        {
            private readonly A4Document _document;
            private readonly int _index;

            public View(A4Document document, int index)
            {
                _document = document;
                _index = index;
            }

            public override Size Size => new Size(8.27, 11.69);

            public override void Render(Graphics graphics) => _document.Drawn.Add(_index);
        }
    }

    // With no printer installed (Mono here) the printer draws each sheet into a PNG file.
    private static Printer FilePrinter(PrintRange range, int from, int to)
    {
        var printer = new Printer();
        printer.PrinterSettings.PrintToFile = true;
        printer.PrinterSettings.PrintFileName = Path.Combine(Path.GetTempPath(), "part001-print", "sheet.png");
        Directory.CreateDirectory(Path.GetDirectoryName(printer.PrinterSettings.PrintFileName));
        printer.PrinterSettings.PrintRange = range;
        printer.PrinterSettings.FromPage = from;
        printer.PrinterSettings.ToPage = to;
        return printer;
    }

    [Fact]
    public void PrintsThePageRange()
    {
        var document = new A4Document();
        var printer = FilePrinter(PrintRange.SomePages, 2, 3);

        new DocumentPrinter(document, document, printer).Print(false);

        Assert.Equal(new[] { 1, 2 }, document.Drawn);
    }

    [Fact]
    public void SelectionRangeEnds()
    {
        var document = new A4Document();
        var printer = FilePrinter(PrintRange.Selection, 2, 2);

        var pages = new DocumentPrinter(document, document, printer).GetPrintPages().Take(10).Count();

        Assert.Equal(1, pages);
    }

    [Fact]
    public void LongPageIsSplitOntoSheets()
    {
        var page = new DocumentPrinter.PageViewInfo(null, new Size(8.5, 22), false);

        var tiles = DocumentPrinter.SplitPage(page, new Size(8.5, 11), false).Select(p => p.Offset.Y);

        Assert.Equal(new[] { 0.0, -11.0 }, tiles);
    }
}
