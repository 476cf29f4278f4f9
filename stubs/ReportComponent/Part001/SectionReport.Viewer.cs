// Stand-in for what the viewer uses of the report component's SectionReport (parameters, page limit, stop,
// cancel, dispose) and for GrapeCity.ActiveReports.SectionReportModel.Parameter, written for this project from
// what part 001 calls. Adds to the SectionReport in ../SectionReport.cs.
//
// Parameters are elements of the layout's Report element:
//   <Parameter Key="Year" Prompt="年度" Type="String" DefaultValue="2024" PromptUser="True" />
// Type = Boolean | String | DateTime (default String); PromptUser (default False) marks a parameter the user
// is asked for. Run keeps the document object and refills it, so a document taken before Run gets the pages;
// the document reports Running when Run starts and DocumentAvailable when it ends, and pages past MaxPages are
// dropped. Run is synchronous: the stand-in has no background run for Stop to end, no built-in parameter prompt
// (ShowParameterUI is only kept for the viewer) and no parameter queries to switch to custom.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.SectionReportModel;

namespace GrapeCity.ActiveReports
{
    public partial class SectionReport : IDisposable
    {
        public ParameterCollection Parameters { get; private set; } = new ParameterCollection();

        public bool ShowParameterUI { get; set; } = true;

        /// <summary>The most pages a run keeps.</summary>
        public int MaxPages { get; set; } = int.MaxValue;

        /// <summary>Ends a run in progress, keeping its pages; Run is synchronous, so between calls none is.</summary>
        public void Stop()
        {
        }

        /// <summary>Discards the pages of the last run.</summary>
        public void Cancel()
        {
            Document.Pages.List.Clear();
        }

        public void Dispose()
        {
            DataSource = null;
            Sections.List.Clear();
        }

        private void ReadParameters(XmlElement root)
        {
            Parameters = new ParameterCollection();
            foreach (XmlElement e in root.GetElementsByTagName("Parameter"))
            {
                Parameters.List.Add(new Parameter
                {
                    Key = e.GetAttribute("Key"),
                    Prompt = e.GetAttribute("Prompt"),
                    Type = e.HasAttribute("Type") ? (Parameter.DataType)Enum.Parse(typeof(Parameter.DataType), e.GetAttribute("Type"), true) : Parameter.DataType.String,
                    DefaultValue = e.GetAttribute("DefaultValue"),
                    PromptUser = string.Equals(e.GetAttribute("PromptUser"), "true", StringComparison.OrdinalIgnoreCase),
                });
            }
        }

        private void RunStarting()
        {
            Document.Pages.List.Clear();
            Document.SetState(State.Running);
        }

        private void RunFinished()
        {
            var pages = Document.Pages.List;
            if (pages.Count > MaxPages)
                pages.RemoveRange(MaxPages, pages.Count - MaxPages);
            Document.SetState(State.DocumentAvailable);
        }
    }
}

namespace GrapeCity.ActiveReports.SectionReportModel
{
    /// <summary>A report parameter; Value is its text, as the layout's DefaultValue is.</summary>
    public class Parameter
    {
        public enum DataType
        {
            Boolean,
            String,
            DateTime,
        }

        public string Key { get; set; }
        public string Prompt { get; set; }
        public DataType Type { get; set; }
        public string DefaultValue { get; set; }
        public string Value { get; set; }
        public bool PromptUser { get; set; }
    }

    public class ParameterCollection : IEnumerable<Parameter>
    {
        internal readonly List<Parameter> List = new List<Parameter>();

        /// <summary>Leaves the parameter values to the caller's own prompt; the stand-in has no parameter queries
        /// of its own, so there is nothing else to switch.</summary>
        public void SetParameterQueryAsCustom()
        {
        }

        public IEnumerator<Parameter> GetEnumerator() => List.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
