// Stand-in for what the viewer uses of the report component's section document (GrapeCity.ActiveReports.Document:
// SectionDocument state, events and UserPreferences; GrapeCity.ActiveReports.Document.Section: page identity and
// annotations, StateChangedArgs, State and the picture items of a page), written for this project from what
// part 001 calls. Adds to the SectionDocument, PagesCollection and Page in ../SectionDocument.cs.
using System;
using System.Drawing;
using System.IO;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.Document.Section.Annotations;

namespace GrapeCity.ActiveReports.Document
{
    public partial class SectionDocument : IDisposable
    {
        /// <summary>True while a report is laying out pages into the document.</summary>
        public bool InProgress { get; private set; }

        public UserPreferences UserPreferences { get; } = new UserPreferences();

        public event EventHandler<StateChangedArgs> StateChanged;

        public event EventHandler SearchResultChanged;

        /// <summary>Drops the document's own find-text selection and tells the listeners.</summary>
        public void ClearFindTextSelection()
        {
            SearchResultChanged?.Invoke(this, EventArgs.Empty);
        }

        internal void SetState(State state)
        {
            InProgress = state == State.Running;
            StateChanged?.Invoke(this, new StateChangedArgs(state));
        }

        public void Dispose()
        {
            Pages.List.Clear();
        }
    }

    /// <summary>How the document shows hyperlinks.</summary>
    public class UserPreferences
    {
        public Color HyperLinkBackColor { get; set; } = Color.Transparent;
        public Color HyperLinkForeColor { get; set; } = Color.Blue;
        public bool HyperLinkUnderline { get; set; } = true;
        public bool UseHyperLinkSettings { get; set; }
    }
}

namespace GrapeCity.ActiveReports.Document.Section
{
    public partial class PagesCollection
    {
        /// <summary>Raised after a page is added or inserted.</summary>
        public event EventHandler Changed;

        internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
    }

    public partial class Page
    {
        public Guid Identifier { get; } = Guid.NewGuid();

        public AnnotationCollection Annotations { get; } = new AnnotationCollection();
    }

    public enum State
    {
        Running,
        DocumentAvailable,
    }

    public class StateChangedArgs : EventArgs
    {
        public StateChangedArgs(State state)
        {
            State = state;
        }

        public State State { get; }
    }

    /// <summary>A picture on a page, held as its file bytes or as a link to the file.</summary>
    public abstract class ResourcedCanvasItem
    {
        private readonly byte[] _data;
        private readonly string _path;

        protected ResourcedCanvasItem(RectangleF bounds, byte[] data, string path)
        {
            Bounds = bounds;
            _data = data;
            _path = path;
        }

        public RectangleF Bounds { get; }

        public ImageResource GetImage() => new ImageResource(_data != null ? Image.FromStream(new MemoryStream(_data)) : Image.FromFile(_path));
    }

    public sealed class ImageResource
    {
        public ImageResource(Image image)
        {
            Image = image;
        }

        public Image Image { get; }
    }

    public class JPEGImage : ResourcedCanvasItem
    {
        public JPEGImage(RectangleF bounds, byte[] data) : base(bounds, data, null) { }
    }

    public class PngImage : ResourcedCanvasItem
    {
        public PngImage(RectangleF bounds, byte[] data) : base(bounds, data, null) { }
    }

    public class EnhMeta : ResourcedCanvasItem
    {
        public EnhMeta(RectangleF bounds, byte[] data) : base(bounds, data, null) { }
    }

    public class JPEGLink : ResourcedCanvasItem
    {
        public JPEGLink(RectangleF bounds, string path) : base(bounds, null, path) { }
    }

    public class PngLink : ResourcedCanvasItem
    {
        public PngLink(RectangleF bounds, string path) : base(bounds, null, path) { }
    }

    public class EnhMetaLink : ResourcedCanvasItem
    {
        public EnhMetaLink(RectangleF bounds, string path) : base(bounds, null, path) { }
    }
}
