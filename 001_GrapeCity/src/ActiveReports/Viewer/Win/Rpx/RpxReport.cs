/*
 * Adapts a SectionReport, either read from an XML layout file or stream or supplied as an
 * instance, to the viewer's report model. Parameters that prompt the user while the report's
 * ShowParameterUI is on are exposed as read-only adapters, and their initial values are kept so
 * Refresh can restore them. CreateDocument cancels the report and takes over its document,
 * LoadDocument runs the report, and GracefullyStopReportLoading stops it. Reports created here are
 * disposed with this model, but a report passed to LoadFromReport is not.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.SectionReportModel;
using GrapeCity.ActiveReports.Viewer.Win.Rdf;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Model;

namespace GrapeCity.ActiveReports.Viewer.Win.Rpx
{
    internal sealed class RpxReport : RdfDocumentReportBase, IParameterizedReport, ILoadableFromFileAndStream
    {
        private IList<IReportParameter> _parametersReadonly;
        private SectionReport _report;
        /// <summary>
        /// True only when this class created the SectionReport, meaning it owns and must dispose
        /// it.
        /// </summary>
        private bool _doReportDisposing;
        private IList<object> _parametersDefaultValues;

        public RpxReport(SynchronizationContext context, IDocumentConsumer model)
            : base(context, model)
        {
            _parametersReadonly = new IReportParameter[0];
        }

        /// <summary>
        /// ShowParameterUI is read before it is set to false, so a report with it off exposes no
        /// parameters.
        /// </summary>
        private IList<IReportParameter> SetupParameters(SectionReport report)
        {
            report.Parameters.SetParameterQueryAsCustom();
            var parameters = report.Parameters.Cast<Parameter>()
                .Where(p => p.PromptUser && report.ShowParameterUI)
                .ToList();
            var readOnlyCollection = parameters
                .Select(p => new ParameterAdapter(p))
                .Cast<IReportParameter>()
                .ToList()
                .AsReadOnly();
            // Defaults are captured as the adapters parsed them, in their order, so Refresh can pair
            // them by index.
            _parametersDefaultValues = new List<object>();
            readOnlyCollection.ToList().ForEach(p => { _parametersDefaultValues.Add(p.Value); });
            report.ShowParameterUI = false;
            return readOnlyCollection;
        }

        public override void Load(IDocumentLoader loader)
        {
            if (loader == null)
            {
                throw new ArgumentNullException("loader");
            }
            loader.Load(this);
        }

        /// <summary>
        /// With parameters present the report does not run automatically, so values can be entered
        /// first.
        /// </summary>
        public override bool AutoRun
        {
            get
            {
                return !HasParameters;
            }
        }

        protected override void GracefullyStopReportLoading()
        {
            _report.Stop();
        }

        /// <summary>
        /// The document model is set to NullInstance and the report cancelled before its document
        /// is taken.
        /// </summary>
        protected override SectionDocument CreateDocument()
        {
            SetDocument(DocumentModel.NullInstance);
            _report.Cancel();
            Document = _report.Document;
            return Document;
        }

        protected override void LoadDocument(SectionDocument document)
        {
            _report.Run();
        }

        public IList<IReportParameter> Parameters
        {
            get
            {
                return _parametersReadonly;
            }
        }

        /// <summary>
        /// Restores each parameter from the default at the same index; both lists come from the
        /// same SetupParameters call. Before any load the parameter list is empty, so the loop does
        /// nothing.
        /// </summary>
        public void Refresh()
        {
            var index = 0;
            foreach (var parameter in _parametersReadonly)
            {
                parameter.Value = _parametersDefaultValues[index++];
            }
        }

        /// <summary>
        /// Only an owned report and its document are disposed; the flag is cleared so a second
        /// Dispose does not repeat it.
        /// </summary>
        public override void Dispose()
        {
            if (_doReportDisposing)
            {
                _report.Document.Dispose();
                _report.Dispose();
                _doReportDisposing = false;
            }
            base.Dispose();
        }

        void ILoadableFromFileAndStream.LoadFromFile(FileInfo f)
        {
            _report = new SectionReport();
            _doReportDisposing = true;
            using (var xmlTextReader = new XmlTextReader(f.FullName))
            {
                // A null XmlResolver keeps the reader from resolving external resources referenced
                // by the layout.
                xmlTextReader.XmlResolver = null;
                _report.LoadLayout(xmlTextReader);
            }
            _parametersReadonly = SetupParameters(_report);
            OnParametersUpdate();
        }
        void ILoadableFromFileAndStream.LoadFromStream(Stream s)
        {
            ((ILoadableFromFileAndStream)this).LoadFromStream(s, null);
        }
        void ILoadableFromFileAndStream.LoadFromStream(Stream s, Uri baseUri)
        {
            _report = new SectionReport();            
            _doReportDisposing = true;
            using (var xmlTextReader = new XmlTextReader(s))
            {
                xmlTextReader.XmlResolver = null;
                _report.LoadLayout(xmlTextReader);
            }
            _parametersReadonly = SetupParameters(_report);
            OnParametersUpdate();
        }

        /// <summary>
        /// Throws if any report, including one loaded from a file or stream, is already present; it
        /// sets MaxPages on the caller's report and leaves disposal to the caller.
        /// </summary>
        public void LoadFromReport(SectionReport report, int maxPages)
        {
            if (_report != null)
            {
                throw new InvalidOperationException("Report was already loaded");
            }
            report.MaxPages = maxPages;
            _report = report;
            _doReportDisposing = false;
            _parametersReadonly = SetupParameters(_report);
            OnParametersUpdate();
        }

        public SectionReport Report
        {
            get
            {
                return _report;
            }
        }
    }
}
