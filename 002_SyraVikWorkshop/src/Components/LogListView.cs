using System;
using System.Linq;
using System.Windows.Forms;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Components
{
    /// <summary>
    /// Virtual-mode list of the project's log: row i shows the record at LogTest[i] in the columns
    /// of the log settings. It follows LogTest updates, and a timer updates the log while the
    /// server runs.
    /// </summary>
    public class LogListView : ListView
    {
        private Project _project;
        private bool _isInitialized;
        private readonly Timer _timer;

        public LogListView() => _timer = new Timer();

        public void Initialize(Project project)
        {
            if (_isInitialized) return;

            _project = project;

            InitializeUI();
            InitializeEvents();

            _isInitialized = true;
        }

        public void UpdateUI()
        {
            VirtualListSize = Math.Max(0, _project.LogTest.Count);
            Invalidate();
        }

        private void InitializeUI()
        {
            var settings = SettingsManager.Settings.LogSettings;

            Columns.Clear();
            foreach (var column in settings.ControlGridColumnsCustomized.OrderBy(x => x.Index))
                Columns.Add(column.Name, column.Header, column.Width, column.ContentHorizontalAlignment, -1);

            GridLines = settings.ControlGridCustomization.EnabledGrid;
            settings.ControlGridCustomization.PropertyChanged += (sender, e) =>
                GridLines = SettingsManager.Settings.LogSettings.ControlGridCustomization.EnabledGrid;
            _timer.Interval = (int) Math.Max(100, settings.ControlRefreshCustomization.RefreshPeriod);
        }

        private void InitializeEvents()
        {
            _project.LogTest.Updated += LogTestOnUpdated;
            _project.Server.Started += ServerOnStarted;
            _project.Server.Stopped += ServerOnStopped;
            _timer.Tick += TimerOnTick;
        }

        private void LogTestOnUpdated() => OnUIThread(UpdateUI);

        private void ServerOnStarted() => OnUIThread(_timer.Start);

        private void ServerOnStopped() => OnUIThread(() =>
        {
            _timer.Stop();
            _project.LogTest.Update();
        });

        /// <summary>
        /// The server and the loader raise their events on their own threads.
        /// </summary>
        private void OnUIThread(Action action)
        {
            if (IsHandleCreated && InvokeRequired) BeginInvoke(action);
            else action();
        }

        private void TimerOnTick(object sender, EventArgs e) => _project.LogTest.Update();

        protected override void OnRetrieveVirtualItem(RetrieveVirtualItemEventArgs e)
        {
            e.Item = new ListViewItem(_project.MessageConverter.ConvertMessageToArrayStringsForLogListView(_project.LogTest[e.ItemIndex]));
            base.OnRetrieveVirtualItem(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) _timer.Dispose();
            base.Dispose(disposing);
        }
    }
}
