// Stand-in for the report component's Printer (GrapeCity.ActiveReports.Extensibility.Printing.Printer), written
// for this project from what part 001 calls. It prints through System.Drawing.Printing when PrinterSettings
// names a usable printer. Without one (as under Mono with no printer installed, where PageSettings cannot be
// read) it prints to files when PrinterSettings.PrintToFile is set: each sheet is drawn at 100 dpi and saved as
// PNG next to PrintFileName, with the sheet number added to the name (out.png gives out-1.png, out-2.png, ...).
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;

namespace GrapeCity.ActiveReports.Extensibility.Printing
{
    public class Printer
    {
        private const int FileDpi = 100;

        public event PrintPageEventHandler PrintPage;
        public event QueryPageSettingsEventHandler QueryPageSettings;

        public PrinterSettings PrinterSettings { get; set; } = new PrinterSettings();

        public PrinterPageSettings DefaultPageSettings { get; } = new PrinterPageSettings();

        public void Print()
        {
            if (PrinterSettings.IsValid)
            {
                using (var document = new PrintDocument { PrinterSettings = PrinterSettings })
                {
                    document.DefaultPageSettings.PaperSize = DefaultPageSettings.PaperSize;
                    document.QueryPageSettings += (s, e) => QueryPageSettings?.Invoke(this, e);
                    document.PrintPage += (s, e) => PrintPage?.Invoke(this, e);
                    document.Print();
                }
                return;
            }
            if (!PrinterSettings.PrintToFile || string.IsNullOrEmpty(PrinterSettings.PrintFileName))
                throw new InvalidPrinterException(PrinterSettings);
            PrintToFiles();
        }

        private void PrintToFiles()
        {
            var name = PrinterSettings.PrintFileName;
            var stem = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(name)), Path.GetFileNameWithoutExtension(name));
            var paper = DefaultPageSettings.PaperSize;
            var sheet = 0;
            bool more;
            do
            {
                var settings = new PageSettings(PrinterSettings) { PaperSize = paper, Margins = new Margins(0, 0, 0, 0) };
                QueryPageSettings?.Invoke(this, new QueryPageSettingsEventArgs(settings));
                // Bounds turns with the orientation; Landscape itself cannot be read back without a printer.
                var landscape = settings.Bounds.Width > settings.Bounds.Height != paper.Width > paper.Height;
                var width = landscape ? paper.Height : paper.Width;
                var height = landscape ? paper.Width : paper.Height;
                using (var bitmap = new Bitmap(width * FileDpi / 100, height * FileDpi / 100))
                {
                    bitmap.SetResolution(FileDpi, FileDpi);
                    using (var g = Graphics.FromImage(bitmap))
                    {
                        g.Clear(Color.White);
                        var bounds = new Rectangle(0, 0, width, height);
                        var args = new PrintPageEventArgs(g, bounds, bounds, settings);
                        PrintPage?.Invoke(this, args);
                        more = args.HasMorePages && !args.Cancel;
                    }
                    bitmap.Save(stem + "-" + ++sheet + ".png", ImageFormat.Png);
                }
            } while (more);
        }

        /// <summary>Reports an error of a print job run on another thread, where no caller can catch it.</summary>
        public virtual void HandleAsyncPrintingError(Exception ex)
        {
            Trace.TraceError("Printing failed: " + ex);
        }
    }

    /// <summary>Page setup of a Printer: the paper, in hundredths of an inch; the printer's default paper, or A4
    /// when there is no printer.</summary>
    public class PrinterPageSettings
    {
        private PaperSize _paperSize;

        public PaperSize PaperSize
        {
            get
            {
                if (_paperSize == null)
                {
                    var printer = new PrinterSettings();
                    _paperSize = printer.IsValid ? printer.DefaultPageSettings.PaperSize : new PaperSize("A4", 827, 1169);
                }
                return _paperSize;
            }
            set { _paperSize = value; }
        }
    }
}
