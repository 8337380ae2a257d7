/*
 * Lists one CAN interface's unique messages in a read-only grid whose columns come from the user
 * settings. Initialize resolves the interface from the project's repository, builds the columns,
 * creates the handle and subscribes to the message manager, the server, the timer and the grid
 * settings. While the server runs, a WinForms timer refreshes the grid on each tick; it is started
 * and stopped through OnUIThread. Each refresh updates rows in place by matching the Identifier
 * column and appends rows for new messages.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Converters;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Units;
using CommonInfrastructure.Common.Helpers;

namespace SyraVik.Workshop.Components
{
    public class UniqueMessagesCanInterfaceView : DataGridView
    {
        private Project _project;
        private CanInterface _canInterface;
        private bool _isInitialized;
        private System.Windows.Forms.Timer _timer;

        public UniqueMessagesCanInterfaceView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The arguments are passed to Initialize in the opposite order.
        /// </summary>
        public UniqueMessagesCanInterfaceView(Project project, CanInterface @interface) : this()
        {
            Initialize(@interface, project);
        }

        public void Initialize(CanInterface canInterface, Project project)
        {
            if (_isInitialized) return;
            
            _project = project;
            // The grid works on the repository's instance with the same Number, not on the object
            // passed in.
            _canInterface = _project.CanInterfaceManager.Repository.GetByKey(canInterface.Number);

            _isInitialized = true;

            InitializeUI();
            // Made here, on the UI thread, so that OnUIThread passes the server's events to it
            // (the timer among them) before the tab is first opened.
            CreateHandle();
            InitializeEvents();
        }

        public void UpdateUI()
        {
            Fill();
            // Update repaints the invalidated parts right away instead of waiting for the message
            // loop.
            Update();
        }

            #region Events
            private void InitializeEvents()
            {
                _project.MessageManager.MessagesInitialized += MessageManagerOnMessagesInitialized;
                _project.Server.Started += ServerOnStarted;
                _project.Server.Stopped += ServerOnStopped;
                _timer.Tick += TimerOnTick;
                SettingsManager.Settings.UniqueMessagesCanInterfacesSettings.ControlGridCustomization.PropertyChanged += GridCustomizationOnPropertyChanged;
            }

        /// <summary>
        /// The server and the loader raise their events on their own threads.
        /// </summary>
        private void OnUIThread(Action action)
        {
            // Before the handle exists, the action runs directly on the calling thread.
            if (IsHandleCreated && InvokeRequired) BeginInvoke(action);
            else action();
        }

        private void ServerOnStopped() => OnUIThread(_timer.Stop);

        private void ServerOnStarted() => OnUIThread(_timer.Start);

        /// <summary>
        /// The event arguments are ignored, which is why InitializeUI can call it with null.
        /// </summary>
        private void GridCustomizationOnPropertyChanged(object sender, PropertyChangedEventArgs e) =>
            CellBorderStyle = SettingsManager.Settings.UniqueMessagesCanInterfacesSettings.ControlGridCustomization.EnabledGrid
                ? DataGridViewCellBorderStyle.Single
                : DataGridViewCellBorderStyle.None;

        #endregion

        private void InitializeUI()
        {
            SuspendLayout();

            // Cleared so the settings' columns are not added twice.
            if (ColumnCount > 0) Columns.Clear();

            foreach (var column in SettingsManager.Settings.UniqueMessagesCanInterfacesSettings.ControlGridColumnsCustomized)
                Columns.Add(new DataGridViewTextBoxColumn { HeaderText = column.Header, Name = column.Name, Width = column.Width});

            GridCustomizationOnPropertyChanged(this, null);

            ResumeLayout(false);
            PerformLayout();
        }

        private void Fill(bool clear = false)
        {
            // Without an Identifier column rows can't be matched to messages, so they are rebuilt.
            if (clear || !Columns.Contains("Identifier")) Rows.Clear();
            
            if (_canInterface.UniqueMessages == null) return;
            foreach (var item in _canInterface.UniqueMessages)
                FillRow(item);
        }

        private void FillRow(Units.Message message)
        {
            var row = MessageConverter.ConvertUniqueMessageToArrayStringsForUniqueMessagesCanInterfaceDataGridView(_canInterface, message, _project.DateTimeAnalyzer);
            
            var rowIndex = -1;

            var indexColumn = 0;
            // Finds the Identifier column's position in the settings list, for example 1 for Time,
            // Identifier, Data. If the column is absent, the index ends at the list's length,
            // which equals ColumnCount, so the search below is skipped.
            for (; indexColumn < SettingsManager.Settings.UniqueMessagesCanInterfacesSettings.ControlGridColumnsCustomized.Length; indexColumn++)
                if (SettingsManager.Settings.UniqueMessagesCanInterfacesSettings.ControlGridColumnsCustomized[indexColumn].Name == "Identifier")
                    break;
            
            // The first row whose Identifier cell equals the converted message's identifier is
            // reused.
            for (var i = 0; indexColumn < ColumnCount && i < RowCount; i++)
                if (this[indexColumn, i].Value.ToString() != row[indexColumn]) continue;
                else
                {
                    rowIndex = i;
                    break;
                }
            
            // Invoke adds the row on the UI thread and waits, so rowIndex is set before the cells
            // are written.
            if (rowIndex == -1) Invoke((Action)(() => rowIndex = Rows.Add()));

            // Values are written by column index, which user reordering of columns does not
            // change.
            for (var i = 0; i < row.Length; i++)
                this[i, rowIndex].Value = row[i];
            
            SetBackgroundRow(rowIndex, message.Interval);
        }

        private void SetBackgroundRow(int row, long period)
        {
            // Messages whose Interval exceeds 5000 are drawn in light grey.
            Rows[row].DefaultCellStyle.ForeColor = period > 5000 ? Color.LightGray : Color.Black;
        }

        #region Events

        private void MessageManagerOnMessagesInitialized() => OnUIThread(UpdateUI);
        /// <summary>
        /// A WinForms timer ticks on the UI thread, so no marshalling is needed here.
        /// </summary>
        private void TimerOnTick(object sender, EventArgs e) => UpdateUI();

        #endregion

        private void InitializeComponent()
        {
            _timer = new Timer();

            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToOrderColumns = true;
            AllowUserToResizeColumns = true;
            AllowUserToResizeRows = false;
            Dock = DockStyle.Fill;
            DoubleBuffered = true;
            Font = new Font("Consolas", 9f);
            GridColor = Color.FromArgb(0xF4, 0xF4, 0xF4);
            ReadOnly = true;
            RowHeadersVisible = false;
        }
    }
}
