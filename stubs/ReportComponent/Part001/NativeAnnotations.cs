// Stand-in for the report component's page annotations (GrapeCity.ActiveReports.Document.Section.Annotations:
// Annotation, its kinds and AnnotationCollection), written for this project from what part 001 calls.
// Bounds are in inches from the page's top left corner.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;

namespace GrapeCity.ActiveReports.Document.Section.Annotations
{
    public class Annotation : INotifyPropertyChanged
    {
        private RectangleF _bounds;

        public event PropertyChangedEventHandler PropertyChanged;

        public RectangleF Bounds
        {
            get { return _bounds; }
            set { Set(ref _bounds, value); }
        }

        protected void Set<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            if (EqualityComparer<T>.Default.Equals(field, value))
                return;
            field = value;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }

    public class AnnotationArrow : Annotation { }

    public class AnnotationBalloon : Annotation { }

    public class AnnotationCircle : Annotation { }

    public class AnnotationImage : Annotation { }

    public class AnnotationRectangle : Annotation { }

    public class AnnotationText : Annotation { }

    /// <summary>A line across its bounds; its arrow caps and its text can reach outside them.</summary>
    public class AnnotationLine : Annotation
    {
        public enum ShowArrowCap
        {
            None,
            Start,
            End,
            Both,
        }

        private ShowArrowCap _showArrowCaps;
        private float _arrowCapWidth = 3f;
        private float _lineWidth = 1f;
        private float _textWidth;

        public ShowArrowCap ShowArrowCaps
        {
            get { return _showArrowCaps; }
            set { Set(ref _showArrowCaps, value); }
        }

        /// <summary>Cap size as a multiple of the line width.</summary>
        public float ArrowCapWidth
        {
            get { return _arrowCapWidth; }
            set { Set(ref _arrowCapWidth, value); }
        }

        /// <summary>Line width in screen pixels.</summary>
        public float LineWidth
        {
            get { return _lineWidth; }
            set { Set(ref _lineWidth, value); }
        }

        /// <summary>Width of the line's text, in inches.</summary>
        public float TextWidth
        {
            get { return _textWidth; }
            set { Set(ref _textWidth, value); }
        }
    }

    /// <summary>The annotations of one page; tells of each addition, removal and clearing after it happened.</summary>
    public class AnnotationCollection : IEnumerable<Annotation>
    {
        private readonly List<Annotation> _items = new List<Annotation>();

        public event Action<AnnotationCollection, Annotation> AnnotationAdded;
        public event Action<AnnotationCollection, Annotation> AnnotationRemoved;
        public event Action CollectionCleared;

        public int Count => _items.Count;

        public Annotation this[int index] => _items[index];

        public void Add(Annotation annotation)
        {
            _items.Add(annotation);
            AnnotationAdded?.Invoke(this, annotation);
        }

        public void RemoveAt(int index)
        {
            var annotation = _items[index];
            _items.RemoveAt(index);
            AnnotationRemoved?.Invoke(this, annotation);
        }

        public void Clear()
        {
            _items.Clear();
            CollectionCleared?.Invoke();
        }

        public IEnumerator<Annotation> GetEnumerator() => _items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
