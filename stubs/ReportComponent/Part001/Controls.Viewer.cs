// Stand-in for the viewer's control plumbing (GrapeCity.ActiveReports.Viewer.Win.Controls: ControlAdapter<T>,
// Resources), written for this project from what part 001 calls.
using System;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
    /// <summary>Binds one control to a value both ways: ContentChanged tells of a change made in the control,
    /// SetValue shows a value in it.</summary>
    public abstract class ControlAdapter<T> : IDisposable
    {
        public event Action<T> ContentChanged;

        public void SetValue(T value) => SetValueImpl(value);

        protected void OnContentChanged(T value) => ContentChanged?.Invoke(value);

        protected abstract void SetValueImpl(T value);

        public abstract void Dispose();
    }

    public static class Resources
    {
        public static string CustomPrintDialog_AdvancedButtonText => "Advanced...";
    }
}
