// Stand-in for the viewer's models (GrapeCity.Viewer.Common.DocumentModel and GrapeCity.Viewer.Common.Model:
// ViewerModel, ReportModelBase, ReportPaneModel and the report/loader/parameter interfaces), written for this
// project from what part 001 calls.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using GrapeCity.Viewer.Common.Model;

namespace GrapeCity.Viewer.Common
{
    /// <summary>What the viewer shows of a document: page counts, largest page size (inches), search highlight.</summary>
    public class DocumentModel : ActiveModel
    {
        /// <summary>The model shown while no document is loaded.</summary>
        public static readonly DocumentModel NullInstance = new DocumentModel();

        private SearchResult _highlightSearchResult = SearchResult.BeforeBegin;
        private int? _pageCount;
        private int? _totalPageCount;
        private Size _maxPageSize;

        protected DocumentModel()
        {
        }

        public SearchResult HighlightSearchResult
        {
            get { return _highlightSearchResult; }
            set { SetProperty(() => HighlightSearchResult, ref _highlightSearchResult, value); }
        }

        /// <summary>Pages available so far; null while unknown.</summary>
        public int? PageCount
        {
            get { return _pageCount; }
            set { SetProperty(() => PageCount, ref _pageCount, value); }
        }

        public int? TotalPageCount
        {
            get { return _totalPageCount; }
            set { SetProperty(() => TotalPageCount, ref _totalPageCount, value); }
        }

        public Size MaxPageSize
        {
            get { return _maxPageSize; }
            set { SetProperty(() => MaxPageSize, ref _maxPageSize, value); }
        }
    }
}

namespace GrapeCity.Viewer.Common.Model
{
    /// <summary>A position of the viewer's text search; BeforeBegin is the position before the first hit.</summary>
    public sealed class SearchResult
    {
        public static readonly SearchResult BeforeBegin = new SearchResult();

        private SearchResult()
        {
        }
    }

    /// <summary>An ARGB colour of the viewer's settings.</summary>
    public struct ColorValue
    {
        private readonly int _argb;

        public ColorValue(byte a, byte r, byte g, byte b)
        {
            _argb = (a << 24) | (r << 16) | (g << 8) | b;
        }

        public System.Drawing.Color ToSystem() => System.Drawing.Color.FromArgb(_argb);
    }

    /// <summary>Takes the document a report produces.</summary>
    public interface IDocumentConsumer
    {
        GrapeCity.Viewer.Common.DocumentModel Document { get; set; }
    }

    /// <summary>State of the viewer: the report loaded, its document, and the hyperlink display settings.</summary>
    public class ViewerModel : ActiveModel, IDocumentConsumer
    {
        private ReportModelBase _report;
        private GrapeCity.Viewer.Common.DocumentModel _document = GrapeCity.Viewer.Common.DocumentModel.NullInstance;
        private bool _useHyperlinkSettings;
        private ColorValue _hyperlinkBackColor = new ColorValue(0, 255, 255, 255);
        private ColorValue _hyperlinkForeColor = new ColorValue(255, 0, 0, 255);
        private bool _hyperlinkUnderline = true;

        public ReportModelBase Report
        {
            get { return _report; }
            internal set { SetProperty(() => Report, ref _report, value); }
        }

        public GrapeCity.Viewer.Common.DocumentModel Document
        {
            get { return _document; }
            set { SetProperty(() => Document, ref _document, value ?? GrapeCity.Viewer.Common.DocumentModel.NullInstance); }
        }

        public bool UseHyperlinkSettings
        {
            get { return _useHyperlinkSettings; }
            set { SetProperty(() => UseHyperlinkSettings, ref _useHyperlinkSettings, value); }
        }

        public ColorValue HyperlinkBackColor
        {
            get { return _hyperlinkBackColor; }
            set { SetProperty(() => HyperlinkBackColor, ref _hyperlinkBackColor, value); }
        }

        public ColorValue HyperlinkForeColor
        {
            get { return _hyperlinkForeColor; }
            set { SetProperty(() => HyperlinkForeColor, ref _hyperlinkForeColor, value); }
        }

        public bool HyperlinkUnderline
        {
            get { return _hyperlinkUnderline; }
            set { SetProperty(() => HyperlinkUnderline, ref _hyperlinkUnderline, value); }
        }
    }

    public enum LoadState
    {
        NotLoaded,
        Loading,
        Completed,
        Cancelled,
    }

    public enum DocumentFormat
    {
        Rdlx,
        Rpx,
        Rdf,
    }

    /// <summary>A report the viewer shows: loaded by a loader, run into a document handed to the consumer.</summary>
    public abstract class ReportModelBase : ActiveModel, IDisposable
    {
        private readonly SynchronizationContext _context;
        private readonly IDocumentConsumer _consumer;
        private LoadState _loadState;

        protected ReportModelBase(SynchronizationContext context, IDocumentConsumer consumer)
        {
            _context = context;
            _consumer = consumer;
        }

        public LoadState LoadState
        {
            get { return _loadState; }
            protected set { SetProperty(() => LoadState, ref _loadState, value); }
        }

        /// <summary>Whether the viewer runs the report as soon as it is set.</summary>
        public virtual bool AutoRun => true;

        public virtual void Load(IDocumentLoader loader)
        {
            loader.Load(this);
        }

        public abstract void Run();

        public virtual void Stop()
        {
            LoadState = LoadState.Cancelled;
        }

        /// <summary>Hands the document to the consumer, on the report's context when it has one.</summary>
        protected void SetDocument(GrapeCity.Viewer.Common.DocumentModel document)
        {
            if (_consumer == null)
                return;
            if (_context == null)
                _consumer.Document = document;
            else
                _context.Send(_ => _consumer.Document = document, null);
        }

        public virtual void Dispose()
        {
        }
    }

    /// <summary>Gets a report of its format and fills it, e.g. from a file.</summary>
    public interface IDocumentLoader
    {
        DocumentFormat Format { get; }

        void Load(ReportModelBase report);
    }

    public interface IApplicationContext
    {
        SynchronizationContext Context { get; }

        ReportModelBase CreateReport(DocumentFormat format);
    }

    public interface ILoadableFromFileAndStream
    {
        void LoadFromFile(FileInfo file);

        void LoadFromStream(Stream stream);

        void LoadFromStream(Stream stream, Uri baseUri);
    }

    public interface IParameterizedReport
    {
        IList<IReportParameter> Parameters { get; }

        /// <summary>Puts every parameter back to its default value.</summary>
        void Refresh();
    }

    public interface IReportParameter
    {
        string Name { get; }

        string Prompt { get; }

        object Value { get; set; }
    }

    public interface IReportParameterValue
    {
    }

    public enum ReportParameterType
    {
        Bool,
        String,
        DateTime,
    }

    public enum ErrorState
    {
        Ok,
        ValidationFailed,
    }

    /// <summary>One pane of the viewer; only the active pane shows selection frames.</summary>
    public class ReportPaneModel : ActiveModel
    {
        private bool _isActive = true;

        public bool IsActive
        {
            get { return _isActive; }
            set { SetProperty(() => IsActive, ref _isActive, value); }
        }
    }
}
