// Stand-in for the report component's Section and section collection of a section report, written for this project.
using System.Collections.Generic;

namespace GrapeCity.ActiveReports.SectionReportModel
{
    /// <summary>A band of the layout: Type is ReportHeader, PageHeader, GroupHeader, Detail, GroupFooter,
    /// PageFooter or ReportFooter; Height in millimetres.</summary>
    public partial class Section
    {
        internal string Name, Type;
        internal float Height;
        /// <summary>GroupHeader/GroupFooter only: column whose change starts a new group (empty: one group).</summary>
        internal string DataField = "";
        public ControlCollection Controls { get; } = new ControlCollection();
    }

    public partial class SectionCollection
    {
        internal readonly List<Section> List = new List<Section>();

        public Section this[string name]
        {
            get
            {
                foreach (var s in List)
                    if (string.Equals(s.Name, name, System.StringComparison.OrdinalIgnoreCase)) return s;
                throw new KeyNotFoundException("section not found: " + name);
            }
        }
    }
}
