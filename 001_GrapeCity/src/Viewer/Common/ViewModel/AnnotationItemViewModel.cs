/*
 * Wraps one AnnotationItem for binding and turns the item's property changes into its own
 * notifications. Bounds and PaintBounds changes are forwarded under the same names. Any other
 * property change is raised as an InternalsUpdate change. Dispose ends the subscription to the
 * item.
 */
using System;
using GrapeCity.Viewer.Common.Model;
using GrapeCity.Viewer.Common.Model.Annotations;

namespace GrapeCity.Viewer.Common.ViewModel
{
    public class AnnotationItemViewModel : ActiveModel, IDisposable
    {
        private readonly AnnotationItem _item;
        private readonly DisposablesCollection _dispose = new DisposablesCollection();

        public AnnotationItemViewModel(AnnotationItem item)
        {
            // The names are resolved once here, so the listener only compares strings on each
            // change.
            var boundsPropertyName = item.GetPropertyName(i => i.Bounds);
            var paintBoundsPropertyName = item.GetPropertyName(i => i.PaintBounds);

            if (DesignModeDetector.NotInDesignTool)
            {
                _dispose.Add(
                    item.Listen(s =>
                    {
                        if (s == boundsPropertyName)
                        {
                            this.RaisePropertyChanged(() => this.Bounds);
                        }
                        else if (s == paintBoundsPropertyName)
                        {
                            this.RaisePropertyChanged(() => this.PaintBounds);
                        }
                        else
                        {
                            //rise special event to bounded pages should invalidate visuals, instead full refresh
                            this.RaisePropertyChanged(() => this.InternalsUpdate);
                        }
                    }));
            }

            _item = item;
        }

        public System.Windows.Rect Bounds => _item.Bounds;

        public System.Windows.Rect PaintBounds => _item.PaintBounds;

        /// <summary>
        /// The value is constant; only the change notification raised for it carries information.
        /// </summary>
        public bool InternalsUpdate => true;

        public void Dispose()
        {
            _dispose.Dispose();
        }

        /// <summary>
        /// Exposes the item's NativeItem as is.
        /// </summary>
        public object Annotation => _item.NativeItem;
    }

}
