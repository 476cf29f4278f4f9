/*
 * Builds the editing adorner for one selected AnnotationItem. Handles lazily computes the hit
 * rectangles for resize, properties, remove, rotate and move from the item's Bounds and
 * UiEditCaps, and caches them until either value changes. HitTest returns the type of the first
 * handle whose rectangle contains a point, so the order in which Handles adds them sets their
 * precedence. InnerBounds reads and writes the item's Bounds directly, and Dispose ends the item
 * subscriptions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using GrapeCity.Viewer.Common.Model;
using GrapeCity.Viewer.Common.Model.Annotations;

namespace GrapeCity.Viewer.Common.ViewModel
{
    public class BorderedAdornerViewModel : ActiveModel, IDisposable
    {
        /// <summary>
        /// Side of each square resize handle; the move area reaches half of this beyond each side
        /// of the bounds.
        /// </summary>
        public const double HandleSize = 0.08333333333333333;
        /// <summary>
        /// ButtonMargin is the gap kept around the properties and remove buttons; ButtonSize is the
        /// side of each square button.
        /// </summary>
        public const double ButtonMargin = 0.05555555555555555;
        public const double ButtonSize = 0.16666666666666666;

        private readonly AnnotationItem _anno;
        private readonly DisposablesCollection _disposables;
        private IEnumerable<BorderedAdornerHandle> _handles;
        private AdornerHandleType _highlightHandle;

        internal BorderedAdornerViewModel(AnnotationItem anno)
        {
            if (anno == null)
                throw new ArgumentNullException("anno");

            this._anno = anno;
            this._disposables = new DisposablesCollection();

            // Clearing the cache lets the next Handles read rebuild the list, and the notification
            // prompts bindings to read it again.
            Action resetHandles = () =>
            {
                this._handles = null;
                this.RaisePropertyChanged(() => this.Handles);
            };
            
            if (DesignModeDetector.NotInDesignTool)
            {
                // A Bounds change also changes InnerBounds, which reads the same value, so both
                // are refreshed; an edit-caps change affects only the handles.
                this._disposables.Add(
                    this._anno.Listen(a => a.Bounds, () =>
                    {
                        this.RaisePropertyChanged(() => this.InnerBounds);
                        resetHandles();
                    }),
                    this._anno.Listen(a => a.UiEditCaps, resetHandles)
                    );
            }
        }

        public AnnotationItem HostItem
        {
            get { return _anno; }
        }

        public IEnumerable<BorderedAdornerHandle> Handles
        {
            get
            {
                if (this._handles == null)
                {
                    var handles = new List<BorderedAdornerHandle>();

                    var bounds = this._anno.Bounds;
                    // A handle-sized square centred on the top-left corner. The other resize
                    // handles are this square shifted by half or all of the width and height, so
                    // each is centred on its corner or edge midpoint. For bounds 2 wide, TopCenter
                    // is shifted 1 to the right and TopRight 2.
                    var baseFrame = new Rect(bounds.Left - HandleSize / 2, bounds.Top - HandleSize / 2, HandleSize, HandleSize);
                    // Resize handles come first in the list, ahead of the buttons, rotate and move
                    // areas, so they win wherever areas overlap.
                    if ((this._anno.UiEditCaps & AnnotationItem.Caps.Resize) != 0)
                    {
                        // Reversed, so the list starts with MiddleRight and ends with TopLeft;
                        // this order decides which handle HitTest returns where neighbours
                        // overlap.
                        handles.AddRange(
                            new[]
                            {
                                new BorderedAdornerHandle(AdornerHandleType.TopLeft, baseFrame),
                                new BorderedAdornerHandle(AdornerHandleType.TopCenter, baseFrame.Offset(bounds.Width/2, 0)),
                                new BorderedAdornerHandle(AdornerHandleType.TopRight, baseFrame.Offset(bounds.Width, 0)),
                                new BorderedAdornerHandle(AdornerHandleType.BottomLeft, baseFrame.Offset(0, bounds.Height)),
                                new BorderedAdornerHandle(AdornerHandleType.BottomCenter, baseFrame.Offset(bounds.Width/2, bounds.Height)),
                                new BorderedAdornerHandle(AdornerHandleType.BottomRight, baseFrame.Offset(bounds.Width, bounds.Height)),
                                new BorderedAdornerHandle(AdornerHandleType.MiddleLeft, baseFrame.Offset(0, bounds.Height/2)),
                                new BorderedAdornerHandle(AdornerHandleType.MiddleRight, baseFrame.Offset(bounds.Width, bounds.Height/2))
                            }.Reverse().ToArray());
                    }
                    if ((this._anno.UiEditCaps & AnnotationItem.Caps.PropertiesAndDelete) != 0)
                    {
                        var innerBounds = this.InnerBounds;
                        // Buttons are added only when they fit. The width must exceed two
                        // button-plus-margin steps, and the height must exceed one button with a
                        // margin above and below.
                        if (innerBounds.Width > (ButtonSize+ButtonMargin)*2 && innerBounds.Height > ButtonSize+2*ButtonMargin )
                        {
                            // Starts at the right edge, ButtonMargin below the top. One step left
                            // puts the properties button's right side ButtonMargin inside the
                            // right edge, and a second step puts the remove button to its left.
                            var rightBase = new Rect(this.InnerBounds.Right, this.InnerBounds.Top + ButtonMargin, ButtonSize, ButtonSize);
                            handles.AddRange(
                                new[]
                                {
                                    new BorderedAdornerHandle(AdornerHandleType.PropertiesButton, rightBase.Offset(-(ButtonSize + ButtonMargin), 0)),
                                    new BorderedAdornerHandle(AdornerHandleType.RemoveButton, rightBase.Offset(-(ButtonSize + ButtonMargin)*2, 0))
                                });
                        }
                    }
                    // The rotate handle sits above the top edge, shifted from the top-left frame
                    // by half the width less half a handle.
                    if ((this._anno.UiEditCaps & AnnotationItem.Caps.Rotate) != 0)
                    {
                        handles.Add(
                            new BorderedAdornerHandle(AdornerHandleType.Rotate, baseFrame.Offset(bounds.Width / 2 - HandleSize /2, -0.25))
                            );
                    }
                    // Added last, so the move area matches only where no other handle does. It is
                    // the bounds grown by half a handle on each side, which covers the inner
                    // halves of the resize handles.
                    if ((this._anno.UiEditCaps & AnnotationItem.Caps.Move) != 0)
                    {
                        handles.AddRange(
                            new[]
                            {
                                new BorderedAdornerHandle(AdornerHandleType.Move, this.InnerBounds.Inflate(HandleSize / 2, HandleSize / 2))
                            });
                    }
                    // Cached until resetHandles clears it.
                    this._handles = handles.AsReadOnly();
                }

                return this._handles;
            }
        }

        public Rect InnerBounds
        {
            get { return this._anno.Bounds; }
            // Writes through to the item; when the item reports the Bounds change, the listener
            // raises InnerBounds and resets the handles (outside design tools).
            set { this._anno.Bounds = value; }
        }

        public AdornerHandleType HighlightHandle
        {
            get { return this._highlightHandle; }
            // Stored and raised for bindings only; hit testing here does not read it.
            set { this.SetProperty(() => this.HighlightHandle, ref this._highlightHandle, value); }
        }

        public AdornerHandleType HitTest(double x, double y)
        {
            // When nothing matches, FirstOrDefault yields the default struct, and its HandleType
            // is the enum's default value.
            var hit = this.Handles.FirstOrDefault(handle => handle.Area.Contains(x, y));
            return hit.HandleType;
        }

        public void Dispose()
        {
            this._disposables.Dispose();
        }
    }

    /// <summary>
    /// Immutable pairing of a handle type with its rectangle, in the same coordinates as the item's
    /// Bounds.
    /// </summary>
    public struct BorderedAdornerHandle
    {
        public readonly AdornerHandleType HandleType;
        public readonly Rect Area;

        internal BorderedAdornerHandle(AdornerHandleType type, Rect area)
        {
            this.HandleType = type;
            this.Area = area;
        }

    }
}
