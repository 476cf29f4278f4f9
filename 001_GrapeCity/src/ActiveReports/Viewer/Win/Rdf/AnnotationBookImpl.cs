/*
 * Adapts an RDF document's pages and annotations to the viewer's annotation model and keeps the
 * two in step in both directions. AnnotationBookImpl holds one AnnotationsPageImpl per native page
 * and re-syncs that list when the document's page counts change. Each page adapter wraps its
 * native annotation collection in AnnoItems: edits made through AnnoItems are pushed to the native
 * collection, and native events are mirrored back. Reference checks on NativeItem stop a change
 * from being applied twice when it echoes back. RdfAnnotationItem forwards the native annotation's
 * property changes and widens the paint area of lines for arrow caps and text.
 */
namespace GrapeCity.ActiveReports.Viewer.Win.Rdf
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Drawing;
    using System.Linq;
    using GrapeCity.ActiveReports.Document.Section;
    using GrapeCity.ActiveReports.Document.Section.Annotations;
    using GrapeCity.ActiveReports.Viewer.Win.Rendering;
    using GrapeCity.Viewer.Common;
    using GrapeCity.Viewer.Common.Model;
    using GrapeCity.Viewer.Common.Model.Annotations;

    internal sealed class AnnotationBookImpl : AnnotationBook
    {
        public AnnotationBookImpl(RdfDocumentModel document)
            : base(CreateAnnotationPages(document))
        {
            // When PageCount changes, only pages past the current adapter count are appended;
            // existing adapters are not checked against the document.
            document.Listen(d => d.PageCount, () =>
            {
                var cnt = document.Document?.Pages.Count ?? 0;
                for (var i = Pages.Count; i < cnt; i++ )
                    Pages.Add(new AnnotationsPageImpl(document.Document.Pages[i]));
            });
            // When TotalPageCount changes, the adapters are reconciled with the native pages by
            // Identifier. A mismatch inserts a new adapter instead of replacing the old one, so
            // the old adapter shifts to i+1 and is compared on the next pass. Example: adapters
            // [A,C] and native pages [A,B,C]: at i=1, C differs from B, so B is inserted, giving
            // [A,B,C], and C then matches at i=2.
            document.Listen(d => d.TotalPageCount, () =>
            {
                var cnt = document.Document?.Pages.Count ?? 0;
                for ( var i = 0; i < cnt; i++ )
                {
                    var nativePage = document.Document.Pages[i];
                    var pageAdapter = i < Pages.Count ? (AnnotationsPageImpl)Pages[i] : null;
                    if ( pageAdapter == null )
                    {
                        Pages.Add( new AnnotationsPageImpl( nativePage ) );
                    }
                    else if ( pageAdapter.PageIdentifier != nativePage.Identifier )
                    {
                        Pages.Insert( i, new AnnotationsPageImpl( nativePage ) );
                    }
                }
                // Drops any adapters left beyond the native page count, such as those for pages
                // that were removed.
                while ( Pages.Count > cnt )
                    Pages.RemoveAt( Pages.Count - 1 );
            });
        }

        /// <summary>
        /// Builds the initial adapter list from document.PageCount, with a null count giving an
        /// empty book. It reads document.Document.Pages for each index below that count.
        /// </summary>
        private static ObservableCollection<AnnotationsPage> CreateAnnotationPages(RdfDocumentModel document)
        {
            var pages = Enumerable.Range(0, document.PageCount ?? 0)
                .Select(i => new AnnotationsPageImpl(document.Document.Pages[i]));
            return new ObservableCollection<AnnotationsPage>(pages.Cast<AnnotationsPage>().ToList());
        }

        /// <summary>
        /// Makes a new native annotation of the matching type with the given bounds and wraps it;
        /// the item is not yet on any page. The Square kind maps to AnnotationRectangle. Any kind
        /// outside these seven throws NotImplementedException.
        /// </summary>
        public override AnnotationItem Create(AnnotationKind type, Rect bounds)
        {
			switch (type)
            {
                case AnnotationKind.Arrow: return RdfAnnotationItem.Create<AnnotationArrow>(bounds);
                case AnnotationKind.Balloon: return RdfAnnotationItem.Create<AnnotationBalloon>(bounds);
                case AnnotationKind.Circle: return RdfAnnotationItem.Create<AnnotationCircle>(bounds);
                case AnnotationKind.Image: return RdfAnnotationItem.Create<AnnotationImage>(bounds);
                case AnnotationKind.Line: return RdfAnnotationItem.Create<AnnotationLine>(bounds);
                case AnnotationKind.Square: return RdfAnnotationItem.Create<AnnotationRectangle>(bounds);
                case AnnotationKind.Text: return RdfAnnotationItem.Create<AnnotationText>(bounds);
                default: throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Accepts the same seven kinds that Create handles, so a caller that checks CanCreate
        /// first does not reach the exception in Create.
        /// </summary>
        public override bool CanCreate(AnnotationKind type)
        {
			switch (type)
            {
                case AnnotationKind.Text:
                case AnnotationKind.Circle:
                case AnnotationKind.Square:
                case AnnotationKind.Arrow:
                case AnnotationKind.Balloon:
                case AnnotationKind.Line:
                case AnnotationKind.Image:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Adapter for one native page. It keeps the page's Identifier so the book can match
        /// adapters to pages, and it mirrors the page's annotations into an AnnoItems collection.
        /// </summary>
        private class AnnotationsPageImpl : AnnotationsPage
        {
            private readonly Guid _pageIdentifier;
            private readonly AnnoItems _items;

            public AnnotationsPageImpl(Page page)
            {
                if (page == null) throw new ArgumentNullException(nameof(page));
                _pageIdentifier = page.Identifier;
                // Wraps every annotation that already exists on the page, in native order, so that
                // index i in _items and in the native collection refer to the same annotation.
                var items = page.Annotations.Cast<Annotation>().Select(a => new RdfAnnotationItem(a));
                _items = new AnnoItems(page, items.Cast<AnnotationItem>().ToList());

                // Each handler is removed before it is added, so this adapter has at most one
                // subscription per event.
                page.Annotations.AnnotationAdded -= OnNativeAnnotationAdded;
                page.Annotations.AnnotationAdded += OnNativeAnnotationAdded;
                page.Annotations.AnnotationRemoved -= OnNativeAnnotationRemoved;
                page.Annotations.AnnotationRemoved += OnNativeAnnotationRemoved;
                page.Annotations.CollectionCleared -= OnAnnotationsCollectionCleared;
                page.Annotations.CollectionCleared += OnAnnotationsCollectionCleared;
            }

            void OnAnnotationsCollectionCleared()
            {
                // ClearItems in AnnoItems clears the native collection, which raises
                // CollectionCleared again; by then _items is already empty, so this check ends the
                // loop.
                if (_items.Count != 0) // NOTE: we don't want to Clear twice
                    _items.Clear();
            }

            /// <summary>
            /// An annotation added through AnnoItems.InsertItem already has its wrapper in _items
            /// before the native Add runs. The reference lookup therefore skips it, and only
            /// annotations added directly to the native collection get a new wrapper.
            /// </summary>
            void OnNativeAnnotationAdded(AnnotationCollection _, Annotation a)
            {
                var annoItem = _items.FirstOrDefault(ai => ReferenceEquals(ai.NativeItem, a));
                if (annoItem == null)
                    _items.Add(new RdfAnnotationItem(a));
            }

            /// <summary>
            /// Mirrors a native removal. RemoveItem then sees that the native entry at that index
            /// no longer matches and leaves the native collection alone.
            /// </summary>
            private void OnNativeAnnotationRemoved(AnnotationCollection _, Annotation a)
            {
                var annoItem = _items.FirstOrDefault(ai => ReferenceEquals(ai.NativeItem, a));
                if (annoItem != null)
                    _items.Remove(annoItem);
            }

            public Guid PageIdentifier { get { return _pageIdentifier; } }
            public override ObservableCollection<AnnotationItem> Items { get { return _items; } }
        }

        /// <summary>
        /// Observable list of annotation items backed by a page's native annotation collection. It
        /// supports appending, removing by index and clearing, and rejects replacing or inserting
        /// in the middle.
        /// </summary>
        private class AnnoItems : ObservableCollection<AnnotationItem>
        {
            readonly GrapeCity.ActiveReports.Document.Section.Annotations.AnnotationCollection _annotations;

            public AnnoItems(Page page, IList<AnnotationItem> items)
                : base(items)
            {
                _annotations = page.Annotations;
            }

            protected override void ClearItems()
            {
                base.ClearItems();
                _annotations.Clear();
            }

            protected override void SetItem(int index, AnnotationItem item)
            {
                // Replacing an item in place is rejected for RDF pages.
                throw new NotImplementedException("Not allowed for Rdf document");
            }

            protected override void InsertItem(int index, AnnotationItem item)
            {
                // Only appends are accepted, which keeps each wrapper at the same index as its
                // native annotation. RemoveItem relies on that match.
                if (index != Count)
                    throw new NotImplementedException("Rdf document only allows adding annotations (no insertions)");

                base.InsertItem(index, item);

                // Every item must be an RdfAnnotationItem; any other AnnotationItem fails this
                // cast after it has already been added to the collection.
                var nativeAnno = ( ( RdfAnnotationItem )item ).NativeItem;
                // NOTE: we may be inserting RdfAnnotationItem from the constructor
                // which was created from native annotation object: skip the native method
                if ( !_annotations.Cast<Annotation>().Contains( nativeAnno ) )
                    _annotations.Add( nativeAnno );
            }

            protected override void RemoveItem(int index)
            {
                // Compares the two lists at the same index before removing anything. Example:
                // native [a,b] and items [A,B]; if the user removes index 0, a equals a, so native
                // a is removed too. If instead a was removed natively, the native list is now [b]
                // and b differs from a, so only A is removed.
                var removeNative = index < _annotations.Count && Items[index].NativeItem == _annotations[index];
                // NOTE: we may be removing RdfAnnotationItem from CollectionCleared event handler of the native annotations
                // in which case we should not remove the item from the native annotations list

                base.RemoveItem(index);

                // NOTE: to handle removal being triggered by changes to the native annotations
                // we first check item we are to remove references the same native item the annotation
                // at the corresponding index uses
                if ( removeNative )
                    _annotations.RemoveAt(index);
            }
        }

        /// <summary>
        /// Viewer item wrapping one native Annotation. Bounds is read from and written to the
        /// native object, and the native object's property changes are raised again as this item's
        /// notifications.
        /// </summary>
        private class RdfAnnotationItem : AnnotationItem
        {
            private readonly Annotation _nativeItem;

            public static AnnotationItem Create<T>(Rect bounds) where T : Annotation, new()
            {
                // The viewer Rect is converted to the native bounds type when the annotation is
                // created.
                var native = new T { Bounds = bounds.ToSystem() };
                return new RdfAnnotationItem(native);
            }

            public RdfAnnotationItem(Annotation nativeItem) :
                base(Caps.Move | Caps.Resize | Caps.PropertiesAndDelete, nativeItem)
            {
                if (nativeItem == null) throw new ArgumentNullException("nativeItem");
                _nativeItem = nativeItem;
                _nativeItem.PropertyChanged += NativeItemOnPropertyChanged;
            }

            private void NativeItemOnPropertyChanged(object sender, PropertyChangedEventArgs args)
            {
                // Any geometric property change (see __boundProps) is reported as a change to both
                // Bounds and PaintBounds.
                if (__boundProps.Contains(args.PropertyName))
                {
                    RaisePropertyChanged(() => Bounds);
                    RaisePropertyChanged(() => PaintBounds);
                }
                else
                {
                    RaisePropertyChanged(args.PropertyName);
                    // For lines, other properties such as arrow caps, line width or text width
                    // also change the painted extent, so PaintBounds is raised as well.
                    if (_nativeItem is AnnotationLine)
                    {
                        RaisePropertyChanged(() => PaintBounds);
                    }
                }
            }

            public Annotation NativeItem { get { return _nativeItem; } }

            public override Rect Bounds
            {
                get { return _nativeItem.Bounds.ToRect(); }
                set { _nativeItem.Bounds = value.ToSystem(); }
            }

            public override Rect PaintBounds
            {
                get
                {
                    // The base PaintBounds is widened only for AnnotationLine; every other
                    // annotation paints within its base bounds.
                    var bounds = base.PaintBounds;
                    var line = _nativeItem as AnnotationLine;
                    if (line != null)
                    {
                        if ( line.ShowArrowCaps != AnnotationLine.ShowArrowCap.None )
                        {
                            // NOTE: arrows are sticked out of bounds, they can be painted outside the bounds rect:
                            // height is extended by twice the height of the arrow cap (bounds.top = middle line.V - capHeight, bounds.bottom = middle line.V + capHeight);
                            // BUT ONLY IF the corresponding cap is actually shown
                            var capHeight = line.ArrowCapWidth * line.LineWidth / GraphicsPageView.ScreenResolution.X;
                            // Example: ArrowCapWidth 3 and LineWidth 2 at a screen resolution of
                            // 96 give a capHeight of 6/96 = 0.0625, added above and below.
                            bounds = bounds.Inflate( 0, capHeight );
                        }
                        // Text wider than the line's own bounds extends the paint area by the
                        // excess. Example: TextWidth 2 and Bounds.Width 1.5 give 0.5.
                        var textWidth = line.TextWidth - Bounds.Width;
                        if (textWidth > 0)
                        {
                            bounds = bounds.Inflate(textWidth, 0); // extends both to left and right equally
                        }
                    }
                    return bounds;
                }
            }

            /// <summary>
            /// Native property names that change an annotation's geometry; the lookup is
            /// case-sensitive.
            /// </summary>
            private static readonly HashSet<string> __boundProps = new HashSet<string>(new[] { "Bounds", "X", "Y", "Width", "Height" });
        }
    }
}
