/*
 * Hosts one project: a toolbar, the log list with a loading overlay on top, and a tab strip below
 * with Filters, Sending and one tab per CAN interface. Initialize binds the view to a project
 * once: it prepares the child views, builds the CAN tabs, then subscribes to the project's
 * progress, file, message, server and property events. Progress and file events are marshalled
 * onto the UI thread with Invoke. Replacing the settings object re-subscribes to it and rebuilds
 * the CAN tabs.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using SyraVik.Workshop.Components;
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.FileDialogs;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Properties;
using SyraVik.Workshop.Sending;
using SyraVik.Workshop.Settings;
using SyraVik.Workshop.Windows;
using CommonInfrastructure.Common.Progresses;

namespace SyraVik.Workshop.Views
{
    public class ProjectView : UserControl
    {
        private Project _project;
        /// <summary>
        /// Set after the first Initialize, so later calls cannot attach every handler a second
        /// time.
        /// </summary>
        private bool _isInitialized;
        private IContainer components = null;
        private ToolStrip MainToolStrip;
        private ToolStripButton _loadLogToolStripButton;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripButton _startServerToolStripButton;
        private ToolStripButton _stopServerToolStripButton;
        private ToolStripButton _pauseServerToolStripButton;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripButton _displayBottomPanelToolStripButton;
        private ToolStripButton _projectSettingsToolStripButton;
        private SplitContainer SplitContainer;
        private ToolStripSeparator toolStripSeparator4;
        private ToolStripLabel _infoToolStripLabel;
        private ToolStripProgressBar _progressToolStripProgressBar;
        private ToolStripLabel _serverStateToolStripLabel;
        private ToolStripButton _saveLogToolStripButton;
        private ToolStripButton _clearToolStripButton;
        private ToolStripButton _cancelOperationToolStripButton;
        private LogListView _logListView;
        private System.Windows.Forms.TabControl _controlsTabControl;
        private TabPage FiltersTabPage;
        private FilterViewTest _filterView;
        private TabPage SendMessageTabPage;
        private SendingView _sendingView;
        private LoadingView _loadingView;
        private SendController _sendController;

        /// <summary>
        /// Builds only the controls; nothing is bound until Initialize receives a project.
        /// </summary>
        public ProjectView()
        {
            InitializeComponent();
        }

        public ProjectView(Project project) : this()
        {
            Initialize(project);
        }

        /// <summary>
        /// A second call is ignored even if it passes a different project. Handlers are attached
        /// only after the child views and tabs exist.
        /// </summary>
        public void Initialize(Project project)
        {
            if (_isInitialized) return;

            _project = project;

            InitializeUI();
            InitializeEvents();

            _isInitialized = true;
        }

        private void InitializeEvents()
        {
            _project.Progress.ProgressSet += ProgressOnProgressChanged;
            _project.Progress.ProgressReset += ProgressOnResetted;
            _project.Progress.ValueChanged += ProgressOnValueChanged;

            _project.FileManager.Loaded += FileManagerOnLoaded;
            _project.FileManager.Saved += FileManagerOnSaved;

            _project.MessageManager.MessagesInitialized += MessageManagerOnMessagesInitialized;

            _project.Server.Paused += ServerOnPaused;
            _project.Server.Started += ServerOnStarted;
            _project.Server.Stopped += ServerOnStopped;

            _project.PropertyChanged += ProjectOnPropertyChanged;
            _project.Settings.PropertyChanged += SettingsOnPropertyChanged;
        }

        /// <summary>
        /// Invoke runs the change on the UI thread and blocks the raising thread until it finishes.
        /// Loading a file shows the overlay, and message initialization hides it again.
        /// </summary>
        private void FileManagerOnLoaded() => Invoke(new Action(() => _loadingView.Visible = true));

        private void FileManagerOnSaved() => Invoke(new Action(() => _progressToolStripProgressBar.Visible = false));

        private void MessageManagerOnMessagesInitialized() => Invoke(new Action(() => _loadingView.Visible = false));

        private void ProjectOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            switch (e.PropertyName)
            {
                case nameof(Project.Settings):
                    // The dialog replaces the whole settings object, so the new instance must be
                    // subscribed to keep receiving CanInterfaces changes, and its interfaces get
                    // their tabs.
                    _project.Settings.PropertyChanged += SettingsOnPropertyChanged;
                    InitializeUniqueMessagesCanInterfaceViewUI();
                    break;
            }
        }

        /// <summary>
        /// Rebuilds the CAN tabs whenever the interface list is reported changed.
        /// </summary>
        private void SettingsOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            switch (e.PropertyName)
            {
                case nameof(ProjectSettings.CanInterfaces):
                    InitializeUniqueMessagesCanInterfaceViewUI();
                    break;
            }
        }

        private void InitializeUI()
        {
            _logListView.Initialize(_project);
            _filterView.Initialize(_project.FilterManager);
            _loadingView.Initialize(_project.Progress);
            _sendingView.Initialize(_project.SendMessageManager);
            _sendController = new SendController(_project);

            InitializeUniqueMessagesCanInterfaceViewUI();
        }

        /// <summary>
        /// The two designer tabs (Filters, Sending) are kept, and the rest are removed from the end
        /// backwards so each index still exists when it is removed. Tab titles are 1-based:
        /// interface Number 0 gets "CAN 1".
        /// </summary>
        private void InitializeUniqueMessagesCanInterfaceViewUI()
        {
            for (var i = _controlsTabControl.TabCount - 1; i >= 2; i--)
            {
                _controlsTabControl.TabPages.RemoveAt(i);
            }

            foreach (var canInterface in _project.Settings.CanInterfaces)
            {
                var tabPage = new TabPage("CAN "+ (canInterface.Number + 1));

                tabPage.Controls.Add(new UniqueMessagesCanInterfaceView(_project, canInterface){Dock = DockStyle.Fill});

                _controlsTabControl.TabPages.Add(tabPage);
            }
        }

        private void CancelOperationToolStripButtonOnClick(object sender, EventArgs e)
        {

        }

        private void ClearToolStripButtonOnClick(object sender, EventArgs e)
        {
            // Empties the stored data, unique messages, position index and log, then clears every
            // per-interface view. OfType skips the Filters and Sending tabs.
            _project.FileManager.Repository.Clear();
            _project.MessageManager.RemoveAllUniqueMessage();
            _project.MessageManager.PositionDateTimeMessages.Clear();
            _project.LogTest.Clear();

            foreach (System.Windows.Forms.TabPage tabPage in _controlsTabControl.TabPages)
                foreach (var view in tabPage.Controls.OfType<UniqueMessagesCanInterfaceView>())
                    view.Clear();
        }

        /// <summary>
        /// CheckOnClick flips Checked before Click fires; checked shows the bottom panel and
        /// unchecked collapses it.
        /// </summary>
        private void DisplayBottomPanelToolStripButton(object sender, EventArgs e) => SplitContainer.Panel2Collapsed = !_displayBottomPanelToolStripButton.Checked;

        private void LoadLogToolStripButtonOnClick(object sender, EventArgs e)
        {
            var (isOk, fileName) = OpenFileDialogManager.Open(Resources.ExtensionCan);

            // A cancelled dialog leaves the project untouched.
            if(!isOk) return;

            _project.FileManager.Load(fileName);
        }

        private void PauseServerToolStripButtonOnClick(object sender, EventArgs e)
        {
            // One button toggles: it resumes when the server reports Paused and pauses otherwise.
            if(_project.Server.State == EServerState.Paused)
                _project.Server.Resume();
            else
                _project.Server.Pause();
        }

        private void ProjectSettingsToolStripButtonOnClick(object sender, EventArgs e)
        {
            var dialog = new ProjectSettingsDialogWindow(_project.Settings);
            // Only OK replaces the project's settings with the dialog's result.
            if(dialog.ShowDialog() != DialogResult.OK) return;

            _project.Settings = dialog.Result;
        }

        private void SaveLogToolStripButtonOnClick(object sender, EventArgs e)
        {
            var (isOk, fileName) = SaveFileDialogManager.Open(Resources.ExtensionsLog);

            if(!isOk) return;

            _project.FileManager.Save(fileName);
        }

        private void StartServerToolStripButtonOnClick(object sender, EventArgs e)
        {
            // The file name uses the culture's long date plus an unpadded time, so 14:05:09 gives
            // "14_5_9.CAN". The file is created before the server starts.
            _project.FileManager.Create($"{DateTime.Now.ToLongDateString()} {DateTime.Now.Hour}_{DateTime.Now.Minute}_{DateTime.Now.Second}.CAN");
            _project.Server.Start();
        }

        private void StopServerToolStripButtonOnClick(object sender, EventArgs e) => _project.Server.Stop();

        /// <summary>
        /// Sets the bar to a 0–100 range and shows it. The int cast drops any fraction, and a
        /// percent outside 0–100 makes Value throw.
        /// </summary>
        private void ProgressOnProgressChanged() => Invoke(new Action(() =>
        {
            _progressToolStripProgressBar.Minimum = 0;
            _progressToolStripProgressBar.Maximum = 100;
            _progressToolStripProgressBar.Value = (int)_project.Progress.CurrentPercent;
            _progressToolStripProgressBar.Visible = true;
        }));

        private void ProgressOnResetted() => Invoke(new Action(() =>
        {
            _progressToolStripProgressBar.Visible = false;
        }));

        private void ProgressOnValueChanged() => Invoke(new Action(() =>
        {
            _progressToolStripProgressBar.Value = (int)_project.Progress.CurrentPercent;
        }));

        /// <summary>
        /// Unlike the progress handlers, these change buttons without Invoke, on whatever thread
        /// raises the event. While paused, Pause stays enabled so the same button can resume.
        /// </summary>
        private void ServerOnPaused()
        {
            _startServerToolStripButton.Enabled = false;
            _stopServerToolStripButton.Enabled = true;
        }

        private void ServerOnStarted()
        {
            _pauseServerToolStripButton.Enabled = true;
            _startServerToolStripButton.Enabled = false;
            _stopServerToolStripButton.Enabled = true;
        }

        /// <summary>
        /// After a stop, only Start is enabled again.
        /// </summary>
        private void ServerOnStopped()
        {
            _pauseServerToolStripButton.Enabled = false;
            _startServerToolStripButton.Enabled = true;
            _stopServerToolStripButton.Enabled = false;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// The loading view is added to the top panel before the log list, so it sits above the
        /// list when shown. Stop and Pause start disabled, and the info, cancel, progress and
        /// server-state items start hidden.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProjectView));
            this.MainToolStrip = new System.Windows.Forms.ToolStrip();
            this._loadLogToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this._startServerToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._stopServerToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._pauseServerToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this._saveLogToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this._displayBottomPanelToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._clearToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this._projectSettingsToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._infoToolStripLabel = new System.Windows.Forms.ToolStripLabel();
            this._cancelOperationToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._progressToolStripProgressBar = new System.Windows.Forms.ToolStripProgressBar();
            this._serverStateToolStripLabel = new System.Windows.Forms.ToolStripLabel();
            this.SplitContainer = new System.Windows.Forms.SplitContainer();
            this._loadingView = new SyraVik.Workshop.Views.LoadingView();
            this._logListView = new SyraVik.Workshop.Components.LogListView();
            this._controlsTabControl = new System.Windows.Forms.TabControl();
            this.FiltersTabPage = new System.Windows.Forms.TabPage();
            this._filterView = new SyraVik.Workshop.Views.FilterViewTest();
            this.SendMessageTabPage = new System.Windows.Forms.TabPage();
            this._sendingView = new SyraVik.Workshop.Views.SendingView();
            this.MainToolStrip.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SplitContainer)).BeginInit();
            this.SplitContainer.Panel1.SuspendLayout();
            this.SplitContainer.Panel2.SuspendLayout();
            this.SplitContainer.SuspendLayout();
            this._controlsTabControl.SuspendLayout();
            this.FiltersTabPage.SuspendLayout();
            this.SendMessageTabPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // MainToolStrip
            // 
            this.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.MainToolStrip.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.MainToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._loadLogToolStripButton,
            this.toolStripSeparator1,
            this._startServerToolStripButton,
            this._stopServerToolStripButton,
            this._pauseServerToolStripButton,
            this.toolStripSeparator2,
            this._saveLogToolStripButton,
            this.toolStripSeparator3,
            this._displayBottomPanelToolStripButton,
            this._clearToolStripButton,
            this.toolStripSeparator4,
            this._projectSettingsToolStripButton,
            this._infoToolStripLabel,
            this._cancelOperationToolStripButton,
            this._progressToolStripProgressBar,
            this._serverStateToolStripLabel});
            this.MainToolStrip.Location = new System.Drawing.Point(0, 0);
            this.MainToolStrip.Name = "MainToolStrip";
            this.MainToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.MainToolStrip.Size = new System.Drawing.Size(727, 27);
            this.MainToolStrip.TabIndex = 0;
            this.MainToolStrip.Text = "Панель быстрого управления";
            // 
            // _loadLogToolStripButton
            // 
            this._loadLogToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._loadLogToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_loadLogToolStripButton.Image")));
            this._loadLogToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._loadLogToolStripButton.Name = "_loadLogToolStripButton";
            this._loadLogToolStripButton.Size = new System.Drawing.Size(24, 24);
            this._loadLogToolStripButton.Text = "Загрузить лог";
            this._loadLogToolStripButton.Click += new System.EventHandler(this.LoadLogToolStripButtonOnClick);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 27);
            // 
            // _startServerToolStripButton
            // 
            this._startServerToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._startServerToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_startServerToolStripButton.Image")));
            this._startServerToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._startServerToolStripButton.Name = "_startServerToolStripButton";
            this._startServerToolStripButton.Size = new System.Drawing.Size(24, 24);
            this._startServerToolStripButton.Text = "Запустить сервер";
            this._startServerToolStripButton.Click += new System.EventHandler(this.StartServerToolStripButtonOnClick);
            // 
            // _stopServerToolStripButton
            // 
            this._stopServerToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._stopServerToolStripButton.Enabled = false;
            this._stopServerToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_stopServerToolStripButton.Image")));
            this._stopServerToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._stopServerToolStripButton.Name = "_stopServerToolStripButton";
            this._stopServerToolStripButton.Size = new System.Drawing.Size(24, 24);
            this._stopServerToolStripButton.Text = "Остановить сервер";
            this._stopServerToolStripButton.Click += new System.EventHandler(this.StopServerToolStripButtonOnClick);
            // 
            // _pauseServerToolStripButton
            // 
            this._pauseServerToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._pauseServerToolStripButton.Enabled = false;
            this._pauseServerToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_pauseServerToolStripButton.Image")));
            this._pauseServerToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._pauseServerToolStripButton.Name = "_pauseServerToolStripButton";
            this._pauseServerToolStripButton.Size = new System.Drawing.Size(24, 24);
            this._pauseServerToolStripButton.Text = "Приостановить сервер";
            this._pauseServerToolStripButton.Click += new System.EventHandler(this.PauseServerToolStripButtonOnClick);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 27);
            // 
            // _saveLogToolStripButton
            // 
            this._saveLogToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._saveLogToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_saveLogToolStripButton.Image")));
            this._saveLogToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._saveLogToolStripButton.Name = "_saveLogToolStripButton";
            this._saveLogToolStripButton.Size = new System.Drawing.Size(24, 24);
            this._saveLogToolStripButton.Text = "Сохранить лог";
            this._saveLogToolStripButton.Click += new System.EventHandler(this.SaveLogToolStripButtonOnClick);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 27);
            // 
            // _displayBottomPanelToolStripButton
            // 
            this._displayBottomPanelToolStripButton.CheckOnClick = true;
            this._displayBottomPanelToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._displayBottomPanelToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_displayBottomPanelToolStripButton.Image")));
            this._displayBottomPanelToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._displayBottomPanelToolStripButton.Name = "_displayBottomPanelToolStripButton";
            this._displayBottomPanelToolStripButton.Size = new System.Drawing.Size(24, 24);
            this._displayBottomPanelToolStripButton.Text = "Фильтры";
            this._displayBottomPanelToolStripButton.Click += new System.EventHandler(this.DisplayBottomPanelToolStripButton);
            // 
            // _clearToolStripButton
            // 
            this._clearToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._clearToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_clearToolStripButton.Image")));
            this._clearToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._clearToolStripButton.Name = "_clearToolStripButton";
            this._clearToolStripButton.Size = new System.Drawing.Size(24, 24);
            this._clearToolStripButton.Text = "Очистить";
            this._clearToolStripButton.Click += new System.EventHandler(this.ClearToolStripButtonOnClick);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(6, 27);
            // 
            // _projectSettingsToolStripButton
            // 
            this._projectSettingsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._projectSettingsToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_projectSettingsToolStripButton.Image")));
            this._projectSettingsToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._projectSettingsToolStripButton.Name = "_projectSettingsToolStripButton";
            this._projectSettingsToolStripButton.Size = new System.Drawing.Size(24, 24);
            this._projectSettingsToolStripButton.Text = "Настройки проекта";
            this._projectSettingsToolStripButton.Click += new System.EventHandler(this.ProjectSettingsToolStripButtonOnClick);
            // 
            // _infoToolStripLabel
            // 
            this._infoToolStripLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this._infoToolStripLabel.Name = "_infoToolStripLabel";
            this._infoToolStripLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._infoToolStripLabel.Size = new System.Drawing.Size(264, 24);
            this._infoToolStripLabel.Text = "Статистика приема сообщения за обновление";
            this._infoToolStripLabel.Visible = false;
            // 
            // _cancelOperationToolStripButton
            // 
            this._cancelOperationToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this._cancelOperationToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._cancelOperationToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_cancelOperationToolStripButton.Image")));
            this._cancelOperationToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._cancelOperationToolStripButton.Name = "_cancelOperationToolStripButton";
            this._cancelOperationToolStripButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._cancelOperationToolStripButton.Size = new System.Drawing.Size(24, 24);
            this._cancelOperationToolStripButton.Text = "Отменить операцию";
            this._cancelOperationToolStripButton.Visible = false;
            // 
            // _progressToolStripProgressBar
            // 
            this._progressToolStripProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this._progressToolStripProgressBar.Name = "_progressToolStripProgressBar";
            this._progressToolStripProgressBar.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._progressToolStripProgressBar.Size = new System.Drawing.Size(75, 24);
            this._progressToolStripProgressBar.Visible = false;
            // 
            // _serverStateToolStripLabel
            // 
            this._serverStateToolStripLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this._serverStateToolStripLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._serverStateToolStripLabel.Image = ((System.Drawing.Image)(resources.GetObject("_serverStateToolStripLabel.Image")));
            this._serverStateToolStripLabel.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._serverStateToolStripLabel.Name = "_serverStateToolStripLabel";
            this._serverStateToolStripLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._serverStateToolStripLabel.Size = new System.Drawing.Size(20, 24);
            this._serverStateToolStripLabel.Text = "Состояние сервера";
            this._serverStateToolStripLabel.Visible = false;
            // 
            // SplitContainer
            // 
            this.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SplitContainer.Location = new System.Drawing.Point(0, 27);
            this.SplitContainer.Margin = new System.Windows.Forms.Padding(2);
            this.SplitContainer.Name = "SplitContainer";
            this.SplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // SplitContainer.Panel1
            // 
            this.SplitContainer.Panel1.Controls.Add(this._loadingView);
            this.SplitContainer.Panel1.Controls.Add(this._logListView);
            // 
            // SplitContainer.Panel2
            // 
            this.SplitContainer.Panel2.Controls.Add(this._controlsTabControl);
            this.SplitContainer.Panel2MinSize = 200;
            this.SplitContainer.Size = new System.Drawing.Size(727, 517);
            this.SplitContainer.SplitterDistance = 300;
            this.SplitContainer.SplitterWidth = 3;
            this.SplitContainer.TabIndex = 1;
            // 
            // _loadingView
            // 
            this._loadingView.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(11)))), ((int)(((byte)(29)))), ((int)(((byte)(36)))));
            this._loadingView.Dock = System.Windows.Forms.DockStyle.Fill;
            this._loadingView.Location = new System.Drawing.Point(0, 0);
            this._loadingView.Name = "_loadingView";
            this._loadingView.Size = new System.Drawing.Size(727, 300);
            this._loadingView.TabIndex = 1;
            this._loadingView.Visible = false;
            // 
            // _logListView
            // 
            this._logListView.AllowColumnReorder = true;
            this._logListView.Dock = System.Windows.Forms.DockStyle.Fill;
            this._logListView.Font = new System.Drawing.Font("Consolas", 9F);
            this._logListView.FullRowSelect = true;
            this._logListView.Location = new System.Drawing.Point(0, 0);
            this._logListView.MultiSelect = false;
            this._logListView.Name = "_logListView";
            this._logListView.Size = new System.Drawing.Size(727, 300);
            this._logListView.TabIndex = 0;
            this._logListView.UseCompatibleStateImageBehavior = false;
            this._logListView.View = System.Windows.Forms.View.Details;
            this._logListView.VirtualMode = true;
            // 
            // _controlsTabControl
            // 
            this._controlsTabControl.Controls.Add(this.FiltersTabPage);
            this._controlsTabControl.Controls.Add(this.SendMessageTabPage);
            this._controlsTabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this._controlsTabControl.HotTrack = true;
            this._controlsTabControl.Location = new System.Drawing.Point(0, 0);
            this._controlsTabControl.Margin = new System.Windows.Forms.Padding(2);
            this._controlsTabControl.Name = "_controlsTabControl";
            this._controlsTabControl.SelectedIndex = 0;
            this._controlsTabControl.Size = new System.Drawing.Size(727, 214);
            this._controlsTabControl.TabIndex = 0;
            // 
            // FiltersTabPage
            // 
            this.FiltersTabPage.Controls.Add(this._filterView);
            this.FiltersTabPage.Location = new System.Drawing.Point(4, 22);
            this.FiltersTabPage.Margin = new System.Windows.Forms.Padding(2);
            this.FiltersTabPage.Name = "FiltersTabPage";
            this.FiltersTabPage.Size = new System.Drawing.Size(719, 188);
            this.FiltersTabPage.TabIndex = 0;
            this.FiltersTabPage.Text = "Фильтры";
            this.FiltersTabPage.UseVisualStyleBackColor = true;
            // 
            // _filterView
            // 
            this._filterView.AutoHideSettingsPanel = false;
            this._filterView.Dock = System.Windows.Forms.DockStyle.Fill;
            this._filterView.Location = new System.Drawing.Point(0, 0);
            this._filterView.Name = "_filterView";
            this._filterView.Size = new System.Drawing.Size(719, 188);
            this._filterView.TabIndex = 0;
            // 
            // SendMessageTabPage
            // 
            this.SendMessageTabPage.Controls.Add(this._sendingView);
            this.SendMessageTabPage.Location = new System.Drawing.Point(4, 22);
            this.SendMessageTabPage.Margin = new System.Windows.Forms.Padding(2);
            this.SendMessageTabPage.Name = "SendMessageTabPage";
            this.SendMessageTabPage.Size = new System.Drawing.Size(719, 188);
            this.SendMessageTabPage.TabIndex = 1;
            this.SendMessageTabPage.Text = "Отправка";
            this.SendMessageTabPage.UseVisualStyleBackColor = true;
            // 
            // _sendingView
            // 
            this._sendingView.AutoHideSettingsPanel = false;
            this._sendingView.Dock = System.Windows.Forms.DockStyle.Fill;
            this._sendingView.Location = new System.Drawing.Point(0, 0);
            this._sendingView.Name = "_sendingView";
            this._sendingView.Size = new System.Drawing.Size(719, 188);
            this._sendingView.TabIndex = 0;
            // 
            // ProjectView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.SplitContainer);
            this.Controls.Add(this.MainToolStrip);
            this.DoubleBuffered = true;
            this.Margin = new System.Windows.Forms.Padding(2);
            this.Name = "ProjectView";
            this.Size = new System.Drawing.Size(727, 544);
            this.MainToolStrip.ResumeLayout(false);
            this.MainToolStrip.PerformLayout();
            this.SplitContainer.Panel1.ResumeLayout(false);
            this.SplitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.SplitContainer)).EndInit();
            this.SplitContainer.ResumeLayout(false);
            this._controlsTabControl.ResumeLayout(false);
            this.FiltersTabPage.ResumeLayout(false);
            this.SendMessageTabPage.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
