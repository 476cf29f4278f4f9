// Stand-in for the report component's PageReport, written for this project.
//
// Layout file (.rdlx) read by the constructor. All lengths are millimetres, font sizes points.
//
//   <Report PageWidth="210" PageHeight="297" Margin="15">
//     <TextBox Name="TextBox1" Left="0" Top="0" Width="80" Height="6" DataField="SCHOOL_NAME" />
//     <Label   Name="Label1"   Left="0" Top="10" Width="80" Height="6" Text="受給資格認定申請書" FontSize="14" />
//     <Table Top="60" RowHeight="7" Rows="25">
//       <TextBox Name="TextBox20" Left="0" Width="30" DataField="CERTIFICATION_ID" Border="TBLR" />
//     </Table>
//   </Report>
//
// Report: PageWidth, PageHeight (default 210 x 297), Margin (default 10, all four sides).
// TextBox / Label directly under Report: as in the .rpx format (Name, Left, Top, Width, Height, Text,
//   DataField, FontSize, Align, Border), placed from the top left margin corner.
// Table (optional, at most one): Top (mm below the top margin), RowHeight, Rows (rows per page); its
//   TextBox/Label children give Left, Width and the rest; Top inside a row defaults to 0, Height to RowHeight.
//
// The data is what the LocateDataSource handlers hand back in args.Data (a DataTable, DataSet or DataView).
// Without a Table each data row gives one page (a form per row); with a Table the rows fill its lines,
// Rows to a page, and the boxes outside it repeat on each page bound to that page's first row.
// No rows (a blank form) gives one page with the layout's own texts.
using System.Collections.Generic;
using System.IO;
using System.Xml;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.SectionReportModel;

namespace GrapeCity.ActiveReports
{
    public partial class PageReport
    {
        private PageDocument _document;

        internal float PageWidth = 210f, PageHeight = 297f, Margin = 10f;
        internal readonly List<ReportControl> Fixed = new List<ReportControl>();
        internal readonly List<ReportControl> TableControls = new List<ReportControl>();
        internal bool HasTable;
        internal float TableTop, RowHeight;
        internal int RowsPerPage;

        public PageReport(FileInfo reportFile)
        {
            var xml = new XmlDocument { XmlResolver = null };
            using (var r = new XmlTextReader(reportFile.FullName) { XmlResolver = null })
                xml.Load(r);
            var root = xml.DocumentElement;
            PageWidth = ReportControl.Num(root, "PageWidth", 210f);
            PageHeight = ReportControl.Num(root, "PageHeight", 297f);
            Margin = ReportControl.Num(root, "Margin", 10f);
            foreach (XmlNode n in root.ChildNodes)
            {
                var e = n as XmlElement;
                if (e == null) continue;
                if (e.Name != "Table") { Fixed.Add(ReportControl.Read(e)); continue; }
                HasTable = true;
                TableTop = ReportControl.Num(e, "Top", 0f);
                RowHeight = ReportControl.Num(e, "RowHeight", 7f);
                RowsPerPage = (int)ReportControl.Num(e, "Rows", 1f);
                if (RowsPerPage < 1) RowsPerPage = 1;
                foreach (XmlNode cn in e.ChildNodes)
                {
                    var ce = cn as XmlElement;
                    if (ce == null) continue;
                    var c = ReportControl.Read(ce);
                    if (!ce.HasAttribute("Height")) c.Height = RowHeight;
                    TableControls.Add(c);
                }
            }
        }

        /// <summary>The document that runs this report (the one a PageDocument was made with).</summary>
        public PageDocument Document
        {
            get { return _document ?? (_document = new PageDocument(this)); }
            internal set { _document = value; }
        }
    }
}
