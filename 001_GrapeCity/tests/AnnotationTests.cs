/*
 * Checks the annotation view models built over an AnnotationBookImpl. AnnotationBookViewModel
 * keeps one layer per document page and follows page removals and moves. Each layer's item view
 * models follow that page's items, and a layer hit-tests both the items and the handles of
 * selected items. Each test builds a book over a fresh SectionDocument of empty pages through
 * Book, passes a null pane model, then edits the book and inspects the layers.
 */
using System.Drawing;
using System.Linq;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.Document.Section.Annotations;
using GrapeCity.ActiveReports.Viewer.Win.Rdf;
using GrapeCity.Viewer.Common;
using GrapeCity.Viewer.Common.Model.Annotations;
using GrapeCity.Viewer.Common.ViewModel;
using Xunit;

public class AnnotationTests
{
    /// <summary>
    /// Pages are inserted at increasing indexes, so Book(3) yields pages 0, 1 and 2 in order, all
    /// without items.
    /// </summary>
    private static AnnotationBookImpl Book(int pages)
    {
        var document = new SectionDocument();
        for (var i = 0; i < pages; i++)
            document.Pages.Insert(i, new Page());
        return new AnnotationBookImpl(new RdfDocumentModel(document));
    }

    [Fact]
    public void BookKeepsOneLayerPerPage()
    {
        var layers = new AnnotationBookViewModel(Book(3), null);

        Assert.Equal(3, layers.Count);
        // Indexing the same page twice must return the cached layer object, not build a new one.
        Assert.Same(layers[0], layers[0]);
        Assert.NotSame(layers[0], layers[1]);
    }

    [Fact]
    public void RemovingALaterPageKeepsEarlierLayers()
    {
        var book = Book(3);
        var layers = new AnnotationBookViewModel(book, null);
        var first = layers[0];

        // Removing the last page must drop only its layer; layer 0 stays the same object.
        book.Pages.RemoveAt(2);

        Assert.Equal(2, layers.Count);
        Assert.Same(first, layers[0]);
    }

    [Fact]
    public void MovingAPageShowsTheMovedPagesNotesAtItsNewIndex()
    {
        var book = Book(2);
        book.Pages[1].Items.Add(book.Create(AnnotationKind.Square, new Rect(1, 1, 2, 1)));
        var layers = new AnnotationBookViewModel(book, null);
        // Before the move the note sits on page 1, so layer 0 starts empty.
        Assert.Empty(layers[0].Items);

        // Move(1, 0) puts the note's page first, so layer 0 must now show its single note and
        // layer 1 the empty page.
        book.Pages.Move(1, 0);

        Assert.Single(layers[0].Items);
        Assert.Empty(layers[1].Items);
    }

    [Fact]
    public void ReplacedItemViewModelsStopListeningToTheirItems()
    {
        var book = Book(1);
        var item = book.Create(AnnotationKind.Square, new Rect(1, 1, 2, 1));
        book.Pages[0].Items.Add(item);
        var layer = new AnnotationBookViewModel(book, null)[0];
        var old = layer.Items.Single();
        var raised = 0;
        // Counts change events on the first item view model. Adding a second item rebuilds the
        // layer's item list, and the old view model must raise nothing when its item's bounds
        // change afterwards.
        old.PropertyChanged += (s, e) => raised++;

        book.Pages[0].Items.Add(book.Create(AnnotationKind.Circle, new Rect(4, 4, 1, 1)));
        item.Bounds = new Rect(1, 1, 3, 2);

        Assert.Equal(0, raised);
        Assert.Equal(2, layer.Items.Count);
    }

    [Fact]
    public void LayerHitTestsItemsAndTheHandlesOfTheSelection()
    {
        var book = Book(1);
        var item = book.Create(AnnotationKind.Square, new Rect(1, 1, 2, 1));
        book.Pages[0].Items.Add(item);
        var layer = new AnnotationBookViewModel(book, null)[0];
        // Unselected, the bottom right corner (3, 2) of the note at (1, 1) sized 2 × 1 counts as a
        // move hit.
        Assert.Equal(AdornerHandleType.Move, layer.HitTest(3, 2).Handle);
        Assert.True(layer.HitTest(5, 5).IsEmpty);

        book.Selection = new AnnotationSelection(0, new[] { item });

        // Once selected, the same corner hits the BottomRight handle. The point (2.86, 1.14), 0.14
        // in from the right and top edges, hits the properties button.
        Assert.Equal(AdornerHandleType.BottomRight, layer.HitTest(3, 2).Handle);
        Assert.Equal(AdornerHandleType.PropertiesButton, layer.HitTest(2.86, 1.14).Handle);
        Assert.Same(item, layer.HitTest(3, 2).Item);
    }

    [Fact]
    public void AdornerButtonsShowOnlyWhenTheyFit()
    {
        var book = Book(1);
        // At 0.4 inch wide the note is too narrow for the properties button, so its adorner must
        // leave that handle out.
        var item = book.Create(AnnotationKind.Square, new Rect(1, 1, 0.4, 1));
        book.Pages[0].Items.Add(item);
        book.Selection = new AnnotationSelection(0, new[] { item });

        var adorner = new AnnotationBookViewModel(book, null)[0].Adorners.Single();

        Assert.DoesNotContain(adorner.Handles, h => h.HandleType == AdornerHandleType.PropertiesButton);
    }

    [Fact]
    public void InnerBoundsResizesTheNativeAnnotation()
    {
        var book = Book(1);
        var item = book.Create(AnnotationKind.Circle, new Rect(1, 1, 2, 1));
        book.Pages[0].Items.Add(item);
        book.Selection = new AnnotationSelection(0, new[] { item });
        var layer = new AnnotationBookViewModel(book, null)[0];
        var adorner = layer.Adorners.Single();

        // New bounds (1, 1, 3, 2) put the bottom right corner at (4, 3). The last assert expects
        // the adorner to report that corner as BottomRight.
        adorner.InnerBounds = new Rect(1, 1, 3, 2);

        // The native annotation holds a RectangleF and the item view model a WPF Rect; both must
        // carry the new bounds.
        Assert.Equal(new RectangleF(1, 1, 3, 2), ((Annotation)layer.Items.Single().Annotation).Bounds);
        Assert.Equal(new System.Windows.Rect(1, 1, 3, 2), layer.Items.Single().Bounds);
        Assert.Equal(AdornerHandleType.BottomRight, adorner.HitTest(4, 3));
    }

    [Fact]
    public void ArrowCapsWidenALinesPaintBoundsByTheirHeight()
    {
        // A zero-height line running from (1, 1) to (3, 1), so any paint height must come from its
        // arrow caps.
        var item = Book(1).Create(AnnotationKind.Line, new Rect(1, 1, 2, 0));

        ((AnnotationLine)item.NativeItem).ShowArrowCaps = AnnotationLine.ShowArrowCap.Both;

        // caps 3 line widths of 1 pixel high at the screen's 96 dpi, above and below the line
        Assert.Equal(2 * 3 / 96.0, item.PaintBounds.Height, 6);
    }
}
