// Stand-in for the viewer's annotation model (GrapeCity.Viewer.Common.Model.Annotations) and its image item
// interface (GrapeCity.Viewer.Common.Model.DocumentModel.IImageItem), written for this project from what
// part 001 calls. Bounds are in inches from the page's top left corner.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace GrapeCity.Viewer.Common.Model.Annotations
{
    /// <summary>The annotations of a document, one page of items per document page, and the current selection.</summary>
    public abstract class AnnotationBook : ActiveModel
    {
        private AnnotationSelection _selection = AnnotationSelection.Empty;

        protected AnnotationBook(ObservableCollection<AnnotationsPage> pages)
        {
            Pages = pages;
        }

        public ObservableCollection<AnnotationsPage> Pages { get; }

        public AnnotationSelection Selection
        {
            get { return _selection; }
            set { SetProperty(() => Selection, ref _selection, value ?? AnnotationSelection.Empty); }
        }

        public abstract AnnotationItem Create(AnnotationKind kind, Rect bounds);

        public abstract bool CanCreate(AnnotationKind kind);
    }

    /// <summary>Selected items, all on one page.</summary>
    public sealed class AnnotationSelection
    {
        public static readonly AnnotationSelection Empty = new AnnotationSelection(-1, new AnnotationItem[0]);

        public AnnotationSelection(int pageIndex, IEnumerable<AnnotationItem> items)
        {
            PageIndex = pageIndex;
            Items = items.ToList().AsReadOnly();
        }

        public bool IsEmpty => Items.Count == 0;

        public int PageIndex { get; }

        public IReadOnlyList<AnnotationItem> Items { get; }
    }

    public abstract class AnnotationsPage
    {
        /// <summary>A page without items, for layers that show nothing.</summary>
        public static readonly AnnotationsPage NullInstance = new EmptyPage();

        public abstract ObservableCollection<AnnotationItem> Items { get; }

        private sealed class EmptyPage : AnnotationsPage
        {
            private readonly ObservableCollection<AnnotationItem> _items = new ObservableCollection<AnnotationItem>();

            public override ObservableCollection<AnnotationItem> Items => _items;
        }
    }

    /// <summary>One annotation, wrapping the document's native object; UiEditCaps says what the user may do with it.</summary>
    public abstract class AnnotationItem : ActiveModel
    {
        [Flags]
        public enum Caps
        {
            Move = 1,
            Resize = 2,
            PropertiesAndDelete = 4,
            Rotate = 8,
        }

        private Rect _bounds;

        protected AnnotationItem(Caps caps, object nativeItem)
        {
            UiEditCaps = caps;
            NativeItem = nativeItem;
        }

        public Caps UiEditCaps { get; }

        public object NativeItem { get; }

        public virtual Rect Bounds
        {
            get { return _bounds; }
            set { SetProperty(() => Bounds, ref _bounds, value); }
        }

        /// <summary>The area the item paints, which may reach past Bounds.</summary>
        public virtual Rect PaintBounds => Bounds;
    }

    public enum AnnotationKind
    {
        Arrow,
        Balloon,
        Circle,
        Image,
        Line,
        Square,
        Text,
    }

    public enum AdornerHandleType
    {
        None = 0,
        Move,
        TopLeft,
        TopCenter,
        TopRight,
        MiddleLeft,
        MiddleRight,
        BottomLeft,
        BottomCenter,
        BottomRight,
        PropertiesButton,
        RemoveButton,
        Rotate,
    }
}

namespace GrapeCity.Viewer.Common.Model.DocumentModel
{
    /// <summary>A picture on a document page that the viewer can draw at a given resolution.</summary>
    public interface IImageItem
    {
        int ItemIndex { get; }

        Rect Bounds { get; }

        IDisposable GetImage(float dpiX, float dpiY);
    }
}
