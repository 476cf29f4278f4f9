/*
 * Creates the application context used for printing: a WPF application context over a newly
 * created viewer model, with null as its second argument.
 */
using System.Windows.Forms;
using GrapeCity.ActiveReports.Extensibility.Printing;
using GrapeCity.ActiveReports.Viewer.Win.Printing;
using GrapeCity.ActiveReports.Viewer.Wpf;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Model;
namespace GrapeCity.ActiveReports
{
	public static class PrintExtension
	{
        internal static IApplicationContext CreatePrintContext()
        {
            return new WpfApplicationContext(new ViewerModel(), null);
        }
	}
}
