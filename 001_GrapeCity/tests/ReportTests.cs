/*
 * Checks two load paths over one layout: a quoted string prompt parameter, a Boolean prompt
 * parameter and a 100 mm detail band. The first test loads the layout from a stream into an
 * RpxReport, edits its parameters, and shows that Refresh restores the layout's defaults before
 * Run. The second loads a SectionReport through ViewerApi and exports a page range to PDF,
 * counting the pages with PdfSharp.
 */
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Xml;
using GrapeCity.ActiveReports;
using GrapeCity.ActiveReports.Export.Pdf.Section;
using GrapeCity.ActiveReports.Viewer.Win.Internal;
using GrapeCity.ActiveReports.Viewer.Win.Rdf;
using GrapeCity.ActiveReports.Viewer.Win.Rpx;
using GrapeCity.ActiveReports.Viewer.Wpf;
using GrapeCity.Viewer.Common.Model;
using GrapeCity.Viewer.Common.ViewModel;
using PdfSharp.Pdf.IO;
using Xunit;

public class ReportTests
{
    // Two 100 mm detail bands fit on an A4 page, so five rows give three pages.
    private const string Layout = @"<Report>
  <Parameter Key=""Year"" Prompt=""年度"" DefaultValue=""'2026'"" PromptUser=""True"" />
  <Parameter Key=""Final"" Type=""Boolean"" DefaultValue=""1"" PromptUser=""True"" />
  <Section Name=""Detail"" Type=""Detail"" Height=""100""><TextBox Name=""TextBox1"" Width=""40"" Height=""7"" DataField=""NAME"" /></Section>
</Report>";

    [Fact]
    public void RpxReportLoadsLayoutStreamRefreshesItsParametersAndRunsIntoDocument()
    {
        var viewer = new ViewerModel();
        var rpx = new RpxReport(null, viewer);
        ((ILoadableFromFileAndStream)rpx).LoadFromStream(new MemoryStream(Encoding.UTF8.GetBytes(Layout)));
        Assert.False(rpx.AutoRun); // a prompt parameter waits for the user
        Assert.Equal("年度", rpx.Parameters[0].Prompt);
        // These edits are discarded by Refresh; the asserts below expect "2026" and true back.
        rpx.Parameters[0].Value = "2027";
        rpx.Parameters[1].Value = false;

        rpx.Refresh();
        rpx.Run();

        Assert.Equal(new object[] { "2026", true }, rpx.Parameters.Select(p => p.Value));
        // The report's own parameters keep the layout's raw form, quotes and "1" included, while
        // the wrapper shows typed values.
        Assert.Equal(new[] { "'2026'", "1" }, rpx.Report.Parameters.Select(p => p.Value));
        // No data source is set, so the run gives a single page.
        Assert.Equal(1, rpx.Document.Pages.Count);
        // Running must publish the same document to the viewer model it was created with.
        Assert.Same(rpx.Document, ((RdfDocumentModel)viewer.Document).Document);
    }

    [Fact]
    public void ViewerApiLoadsSectionReportAndExportsPageRange()
    {
        var report = new SectionReport();
        report.LoadLayout(new XmlTextReader(new StringReader(Layout)));
        report.ShowParameterUI = false;
        var table = new DataTable();
        table.Columns.Add("NAME");
        for (var i = 0; i < 5; i++)
            table.Rows.Add("row" + i);
        report.DataSource = table;
        var model = new ViewerModel();
        var context = new WpfApplicationContext(model, new SynchronizationContext());
        var api = new ViewerApi(model, new ViewerViewModel(model, context), context, () => { });
        // Nothing is loaded yet, so export must be unavailable.
        Assert.False(api.CanExport);

        api.LoadDocument(report);

        Assert.True(api.CanExport);
        Assert.Equal(3, api.Document.Pages.Count);
        var pdf = new MemoryStream();
        // "2-3" selects the last two of three pages, so the PDF must hold exactly two pages.
        api.Export(new PdfExport(), pdf, "2-3");
        pdf.Position = 0;
        Assert.Equal(2, PdfReader.Open(pdf, PdfDocumentOpenMode.Import).PageCount);
    }
}
