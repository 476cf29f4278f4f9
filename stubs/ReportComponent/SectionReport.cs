// Stand-in for the report component's SectionReport, written for this project.
//
// Layout file (.rpx) read by LoadLayout. All lengths are millimetres, font sizes points.
//
//   <Report PageWidth="210" PageHeight="297" Margin="10">
//     <Section Name="PageHeader" Type="PageHeader" Height="25">
//       <TextBox Name="TextBox1" Left="0" Top="0" Width="60" Height="6" Text="..." />
//       <Label   Name="Label1"   Left="60" Top="0" Width="40" Height="6" Text="氏名" Border="TBLR" />
//     </Section>
//     <Section Name="Detail" Type="Detail" Height="7">
//       <TextBox Name="TextBox5" Left="0" Top="0" Width="40" Height="7" DataField="NAME" Border="TBLR" />
//     </Section>
//     <Section Name="GroupFooter1" Type="GroupFooter" Height="7" DataField="SCHOOL_CODE"> ... </Section>
//     <Section Name="ReportFooter1" Type="ReportFooter" Height="10"> ... </Section>
//   </Report>
//
// Report:  PageWidth, PageHeight (default 210 x 297, A4 portrait), Margin (default 10, all four sides).
// Section: Name (what Sections("...") looks up), Height, Type = ReportHeader | PageHeader | GroupHeader |
//          Detail | GroupFooter | PageFooter | ReportFooter. A GroupHeader/GroupFooter may carry DataField:
//          the group ends where that column's value changes (without it the group is the whole report).
// TextBox / Label: Name, Left, Top (from the section's top left corner), Width, Height, all optional:
//          Text (shown when no DataField), DataField (column of the DataMember table), FontSize (default 9),
//          Align = Left | Center | Right, Border = the sides drawn, any of the letters T B L R.
//
// Run() lays the sections out on pages: ReportHeader once, then for each row of the DataMember table
// (DataSource is a DataSet, or a DataTable) the group headers, the Detail band and the group footers,
// then ReportFooter. Page headers and footers repeat on every page; a band that does not fit starts a
// new page. Without a data source or rows the Detail band is laid out once, with the texts set in code.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Xml;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.SectionReportModel;

namespace GrapeCity.ActiveReports
{
    public partial class SectionReport
    {
        private float _pageWidth = 210f, _pageHeight = 297f, _margin = 10f;

        public SectionCollection Sections { get; private set; } = new SectionCollection();
        public object DataSource { get; set; }
        public string DataMember { get; set; } = "";
        public SectionDocument Document { get; private set; } = new SectionDocument();

        public void LoadLayout(XmlTextReader reader)
        {
            var xml = new XmlDocument { XmlResolver = null };
            xml.Load(reader);
            var root = xml.DocumentElement;
            _pageWidth = Num(root, "PageWidth", 210f);
            _pageHeight = Num(root, "PageHeight", 297f);
            _margin = Num(root, "Margin", 10f);
            Sections = new SectionCollection();
            ReadParameters(root);
            foreach (XmlElement se in root.GetElementsByTagName("Section"))
            {
                var s = new Section
                {
                    Name = se.GetAttribute("Name"),
                    Type = se.GetAttribute("Type"),
                    Height = Num(se, "Height", 0f),
                    DataField = se.GetAttribute("DataField"),
                };
                foreach (XmlNode n in se.ChildNodes)
                {
                    var ce = n as XmlElement;
                    if (ce == null) continue;
                    s.Controls.List.Add(ReportControl.Read(ce));
                }
                Sections.List.Add(s);
            }
        }

        private static float Num(XmlElement e, string name, float def) => ReportControl.Num(e, name, def);

        public void Run()
        {
            RunStarting();
            DataTable table = null;
            if (DataSource is DataSet ds)
                table = string.IsNullOrEmpty(DataMember) ? (ds.Tables.Count > 0 ? ds.Tables[0] : null) : ds.Tables[DataMember];
            else if (DataSource is DataTable dt)
                table = dt;

            var rows = new List<DataRow>();
            if (table != null) foreach (DataRow r in table.Rows) rows.Add(r);

            var pager = new Pager(this);
            DataRow first = rows.Count > 0 ? rows[0] : null;
            foreach (var s in OfType("ReportHeader")) pager.Band(s, first);
            if (rows.Count == 0)
            {
                foreach (var s in OfType("GroupHeader")) pager.Band(s, null);
                foreach (var s in OfType("Detail")) pager.Band(s, null);
                foreach (var s in OfType("GroupFooter")) pager.Band(s, null);
            }
            for (int i = 0; i < rows.Count; i++)
            {
                foreach (var s in OfType("GroupHeader"))
                    if (i == 0 || GroupBreak(s, rows[i - 1], rows[i])) pager.Band(s, rows[i]);
                foreach (var s in OfType("Detail")) pager.Band(s, rows[i]);
                foreach (var s in OfType("GroupFooter"))
                    if (i == rows.Count - 1 || GroupBreak(s, rows[i], rows[i + 1])) pager.Band(s, rows[i]);
            }
            foreach (var s in OfType("ReportFooter")) pager.Band(s, rows.Count > 0 ? rows[rows.Count - 1] : null);
            pager.Finish();
            RunFinished();
        }

        private static bool GroupBreak(Section s, DataRow a, DataRow b)
        {
            if (string.IsNullOrEmpty(s.DataField)) return false;
            return !Equals(a[s.DataField], b[s.DataField]);
        }

        private IEnumerable<Section> OfType(string type)
        {
            foreach (var s in Sections.List)
                if (string.Equals(s.Type, type, StringComparison.OrdinalIgnoreCase)) yield return s;
        }

        /// <summary>Puts bands one under the other, starting a new page when a band does not fit.</summary>
        private sealed class Pager
        {
            private readonly SectionReport _r;
            private Page _page;
            private float _y, _bottom;
            private DataRow _row;

            public Pager(SectionReport r) { _r = r; }

            public void Band(Section s, DataRow row)
            {
                _row = row;
                if (_page == null || _y + s.Height > _bottom)
                {
                    if (_page != null) Footers();
                    NewPage();
                }
                Place(s, _y, row);
                _y += s.Height;
            }

            private void NewPage()
            {
                _page = new Page { Width = _r._pageWidth, Height = _r._pageHeight };
                _r.Document.Pages.Add(_page);
                _y = _r._margin;
                _bottom = _r._pageHeight - _r._margin;
                foreach (var f in _r.OfType("PageFooter")) _bottom -= f.Height;
                foreach (var h in _r.OfType("PageHeader")) { Place(h, _y, _row); _y += h.Height; }
            }

            private void Footers()
            {
                float y = _bottom;
                foreach (var f in _r.OfType("PageFooter")) { Place(f, y, _row); y += f.Height; }
            }

            public void Finish()
            {
                if (_page == null) NewPage();
                Footers();
            }

            private void Place(Section s, float top, DataRow row)
            {
                foreach (var c in s.Controls.List) _page.Items.Add(c.Place(_r._margin, top, row));
            }
        }
    }
}
