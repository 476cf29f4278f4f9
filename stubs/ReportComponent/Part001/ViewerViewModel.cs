// Stand-in for the viewer's view model (GrapeCity.Viewer.Common.ViewModel.ViewerViewModel and its report panes),
// written for this project from what part 001 calls.
using System;
using System.Windows.Input;
using GrapeCity.Viewer.Common.Model;

namespace GrapeCity.Viewer.Common.ViewModel
{
    /// <summary>The viewer's commands: Load takes an IDocumentLoader, SetReport a ReportModelBase. The report
    /// becomes the model's report (the one it replaces is stopped if still loading, and disposed) and runs at
    /// once when it has AutoRun.</summary>
    public class ViewerViewModel
    {
        private readonly ViewerModel _model;

        public ViewerViewModel(ViewerModel model, IApplicationContext context)
        {
            _model = model;
            Load = new DelegateCommand(p => p is IDocumentLoader, p =>
            {
                var loader = (IDocumentLoader)p;
                var report = context.CreateReport(loader.Format);
                report.Load(loader);
                Show(report);
            });
            SetReport = new DelegateCommand(p => p is ReportModelBase, p => Show((ReportModelBase)p));
        }

        public ICommand Load { get; }

        public ICommand SetReport { get; }

        public ReportPaneViewModel PrimaryReportPane { get; } = new ReportPaneViewModel();

        public ReportPaneViewModel SecondaryReportPane { get; } = new ReportPaneViewModel();

        private void Show(ReportModelBase report)
        {
            var old = _model.Report;
            _model.Report = report;
            if (old != null && old != report)
            {
                if (old.LoadState == LoadState.Loading)
                    old.Stop();
                old.Dispose();
            }
            if (report.AutoRun)
                report.Run();
        }

        private sealed class DelegateCommand : ICommand
        {
            private readonly Func<object, bool> _canExecute;
            private readonly Action<object> _execute;

            public DelegateCommand(Func<object, bool> canExecute, Action<object> execute)
            {
                _canExecute = canExecute;
                _execute = execute;
            }

            public event EventHandler CanExecuteChanged { add { } remove { } }

            public bool CanExecute(object parameter) => _canExecute(parameter);

            public void Execute(object parameter) => _execute(parameter);
        }
    }

    /// <summary>A pane showing the document one page at a time and as several pages.</summary>
    public class ReportPaneViewModel
    {
        public PageViewModel SinglePageViewModel { get; } = new PageViewModel();

        public PageViewModel MultiPageViewModel { get; } = new PageViewModel();
    }

    public class PageViewModel : ActiveModel
    {
        /// <summary>Tells the views that drawn pages are stale and must be drawn again.</summary>
        public void InvalidateCache()
        {
            RaisePropertyChanged("Cache");
        }
    }
}
