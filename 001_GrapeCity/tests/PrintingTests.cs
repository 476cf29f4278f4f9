/*
 * Runs a one-band section report over five rows and prints it through DocumentPrinter into PNG
 * files. The tests check that a page range prints only its pages, that a Selection range yields a
 * finite sequence, and that SplitPage tiles a tall page onto sheets.
 */
using System.Data;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Xml;
using GrapeCity.ActiveReports;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Extensibility.Printing;
using GrapeCity.ActiveReports.Viewer.Win.Printing;
using Xunit;
using Size = GrapeCity.Viewer.Common.Size;

public class PrintingTests
{
    // Two 100 mm detail bands fit on an A4 page, so five rows give three pages; page 3 holds one row.
    private const string Layout = @"<Report>
  <Section Name=""Detail"" Type=""Detail"" Height=""100""><TextBox Name=""TextBox1"" Width=""40"" Height=""7"" DataField=""NAME"" Border=""TBLR"" /></Section>
</Report>";

    /// <summary>
    /// Five rows at two bands per page give three pages, with one row on the last.
    /// </summary>
    private static SectionDocument Loaded()
    {
        var report = new SectionReport();
        report.LoadLayout(new XmlTextReader(new StringReader(Layout)));
        var table = new DataTable();
        table.Columns.Add("NAME");
        for (var i = 0; i < 5; i++)
            table.Rows.Add("row" + i);
        report.DataSource = table;
        report.Run();
        return report.Document;
    }

    // With no printer installed (Mono here) the printer draws each sheet into a PNG file.
    private static Printer FilePrinter(PrintRange range, int from, int to)
    {
        var printer = new Printer();
        printer.PrinterSettings.PrintToFile = true;
        // A random folder per call keeps the sheets of each test apart; it does not exist yet,
        // hence the CreateDirectory on the next line.
        printer.PrinterSettings.PrintFileName = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "sheet.png");
        Directory.CreateDirectory(Path.GetDirectoryName(printer.PrinterSettings.PrintFileName));
        printer.PrinterSettings.PrintRange = range;
        printer.PrinterSettings.FromPage = from;
        printer.PrinterSettings.ToPage = to;
        return printer;
    }

    [Fact]
    public void PrintsThePageRangeOfALoadedReport()
    {
        var document = Loaded();
        var printer = FilePrinter(PrintRange.SomePages, 2, 3);

        // Sheets are numbered from 1 in print order, not by page, so pages 2 and 3 become sheet-1
        // and sheet-2.
        new DocumentPrinter(document, document, printer).Print(false);

        var sheets = Directory.GetFiles(Path.GetDirectoryName(printer.PrinterSettings.PrintFileName)).OrderBy(f => f).ToArray();
        Assert.Equal(new[] { "sheet-1.png", "sheet-2.png" }, sheets.Select(Path.GetFileName));
        // page 2 draws two rows, page 3 one: more drawn, a bigger picture
        Assert.True(new FileInfo(sheets[0]).Length > new FileInfo(sheets[1]).Length);
    }

    [Fact]
    public void SelectionRangeEnds()
    {
        var document = Loaded();
        var printer = FilePrinter(PrintRange.Selection, 2, 2);

        // Take(10) caps the enumeration so the test ends even if the sequence does not; a
        // Selection from page 2 to 2 must give exactly one page.
        var pages = new DocumentPrinter(document, document, printer).GetPrintPages().Take(10).Count();

        Assert.Equal(1, pages);
    }

    [Fact]
    public void LongPageIsSplitOntoSheets()
    {
        // An 8.5 × 22 inch page on 8.5 × 11 inch sheets must give two tiles.
        var page = new DocumentPrinter.PageViewInfo(null, new Size(8.5, 22), false);

        var tiles = DocumentPrinter.SplitPage(page, new Size(8.5, 11), false).Select(p => p.Offset.Y);

        // The offsets are negative: the second tile draws the page shifted up by one sheet height,
        // 11 inches.
        Assert.Equal(new[] { 0.0, -11.0 }, tiles);
    }
}
