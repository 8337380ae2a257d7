/*
 * Lists the repository's CAN interfaces in a read-only grid sorted by number, with the 1-based
 * number, the protocol flag and the decoder path in each row. Initialize fills the grid once and
 * subscribes to the repository's Added, Edited, Removed and RemovedAll events, each of which
 * refills it. Clicking the protocol cell toggles the flag and saves it through the repository.
 * Saving raises Edited and so refills the grid. RowSelectedIndex remembers a single selected row
 * across refills, and SelectedInterface maps that row back to its repository item.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Properties;
using SyraVik.Workshop.Repositories;
// ReSharper disable PossibleNullReferenceException

namespace SyraVik.Workshop.Components
{
    public class InterfaceDataGridViewComponent : DataGridView<CanInterface>
    {
        //private unmovable variables
        private CanInterfaceRepository _repository;
        private bool _isInitialized;
        private ContextMenuStrip _contextMenuStrip;
        private ToolStripMenuItem _importToolStripMenuItem;
        private ToolStripMenuItem _importAndReplaceToolStripMenuItem;
        private ToolStripMenuItem _exportToolStripMenuItem;
        private ToolStripMenuItem _exportSelectedToolStripMenuItem;
        private bool _selectionHandle;

        /// <summary>
        /// Column 0 holds Number + 1, so subtracting 1 gives the key; a shown 3 reads key 2. The
        /// index -1 means no row or several rows are selected.
        /// </summary>
        public CanInterface SelectedInterface => RowSelectedIndex == -1 ? null : _repository.GetByKey((byte) ((byte)base[0, RowSelectedIndex].Value - 1));

        //Constructor
        public InterfaceDataGridViewComponent()
        {
            InitializeComponent();
        }

        public InterfaceDataGridViewComponent(CanInterfaceRepository repository) : this()
        {
            Initialize(repository);
        }

        //public methods
        public void Initialize(CanInterfaceRepository repository)
        {
            if (_isInitialized) return;
            _repository = repository;
            // Filling before the flag is set makes this first Fill skip selection restore.
            Fill();
            InitializeEvents();
            _isInitialized = true;
        }

        //private and protected methods
        protected override void Fill(bool clear = false)
        {
            // The flag makes OnSelectionChanged ignore the selection churn of the refill, so the
            // remembered row survives it.
            _selectionHandle = true;
            // Without clear, existing rows are overwritten in place and extra items are appended.
            // Added uses this because the list only grows; Edited and the removals clear first.
            if (clear) Clear();
            var rowCounter = 0;
            foreach (var item in _repository.Get().OrderBy(x => x.Number))
            {
                FillRow(rowCounter, item);
                rowCounter++;
            }
            _selectionHandle = false;
            // Restores the remembered row after a refill, but not during the first fill from
            // Initialize; after the last row is removed the row before it is selected, none after
            // the only row.
            if (_isInitialized && RowSelectedIndex >= RowCount) RowSelectedIndex = RowCount - 1;
            if (RowSelectedIndex == -1 || !_isInitialized) return;
            CurrentCell = Rows[RowSelectedIndex].Cells[0];
            CurrentCell.Selected = true;
        }

        protected override void FillRow(int rowIndex, CanInterface item)
        {
            // Rows.Add returns the new row's index, so rows are created only past the current end.
            if(rowIndex>=RowCount) rowIndex = Rows.Add();
            this[0, rowIndex].Value = (byte) (item.Number + 1);
            this[1, rowIndex].Value = item.EnabledProtocolSyravik;
            this[2, rowIndex].Value = item.DecoderPath;
        }

        private void InitializeEvents()
        {
            _repository.Added += RepositoryOnAdded;
            _repository.Edited += RepositoryOnEdited;
            _repository.Removed += RepositoryOnRemoved;
            _repository.RemovedAll += RepositoryOnRemovedAll;
        }

        protected override void OnCellContentClick(DataGridViewCellEventArgs e)
        {
            // Only clicks in the protocol column count; the header row, with index -1, is skipped.
            if (e.ColumnIndex != 1 || e.RowIndex == -1) return;
            // The number cell is converted back to the key with the same minus one as
            // SelectedInterface.
            var item = _repository.GetByKey((byte) ((byte)Rows[e.RowIndex].Cells["NumberColumn"].Value-1));
            item.EnabledProtocolSyravik = !item.EnabledProtocolSyravik;
            _repository.Edit(item);
        }

        protected override void OnSelectionChanged(EventArgs e)
        {
            if (CurrentCell == null || _selectionHandle) return;
            // Selecting two rows or none stores -1, so SelectedInterface returns null.
            RowSelectedIndex = SelectedRows.Count > 1 || SelectedRows.Count == 0 ? -1 : CurrentCell.RowIndex;
        }

        private void RepositoryOnAdded(CanInterface obj)
        {
            Fill();
        }

        private void RepositoryOnEdited(CanInterface obj)
        {
            Fill(true);
        }

        private void RepositoryOnRemoved(CanInterface obj)
        {
            Fill(true);
        }

        private void RepositoryOnRemovedAll()
        {
            Fill(true);
        }

        private void InitializeComponent()
        {
            SuspendLayout();
            _contextMenuStrip = new ContextMenuStrip();
            _importToolStripMenuItem = new ToolStripMenuItem();
            _importAndReplaceToolStripMenuItem = new ToolStripMenuItem();
            _exportToolStripMenuItem = new ToolStripMenuItem();
            _exportSelectedToolStripMenuItem = new ToolStripMenuItem();
            _contextMenuStrip.AutoClose = true;
            _contextMenuStrip.AutoSize = true;
            _importToolStripMenuItem.Text = "Добавить";
            _importToolStripMenuItem.Image = Resources.Download16x16;
            _importAndReplaceToolStripMenuItem.Text = "Загрузить";
            _importAndReplaceToolStripMenuItem.Image = Resources.Download16x16;
            _exportToolStripMenuItem.Text = "Сохранить";
            _exportToolStripMenuItem.Image = Resources.Upload16x16;
            _exportSelectedToolStripMenuItem.Text = "Сохранить выбранные";
            _exportSelectedToolStripMenuItem.Image = Resources.Upload16x16;
            _contextMenuStrip.SuspendLayout();
            _contextMenuStrip.Items.Add(_importToolStripMenuItem);
            _contextMenuStrip.Items.Add(_importAndReplaceToolStripMenuItem);
            _contextMenuStrip.Items.Add(_exportToolStripMenuItem);
            _contextMenuStrip.Items.Add(_exportSelectedToolStripMenuItem);
            _contextMenuStrip.ResumeLayout(false);
            _contextMenuStrip.PerformLayout();
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToOrderColumns = true;
            AllowUserToResizeRows = false;
            BackgroundColor = System.Drawing.Color.White;
            CellBorderStyle = DataGridViewCellBorderStyle.None;
            Dock = DockStyle.Fill;
            EnableHeadersVisualStyles = false;
            Font = new System.Drawing.Font("Consolas", 10F);
            GridColor = System.Drawing.Color.FromArgb(255, 244, 244, 244);
            MultiSelect = true;
            ReadOnly = true;
            RowHeadersVisible = false;
            RowsDefaultCellStyle = new DataGridViewCellStyle { Padding = new Padding(0), WrapMode = DataGridViewTriState.False };
            RowTemplate.Height = 18;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            Size = new System.Drawing.Size(200, 100);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
