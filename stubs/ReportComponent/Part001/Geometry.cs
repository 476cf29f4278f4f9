// Stand-in for the viewer's own geometry types (GrapeCity.Viewer.Common.Rect, Size, Point), written for this
// project from what part 001 calls. Lengths are in inches unless a caller scales them.
using System;

namespace GrapeCity.Viewer.Common
{
    public struct Rect
    {
        public Rect(double x, double y, double width, double height)
        {
            Left = x; Top = y; Width = width; Height = height;
        }

        public double Left { get; }
        public double Top { get; }
        public double Width { get; }
        public double Height { get; }
        public double Right => Left + Width;
        public double Bottom => Top + Height;
        public Size Size => new Size(Width, Height);

        public bool Contains(double x, double y) => x >= Left && x <= Right && y >= Top && y <= Bottom;

        /// <summary>The same rectangle moved by (dx, dy).</summary>
        public Rect Offset(double dx, double dy) => new Rect(Left + dx, Top + dy, Width, Height);

        /// <summary>The rectangle grown by dx on the left and right and by dy on the top and bottom.</summary>
        public Rect Inflate(double dx, double dy) => new Rect(Left - dx, Top - dy, Width + 2 * dx, Height + 2 * dy);

        public System.Drawing.RectangleF ToSystem() => new System.Drawing.RectangleF((float)Left, (float)Top, (float)Width, (float)Height);

        public static implicit operator System.Windows.Rect(Rect r) => new System.Windows.Rect(r.Left, r.Top, Math.Max(0, r.Width), Math.Max(0, r.Height));
    }

    public struct Size
    {
        public static readonly Size Empty = new Size(0, 0);

        public Size(double width, double height)
        {
            Width = width; Height = height;
        }

        public double Width { get; }
        public double Height { get; }

        public Size Scale(double sx, double sy) => new Size(Width * sx, Height * sy);

        public System.Drawing.Size ToSystemRound() => new System.Drawing.Size((int)Math.Round(Width), (int)Math.Round(Height));
    }

    public struct Point
    {
        public Point(double x, double y)
        {
            X = x; Y = y;
        }

        public double X { get; }
        public double Y { get; }
    }
}
