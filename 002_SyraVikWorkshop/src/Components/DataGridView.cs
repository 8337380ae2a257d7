/*
 * Keeps one selected row index for a grid and raises SelectionSet or SelectionReset each time that
 * index is assigned, with -1 meaning no selection. The Select helpers move CurrentCell to column 0
 * of a row, then copy its row index into RowSelectedIndex. OnSelectionChanged syncs the index from
 * the grid's own selection. A mouse-up resets the selection unless a click on a data row has set
 * the flag by then. Fill and FillRow are empty hooks for subclasses.
 */
using System;
using System.Windows.Forms;
using SyraVik.Workshop.Components.Interfaces;
using CommonInfrastructure.Common.Helpers;

namespace SyraVik.Workshop.Components
{
    public class DataGridView<T> : System.Windows.Forms.DataGridView, ISelectable
    {
        /// <summary>
        /// Set by a cell click on a data row and cleared on every mouse-up.
        /// </summary>
        private bool _isCellClicked;

        public int RowSelectedIndex
        {
            get => _rowSelectedIndex;
            set
            {
                _rowSelectedIndex = value;
                // The events fire on every assignment, even when the value is unchanged.
                if (_rowSelectedIndex == -1) SelectionReset?.Invoke();
                else SelectionSet?.Invoke();
            }
        }

        public event Action SelectionSet;
        public event Action SelectionReset;

        private int _rowSelectedIndex = -1;


        public DataGridView()
        {
            InitializeComponent();
        }

        public void Clear() => Rows.Clear();

        public void ResetSelection()
        {
            RowSelectedIndex = -1;
            ClearSelection();
        }
        
        public void SelectFirst()
        {
            CurrentCell = this[0, 0];
            RowSelectedIndex = CurrentCell.RowIndex;
        }
        
        public void SelectLast()
        {
            CurrentCell = this[0, RowCount - 1];
            RowSelectedIndex = CurrentCell.RowIndex;
        }

        public void SelectNext()
        {
            // Needs a current cell; on the last row it throws instead of wrapping to the first.
            if(CurrentCell.RowIndex + 1 >= RowCount) throw new InvalidOperationException("Индекс выделяемого больше количества строк");
            CurrentCell = this[0, CurrentCell.RowIndex + 1];
            RowSelectedIndex = CurrentCell.RowIndex;
        }
        public void SelectPrevious()
        {
            if(CurrentCell.RowIndex - 1 < 0) throw new InvalidOperationException("Индекс выделяемого меньше нуля");
            CurrentCell = this[0, CurrentCell.RowIndex - 1];
            RowSelectedIndex = CurrentCell.RowIndex;
        }

        /// <summary>
        /// Only updates the index and raises the events; CurrentCell and the grid's highlighted
        /// rows stay as they are.
        /// </summary>
        public void SetSelection(int index)
        {
            if (index >= RowCount) throw new ArgumentOutOfRangeException("index", "Индекс вне границ массива строк");
            if (index < 0) throw new ArgumentOutOfRangeException("index", "Индекс не может быть отрицательным");
            RowSelectedIndex = index;
        }
        
        protected virtual void Fill(bool clear = false)
        {}

        protected virtual void FillRow(int rowIndex, T item)
        {}

        protected override void OnCellClick(DataGridViewCellEventArgs e)
        {
            base.OnCellClick(e);
            // RowIndex is -1 for a column header click, which must not count as clicking a row.
            if (e.RowIndex == -1) return;
            _isCellClicked = true;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if(!_isCellClicked) ResetSelection();
            _isCellClicked = false;
        }

        protected override void OnSelectionChanged(EventArgs e)
        {
            base.OnSelectionChanged(e);
            if(CurrentCell == null) return;
            // A current cell with no selected rows, for example after ClearSelection, maps to -1.
            RowSelectedIndex = SelectedRows.Count == 0 ? -1 : CurrentCell.RowIndex;
        }

        private void InitializeComponent()
        {
            SuspendLayout();

            Size = new System.Drawing.Size(200, 100);
            Name = "DataGridView";

            ResumeLayout(false);
            PerformLayout();
        }
    }
}
