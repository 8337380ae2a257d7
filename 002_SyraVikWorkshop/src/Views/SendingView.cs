/*
 * Code-behind for a control that lists send messages in a grid and edits the selected one in a
 * pane held in column 2 of a three-column layout. Initialize must run once with a manager, which
 * the grid and editor share, before the grid's selection events drive the view. Selecting a row
 * loads the message into the editor, enables delete and restores the pane's saved width. Clearing
 * the selection hides the editor and disables delete. With auto-hide pinned on, it also collapses
 * the pane after saving its width. The pin button flips auto-hide.
 */
using System;
using System.Windows.Forms;
using SyraVik.Workshop.Managers;
using SyraVik.Workshop.Units;

namespace SyraVik.Workshop.Views
{
    public partial class SendingView : UserControl
    {
        #region public bool AutoHideSettingsPanel {get;set;}
        public bool AutoHideSettingsPanel
        {
            get => _autoHideSettingsPanel;
            set
            {
                // Returning early keeps the image and the column width untouched when the value
                // does not change.
                if (_autoHideSettingsPanel == value) return;
                _autoHideSettingsPanel = value;
                _autoHideSettingsPanelButton.BackgroundImage =
                    value
                        ? Properties.Resources.UnpushPin16x16
                        : Properties.Resources.PushPin16x16;
                // Turning auto-hide on collapses column 2 when nothing is selected, and turning it
                // off restores the last saved width. A panel collapsed while hidden therefore comes
                // back when the pin is toggled.
                if (value && _sendMessagesDataGridView.RowSelectedIndex == -1) HideSettingsPanel();
                else ShowSettingsPanel();
            }
        }
        private bool _autoHideSettingsPanel;
        #endregion

        /// <summary>
        /// This is the width restored by ShowSettingsPanel. Column 2 starts at 50 percent, so
        /// selecting a row before any hide has saved a width sets it to 40.
        /// </summary>
        private float _percentWidthFilterSettingsPanel = 40;
        private SendMessageManager _manager;

        public SendingView() => InitializeComponent();

        #region Initialize

        public SendingView(SendMessageManager manager) : this() => Initialize(manager);

        public void Initialize(SendMessageManager manager)
        {
            // Later calls are ignored, so the selection handlers are subscribed only once and a
            // different manager passed later is not used.
            if (_isInitialized) return;
            _manager = manager;
            _sendMessagesDataGridView.Initialize(_manager);
            _sendingMessageComponent.Initialize(_manager.Repository);
            InitializeEvents();
            _isInitialized = true;
        }
        private bool _isInitialized;

        private void InitializeEvents()
        {
            _sendMessagesDataGridView.SelectionReset += SendMessagesDataGridViewOnSelectionReset;
            _sendMessagesDataGridView.SelectionSet += SendMessagesDataGridViewOnSelectionSet;
        }
        #endregion

        private void HideSettingsPanel()
        {
            // The current width is saved before collapsing, so ShowSettingsPanel can restore a
            // width the user dragged. It is saved even when auto-hide is off, so the saved value
            // tracks the live column. A collapsed width of 0 is not saved.
            if (_tableLayoutPanelWithSeparator.ColumnStyles[2].Width > 0)
                _percentWidthFilterSettingsPanel = _tableLayoutPanelWithSeparator.ColumnStyles[2].Width;
            // With auto-hide off, the width is only saved and the pane keeps its size.
            if (AutoHideSettingsPanel) _tableLayoutPanelWithSeparator.ColumnStyles[2].Width = 0;
        }

        private void ShowSettingsPanel()
        {
            // Comparing the difference against float.Epsilon amounts to exact equality. It skips
            // the assignment and the relayout it would cause.
            if(Math.Abs(_tableLayoutPanelWithSeparator.ColumnStyles[2].Width - _percentWidthFilterSettingsPanel) < float.Epsilon) return;
            _tableLayoutPanelWithSeparator.ColumnStyles[2].Width = _percentWidthFilterSettingsPanel;
        }

        private void SetSendingMessage()
        {
            // Layout is suspended so that loading the message and showing the editor cause a
            // single layout pass.
            this.SuspendLayout();
            _sendingMessageComponent.Set(_sendMessagesDataGridView.SelectedSendingMessage);
            _sendingMessageComponent.Visible = true;
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Events

        private void AddToolStripButtonOnClick(object sender, EventArgs e) => _manager.Repository.Add(new SendMessage());

        private void DeleteToolStripButtonOnClick(object sender, EventArgs e) => 
            _manager.Repository.RemoveRange(_sendMessagesDataGridView.SelectedSendingMessages);

        private void SendMessagesDataGridViewOnSelectionSet()
        {
            // Delete is enabled only when a single selected message exists. Otherwise the button
            // keeps its current state.
            if(_sendMessagesDataGridView.SelectedSendingMessage != null) _deleteToolStripButton.Enabled = true;
            SetSendingMessage();
            ShowSettingsPanel();
        }

        private void SendMessagesDataGridViewOnSelectionReset()
        {
            HideSettingsPanel();
            // The chained assignment sets both the editor's visibility and the delete button's
            // enabled state to false.
            _sendingMessageComponent.Visible = _deleteToolStripButton.Enabled = false;
        }

        private void AutoHideSettingsPanelButtonOnClick(object sender, EventArgs e) => AutoHideSettingsPanel = !AutoHideSettingsPanel;

        #endregion
    }
}
