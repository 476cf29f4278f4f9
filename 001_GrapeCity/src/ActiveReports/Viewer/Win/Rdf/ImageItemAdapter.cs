/*
 * Presents an image record from an RDF page (JPEG, PNG or enhanced metafile, embedded or linked)
 * as a viewer image item with fixed bounds and an index. Each GetImage call draws the record's
 * image into a new bitmap whose size comes from the record bounds scaled by the requested DPI.
 */
namespace GrapeCity.ActiveReports.Viewer.Win.Rdf
{
    using System;
    using System.Drawing;
    using GrapeCity.ActiveReports.Document.Section;
    using GrapeCity.Viewer.Common;
    using GrapeCity.Viewer.Common.Model.DocumentModel;

    internal class ImageItemAdapter : IImageItem
    {
        private readonly Rect _bounds;
        private readonly int _index;
        private readonly Func<float, float, Image> _imageGetter;

        public ImageItemAdapter(ResourcedCanvasItem record, int index)
        {
            if (record == null) throw new ArgumentNullException("record");
            if (!Acceptable(record))
                throw new ArgumentException("Unacceptable record type:" + record.GetType());
            _bounds = record.Bounds.ToRect();
            // The record is captured by the lambda, so its image is fetched again on every call.
            // The picture is stretched to fill the whole bitmap.
            _imageGetter = (dpiX, dpiY) =>
            {
                var size = _bounds.Size.Scale(dpiX, dpiY).ToSystemRound();
                var bmp = new Bitmap(size.Width, size.Height);
                using (var g = Graphics.FromImage(bmp))
                {
                    var picture = record.GetImage().Image;
                    g.DrawImage(picture, new Rectangle(default, size));
                }
                // A new Bitmap is returned on each call, and the caller must dispose it.
                return bmp;
            };
            _index = index;
        }

        /// <summary>
        /// Accepts only these six record types; the constructor rejects any other record with
        /// ArgumentException.
        /// </summary>
        public static bool Acceptable(ResourcedCanvasItem item)
        {
            return item is JPEGImage || item is PngImage
                || item is EnhMeta || item is JPEGLink
                || item is PngLink || item is EnhMetaLink;
        }

        public int ItemIndex { get { return _index; } }

        public Rect Bounds { get { return _bounds; } }

        public IDisposable GetImage(float dpiX, float dpiY)
        {
            return _imageGetter(dpiX, dpiY);
        }
    }
}
