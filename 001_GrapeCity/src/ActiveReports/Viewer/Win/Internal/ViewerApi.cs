/*
 * Wraps the viewer model and view model in a host-facing API. It loads documents by having the
 * application context create a report model and passing it to the view model's Load or SetReport
 * command. It also exports or renders the current document and keeps Rdf hyperlink preferences and
 * search highlighting in step with the model. Before each load and on Dispose it unsubscribes from
 * the current section document's events, and its event handlers run their work on the context's
 * SynchronizationContext. The two reset flags stop the model's highlight listener and the
 * document's search event from re-triggering each other.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Linq.Expressions;
using System.Threading;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.Export;
using GrapeCity.ActiveReports.Extensibility.Rendering;
using GrapeCity.ActiveReports.Extensibility.Rendering.IO;
using GrapeCity.ActiveReports.Viewer.Win.Rdf;
using GrapeCity.ActiveReports.Viewer.Win.Rdlx;
using GrapeCity.ActiveReports.Viewer.Win.Rpx;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Model;
using GrapeCity.Viewer.Common.ViewModel;
using Color = System.Drawing.Color;

namespace GrapeCity.ActiveReports.Viewer.Win.Internal
{
    public class ViewerApi : IDisposable
    {
        #region private variables
        private readonly ViewerModel _viewerModel;
        private readonly ViewerViewModel _viewerViewModel;
        private readonly IApplicationContext _context;
        private readonly Action _refreshToolbar;
        /// <summary>
        /// Each flag is set to false while one side of the search sync is writing, so the other
        /// side's handler skips its reaction instead of echoing the change back.
        /// </summary>
        private bool _resetViewerSearchResult = true;
        private bool _resetDocumentSearchResult = true;
        /// <summary>
        /// Both values are carried between CalcMaxPageSize calls, _index by ref, and are reset when
        /// the report changes or a document becomes available.
        /// </summary>
        private int _index;
        private Size _maxPageSize;
        #endregion

        public ViewerApi(ViewerModel viewerModel, ViewerViewModel viewerViewModel, IApplicationContext context, Action refreshToolbar)
        {
            _viewerModel = viewerModel;
            _viewerViewModel = viewerViewModel;
            _context = context;
            _refreshToolbar = refreshToolbar;

            // A new report starts the page-size accumulation from zero so sizes from the previous
            // report do not carry over.
            _viewerModel.Listen(m => m.Report, () =>
            {
                ResetExternalRunVariables();
            });
            // When the highlighted search result changes on the model, the section document's find
            // selection is cleared; skipped when no document model is set, when
            // OnSearchResultChanged caused the change, or when there is no section document.
            _viewerModel.Listen(m => m.Document, d => d.HighlightSearchResult, () =>
            {
                if (_viewerModel.Document == DocumentModel.NullInstance)
                {
                    return;
                }
                if (!_resetDocumentSearchResult)
                {
                    return;
                }
                if (Document == null)
                {
                    return;
                }
                // Suppresses OnSearchResultChanged for any SearchResultChanged raised during the
                // clear, which would otherwise reset the model highlight again.
                _resetViewerSearchResult = false;
                Document.ClearFindTextSelection();
                InvalidateCachesOnSearch();
                _resetViewerSearchResult = true;
            });
            // Hyperlink preferences are reapplied when the document or any of the four hyperlink
            // properties changes.
            _viewerModel.Listen(m => m.Document, ApplyHyperlinkSettings);
            _viewerModel.Listen(m => m.UseHyperlinkSettings, ApplyHyperlinkSettings);
            _viewerModel.Listen(m => m.HyperlinkBackColor, ApplyHyperlinkSettings);
            _viewerModel.Listen(m => m.HyperlinkForeColor, ApplyHyperlinkSettings);
            _viewerModel.Listen(m => m.HyperlinkUnderline, ApplyHyperlinkSettings);
        }

        /// <summary>
        /// Dispose only detaches the event handlers; it does not dispose the document or the
        /// models.
        /// </summary>
        public void Dispose()
        {
            // Unsubscribe from Document events for Rdf Viewer.
            UnsubscribeFromDocumentEvents(CurrentSectionDocument);
        }

        /// <summary>
        /// Runs loadCompletedAction the first time LoadState is Completed or Cancelled, then
        /// disposes the subscription; runOnce blocks a second run from any notification that
        /// arrives before the disposal takes effect.
        /// </summary>
        public static void OnLoadCompleted(ReportModelBase report, Action loadCompletedAction)
        {
            var unsubscribe = new DisposablesCollection();
            var runOnce = false;
            unsubscribe.Add(report.Observe(r => r.LoadState, null, state =>
            {
                if (runOnce)
                {
                    return;
                }
                if (report.LoadState == LoadState.Completed || report.LoadState == LoadState.Cancelled)
                {
                    runOnce = true;
                    loadCompletedAction();
                    unsubscribe.Dispose();
                }
            }));
        }

        #region hyperlink properties
        /// <summary>
        /// Applies only to Rdf documents; when the settings are off, fixed values (transparent
        /// back, black fore, no underline) overwrite whatever the model holds.
        /// </summary>
        private void ApplyHyperlinkSettings()
        {
            var rdfDocument = _viewerModel.Document as RdfDocumentModel;
            if (rdfDocument == null)
            {
                return;
            }
            var prefs = rdfDocument.Document.UserPreferences;
            if (_viewerModel.UseHyperlinkSettings)
            {
                prefs.HyperLinkBackColor = _viewerModel.HyperlinkBackColor.ToSystem();
                prefs.HyperLinkForeColor = _viewerModel.HyperlinkForeColor.ToSystem();
                prefs.HyperLinkUnderline = _viewerModel.HyperlinkUnderline;
            }
            else
            {
                prefs.HyperLinkBackColor = Color.Transparent;
                prefs.HyperLinkForeColor = Color.Black;
                prefs.HyperLinkUnderline = false;
            }
            prefs.UseHyperLinkSettings = _viewerModel.UseHyperlinkSettings;
        }
        #endregion
        #region export methods
        /// <summary>
        /// An Rdf document can be exported once it is not in progress, and an Rdlx document once it
        /// has at least one page; any other document model gives false.
        /// </summary>
        public bool CanExport
        {
            get
            {
                var rdfDocument = _viewerModel.Document as RdfDocumentModel;
                var rdlxDocument = _viewerModel.Document as RdlxDocumentModel;
                return rdfDocument != null && rdfDocument.Document != null && !rdfDocument.Document.InProgress ||
                       rdlxDocument != null && rdlxDocument.Document != null && rdlxDocument.PageCount > 0;
            }
        }

        /// <summary>
        /// The Rdf model is checked first and the Rdlx model only if it is not Rdf; either with no
        /// loaded document raises InvalidOperationException.
        /// </summary>
        public void Export(IDocumentExportEx filter, FileInfo file, string pageRange)
        {
            var rdfDocument = _viewerModel.Document as RdfDocumentModel;
            if (rdfDocument == null)
            {
                var rdlxDocument = _viewerModel.Document as RdlxDocumentModel;
                if (rdlxDocument == null || rdlxDocument.Document == null)
                {
                    throw new InvalidOperationException("No document is loaded");
                }
                filter.Export(rdlxDocument.Document, file.FullName, pageRange);
            }
            else
            {
                if (rdfDocument.Document == null)
                {
                    throw new InvalidOperationException("No document is loaded");
                }
                filter.Export(rdfDocument.Document, file.FullName, pageRange);
            }
        }

        /// <summary>
        /// Same dispatch as the file overload, but writes to the caller's stream.
        /// </summary>
        public void Export(IDocumentExportEx filter, Stream stream, string pageRange)
        {
            var rdfDocument = _viewerModel.Document as RdfDocumentModel;
            if (rdfDocument == null)
            {
                var rdlxDocument = _viewerModel.Document as RdlxDocumentModel;
                if (rdlxDocument == null || rdlxDocument.Document == null)
                {
                    throw new InvalidOperationException("No document is loaded");
                }
                filter.Export(rdlxDocument.Document, stream, pageRange);
            }
            else
            {
                if (rdfDocument.Document == null)
                {
                    throw new InvalidOperationException("No document is loaded");
                }
                filter.Export(rdfDocument.Document, stream, pageRange);
            }
        }
        #endregion
        #region special Rdlx export methods
        /// <summary>
        /// Rdlx only; a null settings collection is replaced by an empty one before rendering.
        /// </summary>
        public void Render(IRenderingExtension extension, StreamProvider streamProvider, NameValueCollection settings)
        {
            var rdlxDocumentModel = _viewerModel.Document as RdlxDocumentModel;
            if (rdlxDocumentModel == null)
            {
                throw new InvalidOperationException("Operation is not supported for section report");
            }
            if (rdlxDocumentModel.Document == null)
            {
                throw new InvalidOperationException("No document is loaded");
            }
            rdlxDocumentModel.Document.Render(extension, streamProvider, settings ?? new NameValueCollection());
        }
        #endregion
        /// <summary>
        /// Gets or sets a value indicating the number of pages to preview. Defatult value is 0, 
        /// which work as well as <see cref="System.Int32.MaxValue"/> - all pages for preview.
        /// </summary>
        public int PreviewPages { get; set; }

        /// <summary>
        /// Gets or sets <see cref="SectionDocument"/> of the report. Getter can return null if there is no active document.
        /// </summary>
        public SectionDocument Document
        {
            // Reading this property can load a document: with an Rdf-type report it returns that
            // report's document (possibly null), with any other non-null document model it returns
            // null, and with nothing loaded it creates an empty SectionDocument and loads it
            // through LoadDocument.
            get
            {
                var report = _viewerModel.Report as RdfDocumentReportBase;
                if (report != null)
                {
                    return report.Document;
                }
                if (_viewerModel.Document != DocumentModel.NullInstance)
                {
                    return null;
                }
                var document = new SectionDocument();
                LoadDocument(document);
                return document;
            }
            set
            {
                // Null is replaced by an empty SectionDocument, so setting null still replaces the
                // current document.
                var document = value ?? new SectionDocument();
                LoadDocument(document);
            }
        }

        /// <summary>
        /// If the Load command refuses the loader, nothing is loaded, but the old document has
        /// already been unsubscribed and the toolbar is still refreshed.
        /// </summary>
        public void LoadDocument(IDocumentLoader parameter)
        {
            UnsubscribeFromDocumentEvents(CurrentSectionDocument);
            var command = _viewerViewModel.Load;
            if (command.CanExecute(parameter))
            {
                command.Execute(parameter);
            }
            RefreshToolbar();
        }

        public void LoadDocument(PageDocument pageDocument)
        {
            UnsubscribeFromDocumentEvents(CurrentSectionDocument);
            var command = _viewerViewModel.SetReport;

            // A PreviewPages value of zero or less becomes int.MaxValue (for example 0 gives
            // int.MaxValue and 5 gives 5).
            var report = _context.CreateReport(DocumentFormat.Rdlx);
            ((RdlReport)report).LoadFromReportRuntime(pageDocument, PreviewPages <= 0 ? int.MaxValue : PreviewPages);
            if (command.CanExecute(report))
            {
                command.Execute(report);
            }
            RefreshToolbar();
        }

        public void LoadDocument(SectionReport report)
        {
            UnsubscribeFromDocumentEvents(CurrentSectionDocument);
            var command = _viewerViewModel.SetReport;
            // The context creates a fresh Rpx model, so LoadFromReport's already-loaded check does
            // not fire here.
            var model = _context.CreateReport(DocumentFormat.Rpx);
            ((RpxReport)model).LoadFromReport(report, PreviewPages <= 0 ? int.MaxValue : PreviewPages);
            if (command.CanExecute(model))
            {
                command.Execute(model);
            }
            RefreshToolbar();
        }

        /// <summary>
        /// Only this overload subscribes to section document events, and it does so after SetReport
        /// so the handlers see the new report.
        /// </summary>
        public void LoadDocument(SectionDocument document)
        {
            UnsubscribeFromDocumentEvents(CurrentSectionDocument);// for consecutive calls from UI
            var command = _viewerViewModel.SetReport;
            var report = (RdfDocumentReport) _context.CreateReport(DocumentFormat.Rdf);
            report.LoadFromInstance(document);
            if (command.CanExecute(report))
            {
                command.Execute(report);
            }
            SubscribeToDocumentEventsOnce(document);
            RefreshToolbar();
        }

        /// <summary>
        /// Only matches RdfDocumentReport; for other report types, including Rpx reports, it
        /// returns null and no events are unsubscribed.
        /// </summary>
        private SectionDocument CurrentSectionDocument
        {
            get
            {
                var report = _viewerModel.Report as RdfDocumentReport;
                return report != null ? report.Document : null;
            }
        }

        private void RefreshToolbar()
        {
            _refreshToolbar();
        }

        /// <summary>
        /// Removing each handler before adding it leaves exactly one subscription per event, even
        /// though OnSectionDocumentStateChanged reloads the same document through LoadDocument.
        /// </summary>
        private void SubscribeToDocumentEventsOnce(SectionDocument document)
        {
            if (document == null)
            {
                return;
            }
            document.StateChanged -= OnSectionDocumentStateChanged;
            document.SearchResultChanged -= OnSearchResultChanged;
            document.Pages.Changed -= OnPagesChanged;
            document.StateChanged += OnSectionDocumentStateChanged;
            document.SearchResultChanged += OnSearchResultChanged;
            document.Pages.Changed += OnPagesChanged;
        }

        private void UnsubscribeFromDocumentEvents(SectionDocument document)
        {
            if (document == null)
            {
                return;
            }
            document.StateChanged -= OnSectionDocumentStateChanged;
            document.SearchResultChanged -= OnSearchResultChanged;
            document.Pages.Changed -= OnPagesChanged;
        }

        /// <summary>
        /// A search change raised by the document resets the model highlight to BeforeBegin;
        /// clearing _resetDocumentSearchResult stops the constructor's highlight listener from
        /// clearing the document's find selection in response.
        /// </summary>
        private void OnSearchResultChanged(object sender, EventArgs eventArgs)
        {
            if (_resetViewerSearchResult)
            {
                _resetDocumentSearchResult = false;
                _viewerModel.Document.HighlightSearchResult = SearchResult.BeforeBegin;
                InvalidateCachesOnSearch();
                _resetDocumentSearchResult = true;
            }
        }

        private void OnPagesChanged(object sender, EventArgs eventArgs)
        {
            // The document is read before marshaling and captured, so the update applies to the
            // document current when the event fired.
            var document = CurrentSectionDocument;
            if (document == null)
            {
                return;
            }
            Send(_context.Context, () =>
            {
                var pageCount = document.Pages.Count;
                _viewerModel.Document.PageCount = pageCount;
                // The running max size and _index are fed back in, so each page-change event
                // extends the previous result instead of starting over.
                _maxPageSize = RdfDocumentReportBase.CalcMaxPageSize(document, pageCount, _maxPageSize, ref _index);
                _viewerModel.Document.MaxPageSize = _maxPageSize;
            });
        }

        private void OnSectionDocumentStateChanged(object sender, StateChangedArgs e)
        {            
            // When the document becomes available, the size accumulation restarts from index 0
            // over all pages and the document is reloaded through LoadDocument; other states
            // install a new Rdf document model whose TotalPageCount is 1000000.
            if (e.State == State.DocumentAvailable)
            {
                Send(_context.Context, () =>
                {
                    var document = (SectionDocument)sender;
                    _index = 0;
                    _maxPageSize = RdfDocumentReportBase.CalcMaxPageSize(document, document.Pages.Count, _maxPageSize, ref _index);
                    _viewerModel.Document.MaxPageSize = _maxPageSize;
                    LoadDocument(sender as SectionDocument);
                });
            }
            else
            {
                Send(_context.Context, () =>
                {
                    _viewerModel.Document = new RdfDocumentModel(sender as SectionDocument) { TotalPageCount = 1000000 };
                });
            }
        }
     
        /// <summary>
        /// SynchronizationContext.Send is synchronous, so the raising thread waits until the action
        /// has run on the context's thread.
        /// </summary>
        private static void Send(SynchronizationContext context, Action action)
        {
            context.Send(_ => { action(); }, null);
        }

        private void ResetExternalRunVariables()
        {
            _index = 0;
            _maxPageSize = Size.Empty;
        }

        /// <summary>
        /// Runs only for an Rdf document model whose section document exists and is not in
        /// progress; it then drops the page caches of both panes in single- and multi-page view so
        /// pages are drawn again with the new highlight.
        /// </summary>
        private void InvalidateCachesOnSearch()
        {
            if (!(_viewerModel.Document is RdfDocumentModel) || Document == null || Document.InProgress)
            {
                return;
            }
            _viewerViewModel.PrimaryReportPane.SinglePageViewModel.InvalidateCache();
            _viewerViewModel.PrimaryReportPane.MultiPageViewModel.InvalidateCache();
            
            _viewerViewModel.SecondaryReportPane.SinglePageViewModel.InvalidateCache();
            _viewerViewModel.SecondaryReportPane.MultiPageViewModel.InvalidateCache();
        }
    }
}
