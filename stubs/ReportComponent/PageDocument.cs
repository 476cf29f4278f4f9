// Stand-in for the report component's PageDocument and its LocateDataSource event (LocateDataSourceEventArgs,
// LocateDataSourceEventHandler), written for this project. The layout format is described in PageReport.cs.
using System;
using System.Collections.Generic;
using System.Data;
using GrapeCity.ActiveReports.Document.Section;

namespace GrapeCity.ActiveReports.Document
{
    public delegate void LocateDataSourceEventHandler(object sender, LocateDataSourceEventArgs args);

    public partial class LocateDataSourceEventArgs : EventArgs
    {
        /// <summary>Set by the handler: the data of the report (DataTable, DataSet or DataView).</summary>
        public object Data { get; set; }
    }

    public partial class PageDocument
    {
        public PageDocument(PageReport report)
        {
            PageReport = report;
            report.Document = this;
        }

        public PageReport PageReport { get; }

        public event LocateDataSourceEventHandler LocateDataSource;

        /// <summary>Asks the handlers for the data and lays the report out on pages.</summary>
        internal PagesCollection Render()
        {
            var args = new LocateDataSourceEventArgs();
            LocateDataSource?.Invoke(this, args);
            DataTable table = null;
            if (args.Data is DataTable dt) table = dt;
            else if (args.Data is DataSet ds && ds.Tables.Count > 0) table = ds.Tables[0];
            else if (args.Data is DataView dv) table = dv.ToTable();
            var rows = new List<DataRow>();
            if (table != null) foreach (DataRow r in table.Rows) rows.Add(r);

            var r0 = PageReport;
            var pages = new PagesCollection();
            int perPage = r0.HasTable ? r0.RowsPerPage : 1;
            int i = 0;
            do
            {
                var page = new Page { Width = r0.PageWidth, Height = r0.PageHeight };
                DataRow first = i < rows.Count ? rows[i] : null;
                foreach (var c in r0.Fixed) page.Items.Add(c.Place(r0.Margin, r0.Margin, first));
                if (r0.HasTable)
                    for (int k = 0; k < perPage && i + k < rows.Count; k++)
                        foreach (var c in r0.TableControls)
                            page.Items.Add(c.Place(r0.Margin, r0.Margin + r0.TableTop + k * r0.RowHeight, rows[i + k]));
                pages.Add(page);
                i += perPage;
            } while (i < rows.Count);
            return pages;
        }
    }
}
