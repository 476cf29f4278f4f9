/*
 * Builds the view model for one page of an AnnotationBook. Items wraps each annotation on the page
 * in an AnnotationItemViewModel. Adorners holds a BorderedAdornerViewModel for each selected item,
 * but only when the selection lies on this page and the report pane, if there is one, is active.
 * The page's Items collection, the book's Selection and the pane's IsActive are watched; each
 * change disposes the old members of the matching list and rebuilds it. HitTest resolves a point
 * to an adorner handle or an item, and Dispose releases the subscriptions and the child view
 * models.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using GrapeCity.Viewer.Common.Model;
using GrapeCity.Viewer.Common.Model.Annotations;

namespace GrapeCity.Viewer.Common.ViewModel
{
    public sealed class AnnotationLayerViewModel : ActiveModel, IDisposable
    {
        /// <summary>
        /// Shared placeholder with empty lists over AnnotationsPage.NullInstance and no
        /// subscriptions.
        /// </summary>
        public static readonly AnnotationLayerViewModel EmptyPage = new AnnotationLayerViewModel();

        private readonly AnnotationsPage _page;
        private IList<BorderedAdornerViewModel> _adorners;
        private IList<AnnotationItemViewModel> _items;

        public IList<BorderedAdornerViewModel> Adorners 
        {
            get { return _adorners; }
            private set { this.SetProperty(() => this.Adorners, ref this._adorners, value); }
        }

        public IList<AnnotationItemViewModel> Items
        {
            get { return _items; }
            private set { this.SetProperty(() => this.Items, ref this._items, value); }
        }

        private readonly DisposablesCollection _disposables = new DisposablesCollection();

        private AnnotationLayerViewModel()
        {
            this._adorners = new BorderedAdornerViewModel[0];
            this._items = new AnnotationItemViewModel[0];
            this._page = AnnotationsPage.NullInstance;
        }

        internal AnnotationLayerViewModel(AnnotationBook book, int pageIndex)
            : this(book, pageIndex, null)
        { }

        internal AnnotationLayerViewModel(AnnotationBook book, int pageIndex, ReportPaneModel reportPaneModel)
        {
            this._page = book.Pages[pageIndex];
            // A null pane counts as always active.
            Func<bool> isViewActive = () => reportPaneModel == null || reportPaneModel.IsActive;

            if (DesignModeDetector.NotInDesignTool)
            {
                // Selection changes rebuild the adorners using the pane's current state, so a
                // selection made while the pane is inactive yields no adorners.
                this._disposables.Add(
                    book.Listen(b => b.Selection, () => this.CreateAdorners(book, pageIndex, isViewActive())),
                    this._page.ListenCollection(p => p.Items, args =>
                    {
                        // The item list is rebuilt as a new read-only list so that the Items
                        // change is raised; the old item view models are disposed to release
                        // their item listeners.
                        this.Items.ForEach(i => i.Dispose());
                        this.Items = this._page.Items.Select(item =>  new AnnotationItemViewModel(item)).ToList().AsReadOnly();
                    })
                    );
                // Reactivating the pane rebuilds the adorners for the current selection;
                // deactivating it empties them.
                if (reportPaneModel != null)
                {
                    this._disposables.Add(
                        reportPaneModel.Listen(p => p.IsActive, () => this.CreateAdorners(book, pageIndex, reportPaneModel.IsActive))
                        );
                }
            }

            // Runs after the subscriptions are set up; Adorners is still null here, which
            // CreateAdorners allows for.
            this.CreateAdorners(book, pageIndex, isViewActive());

            // Assigned through the field, so no Items change is raised during construction.
            this._items = this._page.Items.Select(item => new AnnotationItemViewModel(item)).ToList().AsReadOnly();
        }

        private void CreateAdorners(AnnotationBook book, int pageIndex, bool isPaneActive)
        {
            // The old adorners are disposed before being replaced, so their item listeners are
            // released.
            if (this.Adorners != null)
                this.Adorners.ForEach(a => a.Dispose());

            // Example: with the selection on page 2, the layer for page 5 gets an empty list, and
            // so does the layer for page 2 while its pane is inactive.
            if (book.Selection.IsEmpty || book.Selection.PageIndex != pageIndex || !isPaneActive)
            {
                // An already empty list is kept rather than reassigned, so repeated rebuilds with
                // nothing to show do not replace the list.
                if (this.Adorners == null || this.Adorners.Count != 0)
                    this.Adorners = new BorderedAdornerViewModel[0];
            }
            else
            {
                this.Adorners = book.Selection.Items.Select(item => new BorderedAdornerViewModel(item)).ToList().AsReadOnly();
            }
        }

        public HitTestInfo HitTest(double x, double y)
        {
            // Adorner handles are tested before item bounds, so a handle reaching past an item's
            // bounds wins over the item below it; adorners exist only for selected items.
            foreach(var adorner in this._adorners)
            {
                var hit = adorner.HitTest(x, y);
                if (hit != AdornerHandleType.None)
                {
                    return new HitTestInfo { Item = adorner.HostItem, Handle = hit };
                }
            }
            // Items are tested in page order, and the first one whose bounds contain the point is
            // returned as a move target.
            foreach (var item in this._page.Items)
            {
                if (item.Bounds.Contains(x, y))
                {
                    return new HitTestInfo { Item = item, Handle = AdornerHandleType.Move };
                }
            }

            // Item stays null in this result.
            return new HitTestInfo { Handle = AdornerHandleType.None };
        }

        public sealed class HitTestInfo
        {
            public static HitTestInfo CreateEmpty()
            {
                return new HitTestInfo { Handle = AdornerHandleType.None };
            }

            /// <summary>
            /// Depends only on Handle, not on whether Item is set.
            /// </summary>
            public bool IsEmpty
            {
                get { return this.Handle == AdornerHandleType.None; }
            }

            public AnnotationItem Item { get; internal set; }

            public AdornerHandleType Handle { get; internal set; }

        }

        /// <summary>
        /// After ending the subscriptions, also disposes the adorners and item view models still
        /// held.
        /// </summary>
        public void Dispose()
        {
            this._disposables.Dispose();
            if (this._adorners != null)
                this._adorners.ForEach(a => a.Dispose());
            this._items.ForEach(i => i.Dispose());
        }
    }
}
