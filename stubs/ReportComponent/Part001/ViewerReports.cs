// Stand-in for the viewer's report models (GrapeCity.ActiveReports.Viewer.Win.Rdf: RdfDocumentReportBase,
// RdfDocumentReport, RdfDocumentModel; GrapeCity.ActiveReports.Viewer.Win.Rdlx: RdlReport, RdlxDocumentModel)
// and its application context (GrapeCity.ActiveReports.Viewer.Wpf.WpfApplicationContext), written for this
// project from what part 001 calls.
using System;
using System.Linq;
using System.Threading;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Viewer.Win.Rdf;
using GrapeCity.ActiveReports.Viewer.Win.Rdlx;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Model;

namespace GrapeCity.ActiveReports.Viewer.Win.Rdf
{
    /// <summary>A section document as the viewer sees it.</summary>
    public class RdfDocumentModel : DocumentModel
    {
        public RdfDocumentModel(SectionDocument document)
        {
            Document = document;
            PageCount = document?.Pages.Count;
        }

        public SectionDocument Document { get; }
    }

    /// <summary>A report whose output is a section document. Run makes the document (CreateDocument), hands it
    /// to the viewer, fills it (LoadDocument) and then sets the page counts and the largest page size.</summary>
    public abstract class RdfDocumentReportBase : ReportModelBase
    {
        protected RdfDocumentReportBase(SynchronizationContext context, IDocumentConsumer consumer)
            : base(context, consumer)
        {
        }

        public SectionDocument Document { get; protected set; }

        /// <summary>True when the report has parameters for the user to fill in.</summary>
        public bool HasParameters => this is IParameterizedReport report && report.Parameters.Count > 0;

        public override void Run()
        {
            LoadState = LoadState.Loading;
            var document = CreateDocument();
            var model = new RdfDocumentModel(document);
            SetDocument(model);
            LoadDocument(document);
            var index = 0;
            model.MaxPageSize = CalcMaxPageSize(document, document.Pages.Count, Size.Empty, ref index);
            model.PageCount = model.TotalPageCount = document.Pages.Count;
            if (LoadState == LoadState.Loading)
                LoadState = LoadState.Completed;
        }

        public override void Stop()
        {
            GracefullyStopReportLoading();
            base.Stop();
        }

        protected abstract void GracefullyStopReportLoading();

        protected abstract SectionDocument CreateDocument();

        protected abstract void LoadDocument(SectionDocument document);

        /// <summary>Tells the viewer that the report's parameter list changed.</summary>
        protected void OnParametersUpdate()
        {
            RaisePropertyChanged("Parameters");
            RaisePropertyChanged(nameof(HasParameters));
        }

        /// <summary>Grows current (inches) to cover the pages from index up to pageCount and leaves index after the
        /// last page measured, so the next call goes on from there.</summary>
        public static Size CalcMaxPageSize(SectionDocument document, int pageCount, Size current, ref int index)
        {
            double width = current.Width, height = current.Height;
            for (; index < pageCount && index < document.Pages.Count; index++)
            {
                var page = document.Pages[index];
                width = Math.Max(width, page.Width / 25.4);
                height = Math.Max(height, page.Height / 25.4);
            }
            return new Size(width, height);
        }
    }

    /// <summary>Shows a section document made elsewhere; there is nothing for it to run or stop.</summary>
    public class RdfDocumentReport : RdfDocumentReportBase
    {
        public RdfDocumentReport(SynchronizationContext context, IDocumentConsumer consumer)
            : base(context, consumer)
        {
        }

        public void LoadFromInstance(SectionDocument document)
        {
            Document = document;
        }

        protected override void GracefullyStopReportLoading()
        {
        }

        protected override SectionDocument CreateDocument() => Document;

        protected override void LoadDocument(SectionDocument document)
        {
        }
    }
}

namespace GrapeCity.ActiveReports.Viewer.Win.Rdlx
{
    /// <summary>A page document as the viewer sees it.</summary>
    public class RdlxDocumentModel : DocumentModel
    {
        public RdlxDocumentModel(PageDocument document)
        {
            Document = document;
        }

        public PageDocument Document { get; }
    }

    /// <summary>A page report; Run lays out its document (asking for its data) and shows at most maxPages pages.</summary>
    public class RdlReport : ReportModelBase
    {
        private PageDocument _document;
        private int _maxPages;

        public RdlReport(SynchronizationContext context, IDocumentConsumer consumer)
            : base(context, consumer)
        {
        }

        public void LoadFromReportRuntime(PageDocument document, int maxPages)
        {
            _document = document;
            _maxPages = maxPages;
        }

        public override void Run()
        {
            LoadState = LoadState.Loading;
            var pages = _document.Render();
            SetDocument(new RdlxDocumentModel(_document) { PageCount = Math.Min(pages.Count, _maxPages), TotalPageCount = pages.Count });
            LoadState = LoadState.Completed;
        }
    }
}

namespace GrapeCity.ActiveReports.Viewer.Wpf
{
    /// <summary>Makes the viewer's reports, all feeding their documents to one ViewerModel. Without a context
    /// the current one is used, else a plain one that runs calls on the caller's thread.</summary>
    public class WpfApplicationContext : IApplicationContext
    {
        private const string RpxReportType = "GrapeCity.ActiveReports.Viewer.Win.Rpx.RpxReport";
        private readonly ViewerModel _model;

        public WpfApplicationContext(ViewerModel model, SynchronizationContext context)
        {
            _model = model;
            Context = context ?? SynchronizationContext.Current ?? new SynchronizationContext();
        }

        public SynchronizationContext Context { get; }

        public ReportModelBase CreateReport(DocumentFormat format)
        {
            switch (format)
            {
                case DocumentFormat.Rdlx:
                    return new RdlReport(Context, _model);
                case DocumentFormat.Rdf:
                    return new RdfDocumentReport(Context, _model);
                case DocumentFormat.Rpx:
                    // The section-report adapter is part of the viewer assembly (part 001), which this library
                    // cannot reference; it is found by name among the loaded assemblies.
                    var type = AppDomain.CurrentDomain.GetAssemblies().Select(a => a.GetType(RpxReportType)).First(t => t != null);
                    return (ReportModelBase)Activator.CreateInstance(type, Context, _model);
                default:
                    throw new ArgumentOutOfRangeException(nameof(format));
            }
        }
    }
}
