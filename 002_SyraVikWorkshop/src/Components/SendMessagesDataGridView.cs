/*
 * Shows the messages in a SendMessageManager's repository in fixed-position columns and refills
 * the rows whenever the repository raises an add, edit or remove event. A row's index doubles as
 * the repository key: selection, the Enabled toggle and saving selected rows all look messages up
 * with GetByKey(row index), so the order of Get() must match the keys. Initialize must run with a
 * manager before any fill or click, because the parameterless constructor leaves the manager
 * unset. A right-click menu loads messages, adding or replacing, or saves all or selected ones
 * through file dialogs.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SyraVik.Workshop.FileDialogs;
using SyraVik.Workshop.Managers;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Units;
using CommonInfrastructure.Common.Helpers;

namespace SyraVik.Workshop.Components
{
    public class SendMessagesDataGridView : DataGridView<SendMessage>
    {
        private SendMessageManager _sendMessageManager;
        private bool _isInitialized;
        private ContextMenuStrip _contextMenuStrip;
        private ToolStripMenuItem _loadAndAddSendMessagesToolStripMenuItem;
        private ToolStripMenuItem _loadAndReplaceSendMessagesToolStripMenuItem;
        private ToolStripMenuItem _saveSelectedSendMessagesToolStripMenuItem;
        private ToolStripMenuItem _saveAllSendMessagesToolStripMenuItem;

        /// <summary>
        /// Null when nothing is selected; otherwise the row index is used directly as the
        /// repository key.
        /// </summary>
        public SendMessage SelectedSendingMessage => RowSelectedIndex == -1 ? null : _sendMessageManager.Repository.GetByKey(RowSelectedIndex);
        public IEnumerable<SendMessage> SelectedSendingMessages
        {
            get
            {
                // Returns null, not an empty list, when no rows are selected; the save-selected
                // menu item is disabled in that case.
                if (SelectedRows.Count == 0) return null;
                var messages = new List<SendMessage>();
                foreach (DataGridViewRow selectedRow in SelectedRows)
                    messages.Add(_sendMessageManager.Repository.GetByKey(selectedRow.Index));
                return messages;
            }
        }

        public SendMessagesDataGridView()
        {
            InitializeComponent();
        }

        public SendMessagesDataGridView(SendMessageManager sendMessageManager) : this()
        {
            Initialize(sendMessageManager);
        }

        public void Initialize(SendMessageManager sendMessageManager)
        {
            // Later calls are ignored, so the repository handlers are never subscribed twice.
            if (_isInitialized) return;
            
            _sendMessageManager = sendMessageManager;
            
            InitializeUI();
            InitializeEvents();

            _isInitialized = true;
        }

        /// <summary>
        /// Without clear, existing rows are overwritten in place and new ones appended, so rows
        /// past the repository's count stay; the remove handlers pass true for that reason.
        /// </summary>
        protected override void Fill(bool clear = false)
        {
            if (clear) Clear();
            var position = 0;
            foreach (var sendMessage in _sendMessageManager.Repository.Get())
            {
                FillRow(position, sendMessage);
                position++;
            }
        }

        protected override void FillRow(int rowIndex, SendMessage item)
        {
            // Past the end a row is appended and its index used; for example, with 3 rows,
            // position 3 gets the new row 3.
            if (rowIndex >= RowCount) rowIndex = Rows.Add();
            
            // Cells are written by fixed position, so the grid must already have at least eight
            // columns; column 1 is also the one OnCellContentClick toggles.
            this[0, rowIndex].Value = rowIndex + 1;
            this[1, rowIndex].Value = item.Enabled;
            this[2, rowIndex].Value = item.GateWay;
            // Id is shown as eight hex digits, so 0x1A becomes 0000001A; Data on the next lines
            // uses sixteen.
            this[3, rowIndex].Value = item.Id.ToString("X8");
            // NumberCan is displayed one higher than stored, so 0 shows as 1.
            this[4, rowIndex].Value = item.NumberCan + 1;
            this[5, rowIndex].Value = item.Data.ToString("X16");
            this[6, rowIndex].Value = item.Count;
            this[7, rowIndex].Value = item.Period;
            // Disabled messages get a light grey background.
            Rows[rowIndex].DefaultCellStyle.BackColor = item.Enabled ?  Color.White : Color.LightGray;
        }

        private void InitializeEvents()
        {
            _sendMessageManager.Repository.Added += RepositoryOnAdded;
            _sendMessageManager.Repository.AddedRange += RepositoryOnAddedRange;
            _sendMessageManager.Repository.Edited += RepositoryOnEdited;
            _sendMessageManager.Repository.Removed += RepositoryOnRemoved;
            _sendMessageManager.Repository.RemovedAll += RepositoryOnRemovedAll;
        }

        private void InitializeUI()
        {
        }

        private void OpenSendingMessageLoadDialog(bool replace = false)
        {
            var (result, fileName) = OpenFileDialogManager.Open("Данные отправляемых сообщений (*.syravik_send_messages)");
            // The add menu item passes false here and the load item passes true.
            if (result) _sendMessageManager.Load(fileName, replace);
        }

        private void OpenSendingMessageSaveDialog(bool all = true)
        {
            var (result, fileName) = SaveFileDialogManager.Open("Данные отправляемых сообщений (*.syravik_send_messages)");
            if (!result) return;
            // With all false, only the selected messages are written.
            if (all)
                _sendMessageManager.Save(fileName);
            else
                _sendMessageManager.Save(fileName, SelectedSendingMessages);
        }

        /// <summary>
        /// Only a click on column 1 of a data row toggles Enabled; the repository's Edited event
        /// then refills the grid, which recolours the row.
        /// </summary>
        protected override void OnCellContentClick(DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex != 1 || e.RowIndex == -1) return;
            var sendMessage = _sendMessageManager.Repository.GetByKey(e.RowIndex);
            sendMessage.Enabled = !sendMessage.Enabled;
            _sendMessageManager.Repository.Edit(sendMessage);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            
            if ((e.Button & MouseButtons.Right) == 0) return;
            
            // The save items are disabled when there is nothing to save.
            _saveSelectedSendMessagesToolStripMenuItem.Enabled = SelectedRows.Count != 0;
            _saveAllSendMessagesToolStripMenuItem.Enabled = RowCount > 0;
            _contextMenuStrip.Show(this, e.Location);
        }


        protected override void OnSelectionChanged(EventArgs e)
        {
            if (CurrentCell == null) return;
            // The index is kept only when exactly one row is selected; with several selected, such
            // as three, it becomes -1, so single-row actions see no selection.
            RowSelectedIndex = SelectedRows.Count <= 1 && SelectedRows.Count != 0 ? CurrentCell.RowIndex : -1;
        }

        #region RepositoryEvents

        private void RepositoryOnAdded(SendMessage obj) => Fill();

        private void RepositoryOnAddedRange(IEnumerable<SendMessage> obj) => Fill();

        private void RepositoryOnEdited(SendMessage obj) => Fill();

        /// <summary>
        /// Refills from scratch. It then moves the selection back one row when the index is above
        /// zero, or otherwise re-applies the same index, which raises the selection events again.
        /// </summary>
        private void RepositoryOnRemoved(SendMessage obj)
        {
            Fill(true);
            if (RowCount == 0)
                RowSelectedIndex = -1;
            else
            {
                if (RowSelectedIndex > 0) SelectPrevious();
                else SetSelection(RowSelectedIndex);
            }
        }

        /// <summary>
        /// Cleared first so no stale rows remain.
        /// </summary>
        private void RepositoryOnRemovedAll() => Fill(true);

        #endregion

        private void LoadAndAddSendingMessagesToolStripMenuItemOnClick(object sender, EventArgs e) => OpenSendingMessageLoadDialog();
        private void LoadAndReplaceSendingMessagesToolStripMenuItemOnClick(object sender, EventArgs e) => OpenSendingMessageLoadDialog(true);
        private void SaveAllSendingMessagesToolStripMenuItemOnClick(object sender, EventArgs e) => OpenSendingMessageSaveDialog();
        private void SaveSelectedSendingMessagesToolStripMenuItemOnClick(object sender, EventArgs e) => OpenSendingMessageSaveDialog(false);

        /// <summary>
        /// Builds the four-item context menu and makes the grid read-only, full-row and
        /// multi-select, with no user-added rows, so rows come only from Fill.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();

            _contextMenuStrip = new ContextMenuStrip();
            _loadAndAddSendMessagesToolStripMenuItem = new ToolStripMenuItem();
            _loadAndReplaceSendMessagesToolStripMenuItem = new ToolStripMenuItem();
            _saveSelectedSendMessagesToolStripMenuItem = new ToolStripMenuItem();
            _saveAllSendMessagesToolStripMenuItem = new ToolStripMenuItem();

            //_contextMenuStrip
            {
                _contextMenuStrip.AutoClose = true;
                _contextMenuStrip.AutoSize = true;
            }
            //_loadAndAddSendMessagesToolStripMenuItem
            {
                _loadAndAddSendMessagesToolStripMenuItem.Text = "Добавить";
                _loadAndAddSendMessagesToolStripMenuItem.Image = Properties.Resources.Download16x16;
                _loadAndAddSendMessagesToolStripMenuItem.Click += LoadAndAddSendingMessagesToolStripMenuItemOnClick;
            }
            {
                _loadAndReplaceSendMessagesToolStripMenuItem.Text = "Загрузить";
                _loadAndReplaceSendMessagesToolStripMenuItem.Image = Properties.Resources.Download16x16;
                _loadAndReplaceSendMessagesToolStripMenuItem.Click += LoadAndReplaceSendingMessagesToolStripMenuItemOnClick;
            }
            // _saveSelectedSendMessagesToolStripMenuItem
            {
                _saveSelectedSendMessagesToolStripMenuItem.Text = "Сохранить выбранные";
                _saveSelectedSendMessagesToolStripMenuItem.Image = Properties.Resources.Upload16x16;
                _saveSelectedSendMessagesToolStripMenuItem.Click += SaveSelectedSendingMessagesToolStripMenuItemOnClick;
            }
            {
                _saveAllSendMessagesToolStripMenuItem.Text = "Сохранить все";
                _saveAllSendMessagesToolStripMenuItem.Image= Properties.Resources.Upload16x16;
                _saveAllSendMessagesToolStripMenuItem.Click += SaveAllSendingMessagesToolStripMenuItemOnClick;
            }

            _contextMenuStrip.SuspendLayout();
            _contextMenuStrip.Items.AddRange(new ToolStripItem[] { _loadAndAddSendMessagesToolStripMenuItem, _loadAndReplaceSendMessagesToolStripMenuItem, _saveSelectedSendMessagesToolStripMenuItem, _saveAllSendMessagesToolStripMenuItem });

            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToOrderColumns = false;
            AllowUserToResizeRows = false;
            BackgroundColor = Color.White;
            CellBorderStyle = DataGridViewCellBorderStyle.None;
            Dock = DockStyle.Fill;
            EnableHeadersVisualStyles = false;
            Font = new Font("Consolas", 9f);
            GridColor = Color.FromArgb(255, 244, 244, 244);
            MultiSelect = true;
            ReadOnly = true;
            RowHeadersVisible = false;
            RowsDefaultCellStyle = new DataGridViewCellStyle() { Padding = new Padding(0), WrapMode = DataGridViewTriState.False };
            RowTemplate.Height = 18;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            Size = new Size(200, 100);

            _contextMenuStrip.ResumeLayout(false);
            _contextMenuStrip.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
