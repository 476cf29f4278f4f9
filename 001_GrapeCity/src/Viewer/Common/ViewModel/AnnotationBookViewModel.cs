/*
 * Presents an AnnotationBook's pages as a read-only, change-notifying collection of per-page
 * AnnotationLayerViewModel objects. A layer is created only when its page is first indexed or
 * enumerated, and it is then cached by page index. Changes to the book's Pages collection drop the
 * cached layers whose indexes may have shifted. Those changes are forwarded to CollectionChanged
 * subscribers, followed by PageCount and Count notifications when the page count can change.
 * Dispose ends the Pages subscription and disposes the cached layers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using GrapeCity.Viewer.Common.Implementation;
using GrapeCity.Viewer.Common.Model;
using GrapeCity.Viewer.Common.Model.Annotations;

namespace GrapeCity.Viewer.Common.ViewModel
{
    public sealed class AnnotationBookViewModel : ActiveModel, INotificationCollection<AnnotationLayerViewModel>
    {
        private readonly AnnotationBook _book;
        /// <summary>
        /// Builds the layer for a page index and passes the constructor's reportPaneModel along, so
        /// every layer follows the same pane's active state.
        /// </summary>
        private readonly Func<int, AnnotationLayerViewModel> _layerFactory;
        /// <summary>
        /// Maps page index to layer; a null value marks a slot whose page was replaced, and the
        /// indexer must rebuild it.
        /// </summary>
        private readonly Dictionary<int, AnnotationLayerViewModel> _cachedViews;
        private readonly DisposablesCollection _disposables = new DisposablesCollection();

        /// <summary>
        /// Without a report pane, the layers treat their view as always active when deciding
        /// whether to show selection adorners.
        /// </summary>
        internal AnnotationBookViewModel(AnnotationBook book)
            : this(book, null)
        { }

        public AnnotationBookViewModel(AnnotationBook book, ReportPaneModel reportPaneModel)
        {
            if (book == null)
                throw new ArgumentNullException("book");

            _book = book;
            _cachedViews = new Dictionary<int, AnnotationLayerViewModel>();
            _layerFactory = pageIndex => new AnnotationLayerViewModel(book, pageIndex, reportPaneModel);

            // In a design tool no listener is attached, so page changes there never invalidate the
            // cache.
            if (DesignModeDetector.NotInDesignTool)
            {
                _disposables.Add(
                    book.ListenCollection(b => b.Pages, OnPagesCollectionChanged));
            }

            // Added to _disposables, so Dispose also disposes the cached layers and empties the
            // cache.
            _disposables.Add(() => ClearAll());
        }

        private void ClearAll()
        {
            // Skips the null slots left by Replace.
            this._cachedViews.Values.Where(v => v != null).ForEach(v => v.Dispose());
            this._cachedViews.Clear();
        }

        private void OnPagesCollectionChanged(NotifyCollectionChangedEventArgs args)
        {
            switch (args.Action)
            {
                case NotifyCollectionChangedAction.Reset:
                case NotifyCollectionChangedAction.Move:
                    ClearAll();
                    break;

                case NotifyCollectionChangedAction.Add:
                case NotifyCollectionChangedAction.Remove:
                    // The unused index in the event args is -1, so Max picks the insert or remove
                    // position. Only layers at or after that position see their page shift. For an
                    // insert at 3 with pages 0, 2 and 5 cached, page 5 forces a full clear; with
                    // only 0 and 2 cached, nothing is dropped.
                    if (_cachedViews.Keys.Any(i => i >= Math.Max(args.NewStartingIndex, args.OldStartingIndex)))
                    {
                        ClearAll();
                    }
                    break;

                case NotifyCollectionChangedAction.Replace:
                    // Makes the indexer build a new layer for the replaced page on its next
                    // access.
                    _cachedViews[args.NewStartingIndex] = null;
                    break;
            }
            this.RaiseCollectionChanged(args);
            // A replacement leaves the page count unchanged, so the count notifications are
            // skipped.
            if (args.Action != NotifyCollectionChangedAction.Replace)
            {
                RaisePropertyChanged(() => this.PageCount);
                RaisePropertyChanged(() => this.Count);
            }
        }

        #region IReadOnlyCollection

        public int PageCount => _book.Pages.Count;

        public int Count => _book.Pages.Count;

        public AnnotationLayerViewModel this[int pageIndex]
        {
            get
            {
                if (pageIndex < 0 || pageIndex >= this.PageCount)
                    throw new ArgumentOutOfRangeException(nameof(pageIndex));

                // Both a missing entry and a null slot lead to a new layer from _layerFactory.
                if (!_cachedViews.TryGetValue(pageIndex, out var page) || page == null)
                {
                    _cachedViews[pageIndex] = page = _layerFactory(pageIndex);
                }
                return page;
            }
        }

        #endregion

        private event NotifyCollectionChangedEventHandler _collectionChanged;

        private void RaiseCollectionChanged(NotifyCollectionChangedEventArgs args)
        {
            this._collectionChanged?.Invoke(this, args);
        }

        #region Public interfaces

        [Obsolete("For internal use only")]
        public AnnotationBook Book => _book;

        /// <summary>
        /// Forwards to the private backing event, so the args raised in OnPagesCollectionChanged
        /// reach subscribers with this object as sender.
        /// </summary>
        public event NotifyCollectionChangedEventHandler CollectionChanged
        {
            add { _collectionChanged += value; }
            remove { _collectionChanged -= value; }
        }

        public void Dispose()
        {
            _disposables.Dispose();
        }

        public IEnumerator<AnnotationLayerViewModel> GetEnumerator()
        {
            // Goes through the indexer, so enumerating creates and caches a layer for every page
            // not yet built.
            for (int i = 0; i < _book.Pages.Count; i++)
            {
                yield return this[i];
            }
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return this.GetEnumerator();
        }

        #endregion
    }
}
