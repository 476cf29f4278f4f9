// Plays the host of part 001: the viewer that would create its classes. Loads sample.rpx through the viewer
// API, fills in the prompt parameter and the data, runs the report, exports page 1 to PDF, prints every page
// through DocumentPrinter (with no printer installed, each sheet is saved as a PNG file), then adds a note on
// page 1 and moves and resizes it through the annotation view models.
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using GrapeCity.ActiveReports.Document.Section.Annotations;
using GrapeCity.ActiveReports.Export.Pdf.Section;
using GrapeCity.ActiveReports.Extensibility.Printing;
using GrapeCity.ActiveReports.Viewer.Win.Internal;
using GrapeCity.ActiveReports.Viewer.Win.Printing;
using GrapeCity.ActiveReports.Viewer.Win.Rdf;
using GrapeCity.ActiveReports.Viewer.Win.Rpx;
using GrapeCity.ActiveReports.Viewer.Wpf;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Model;
using GrapeCity.Viewer.Common.Model.Annotations;
using GrapeCity.Viewer.Common.ViewModel;

internal static class Program
{
    /// <summary>
    /// Adapts a layout file to the loader interface that ViewerApi.LoadDocument takes. Format
    /// reports Rpx, and Load casts the report object the viewer creates to a file-loadable report,
    /// so the cast throws if it cannot load from a file.
    /// </summary>
    private sealed class RpxFileLoader : IDocumentLoader
    {
        private readonly FileInfo _file;

        public RpxFileLoader(FileInfo file) { _file = file; }

        public DocumentFormat Format => DocumentFormat.Rpx;

        public void Load(ReportModelBase report) => ((ILoadableFromFileAndStream)report).LoadFromFile(_file);
    }

    /// <summary>
    /// The optional first argument names the output folder; without it, files go to a folder under
    /// the temp directory. The method returns 0 once every step finishes, and failures surface as
    /// exceptions.
    /// </summary>
    private static int Main(string[] args)
    {
        var outDir = args.Length > 0 ? args[0] : Path.Combine(Path.GetTempPath(), "part001-example");
        Directory.CreateDirectory(outDir);
        // The layout is looked up next to the executable, not in the working directory.
        var layout = new FileInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.rpx"));

        var model = new ViewerModel();
        var context = new WpfApplicationContext(model, new SynchronizationContext());
        // The context, view model and API share one ViewerModel, so the report loaded through the
        // API becomes model.Report and its pages api.Document.
        var api = new ViewerApi(model, new ViewerViewModel(model, context), context, () => Console.WriteLine("toolbar refreshed"));
        api.LoadDocument(new RpxFileLoader(layout));
        // An Rpx loader leaves an RpxReport in model.Report, which this cast relies on.
        var rpx = (RpxReport)model.Report;
        Console.WriteLine($"loaded {layout.Name}: {rpx.Parameters.Count} parameter(s), runs on load: {rpx.AutoRun}, can export: {api.CanExport}");
        foreach (var parameter in rpx.Parameters)
        {
            Console.WriteLine($"  {parameter.Name} ({parameter.Prompt}) = {parameter.Value}");
            // Each parameter's old value is printed before it is overwritten, and all of this
            // happens before Run.
            parameter.Value = "2025";
        }

        var data = new DataTable();
        data.Columns.Add("ID");
        data.Columns.Add("NAME");
        data.Columns.Add("FEES");
        // Forty rows with four-digit IDs, so row 7 gives C0007 with fees 9900 × 7 = 69300, grouped
        // by the current culture's separator.
        for (var i = 1; i <= 40; i++)
            data.Rows.Add("C" + i.ToString("0000"), "生徒 " + i, (9900 * i).ToString("#,0"));
        // The data goes onto the underlying section report before Run, which builds the pages
        // api.Document exposes.
        rpx.Report.DataSource = data;
        rpx.Run();
        Console.WriteLine($"ran: {api.Document.Pages.Count} page(s), load state {rpx.LoadState}, can export: {api.CanExport}");

        var pdf = new FileInfo(Path.Combine(outDir, "sample-page1.pdf"));
        api.Export(new PdfExport(), pdf, "1");
        // FileInfo caches its length from before the export, so Refresh is needed to read the
        // written size.
        pdf.Refresh();
        Console.WriteLine($"exported page 1 to {pdf.FullName} ({pdf.Length} bytes)");

        var printer = new Printer();
        printer.PrinterSettings.PrintToFile = true;
        // With no printer available, the sheets are saved as sample-sheet-N.png, which the message
        // below lists by globbing this folder.
        printer.PrinterSettings.PrintFileName = Path.Combine(outDir, "sample-sheet.png");
        // all pages, as a print dialog would hand them: from page 1 to the document's last
        printer.PrinterSettings.FromPage = 1;
        // Together with FromPage, this bounds the print range to every page of the run document.
        printer.PrinterSettings.MaximumPage = api.Document.Pages.Count;
        new DocumentPrinter(api.Document, api.Document, printer).Print(false);
        // IsValid decides the message: the printer's name when a real printer exists, otherwise
        // the sorted list of saved sheet files.
        Console.WriteLine(printer.PrinterSettings.IsValid
            ? $"printed {api.Document.Pages.Count} page(s) through DocumentPrinter on {printer.PrinterSettings.PrinterName}"
            : $"printed {api.Document.Pages.Count} page(s) through DocumentPrinter; no printer here, so the sheets are saved as {string.Join(", ", Directory.GetFiles(outDir, "sample-sheet-*.png").OrderBy(f => f))}");

        // The annotation book wraps the same document the viewer shows, and the layers view model
        // gives one layer per page.
        var book = new AnnotationBookImpl((RdfDocumentModel)model.Document);
        var layers = new AnnotationBookViewModel(book, new ReportPaneModel());
        // Rect(1, 1, 2, 1) spans (1, 1) to (3, 2) in inches. Create only builds the note; adding
        // it to page 0's items places it.
        var note = book.Create(AnnotationKind.Square, new Rect(1, 1, 2, 1));
        book.Pages[0].Items.Add(note);
        // Selecting the note gives layer 0 an adorner with handles, so a corner hit reports a
        // handle rather than a move.
        book.Selection = new AnnotationSelection(0, new[] { note });
        var layer = layers[0];
        Console.WriteLine($"annotation layers: {layers.Count}; notes on page 1: {api.Document.Pages[0].Annotations.Count}");
        // (2, 1.5) lies inside the note and (3, 2) is its bottom right corner, which the tests
        // show hits BottomRight once selected; (5, 5) lies outside it.
        Console.WriteLine($"hit (2, 1.5): {layer.HitTest(2, 1.5).Handle}; hit (3, 2): {layer.HitTest(3, 2).Handle}; hit (5, 5) empty: {layer.HitTest(5, 5).IsEmpty}");

        // Single throws unless exactly one adorner exists, one for the single selected note.
        var adorner = layer.Adorners.Single();
        var b = adorner.InnerBounds;
        // Bounds (1, 1, 2, 1) become (1.5, 1.5, 3, 2). Setting InnerBounds writes through to the
        // native annotation and the item view model, which the next line prints.
        adorner.InnerBounds = new Rect(b.Left + 0.5, b.Top + 0.5, b.Width + 1, b.Height + 1);
        Console.WriteLine($"moved and resized: note bounds {((Annotation)note.NativeItem).Bounds}, view bounds {layer.Items.Single().Bounds}");

        // The API is disposed before the report it loaded.
        api.Dispose();
        rpx.Dispose();
        return 0;
    }
}
