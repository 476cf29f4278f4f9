// Stand-in for the report component's section-report controls (TextBox, Label, their Border and the
// Controls collection of a section), written for this project.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Xml;
using GrapeCity.ActiveReports.Document.Section;

namespace GrapeCity.ActiveReports.SectionReportModel
{
    /// <summary>Common base of the controls a layout holds; what Section.Controls("name") returns.</summary>
    public partial class ReportControl
    {
        internal string Name;
        public string Text { get; set; } = "";
        /// <summary>Column of the bound table whose value the control shows (empty: shows Text).</summary>
        internal string DataField = "";
        // position and size in millimetres, relative to the section
        internal float Left, Top, Width, Height;
        internal float FontSize = 9f;
        internal string Align = "Left";
        public Border Border { get; } = new Border();

        /// <summary>Reads a TextBox or Label element of a layout file (see SectionReport.cs).</summary>
        internal static ReportControl Read(XmlElement e)
        {
            ReportControl c = e.Name == "Label" ? new Label() : (ReportControl)new TextBox();
            c.Name = e.GetAttribute("Name");
            c.Text = e.GetAttribute("Text");
            c.DataField = e.GetAttribute("DataField");
            c.Left = Num(e, "Left", 0f);
            c.Top = Num(e, "Top", 0f);
            c.Width = Num(e, "Width", 0f);
            c.Height = Num(e, "Height", 0f);
            c.FontSize = Num(e, "FontSize", 9f);
            if (e.HasAttribute("Align")) c.Align = e.GetAttribute("Align");
            c.Border.Sides = e.GetAttribute("Border").ToUpperInvariant();
            return c;
        }

        internal static float Num(XmlElement e, string name, float def)
        {
            var v = e.GetAttribute(name);
            return v.Length == 0 ? def : float.Parse(v, CultureInfo.InvariantCulture);
        }

        /// <summary>The control laid out at (left, top) on a page: the row's DataField value, else Text.</summary>
        internal TextItem Place(float left, float top, DataRow row)
        {
            string text = Text;
            if (!string.IsNullOrEmpty(DataField) && row != null && row.Table.Columns.Contains(DataField))
                text = Convert.ToString(row[DataField], CultureInfo.CurrentCulture);
            return new TextItem
            {
                Text = text ?? "",
                Left = left + Left,
                Top = top + Top,
                Width = Width,
                Height = Height,
                FontSize = FontSize,
                Align = Align,
                BorderSides = Border.Sides,
                TopColor = Border.TopColor,
                BottomColor = Border.BottomColor,
            };
        }
    }

    public partial class TextBox : ReportControl { }

    public partial class Label : ReportControl { }

    /// <summary>Lines drawn around a control: Sides holds T, B, L, R for the sides the layout draws
    /// (left and right always black).</summary>
    public partial class Border
    {
        internal string Sides = "";
        public Color TopColor { get; set; } = Color.Black;
        public Color BottomColor { get; set; } = Color.Black;
    }

    public partial class ControlCollection
    {
        internal readonly List<ReportControl> List = new List<ReportControl>();

        public ReportControl this[string name]
        {
            get
            {
                foreach (var c in List)
                    if (string.Equals(c.Name, name, System.StringComparison.OrdinalIgnoreCase)) return c;
                throw new KeyNotFoundException("control not found: " + name);
            }
        }
    }
}
