/*
 * Extends the WinForms grid with a selected-row index that is tracked apart from its current cell.
 * Every assignment to that index raises SelectionSet or SelectionReset. The Select methods move
 * CurrentCell to the first column of a target row and copy that row's index. A click on a data row
 * sets a flag, and a mouse release without such a click clears the selection.
 */
using System;
using System.Windows.Forms;
using SyraVik.Workshop.Components.Interfaces;

namespace SyraVik.Workshop.Components
{
    public abstract class DataGridView : System.Windows.Forms.DataGridView, ISelectable
    {
        /// <summary>
        /// Set by a data-row click and cleared on the next mouse release.
        /// </summary>
        private bool _isCellClicked;
        private int _rowSelectedIndex;

        protected virtual void Fill(Boolean clear = false) { }
        protected virtual void FillRow(Int32 index) { }

        public Int32 RowSelectedIndex
        {
            get => _rowSelectedIndex;
            set
            {
                _rowSelectedIndex = value;
                // -1 means no selection; any other value, even an unchanged one, raises
                // SelectionSet.
                if (_rowSelectedIndex == -1) SelectionReset?.Invoke();
                else SelectionSet?.Invoke();
            } 
        }
        
        public event Action SelectionSet;
        public event Action SelectionReset;

        public void Clear() => Rows.Clear();

        public void ResetSelection()
        {
            RowSelectedIndex = -1;
            ClearSelection();
        }

        public void SelectFirst()
        {
            // Needs at least one row and column, since this[0, 0] indexes them directly.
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
            // At the last row this throws rather than wrapping to the first.
            if (!(CurrentCell.RowIndex + 1 < RowCount))
            {
                throw new InvalidOperationException("Индекс выделяемого больше количества строк");
            }
			
            CurrentCell = this[0, CurrentCell.RowIndex + 1];
            RowSelectedIndex = CurrentCell.RowIndex;
        }

        public void SelectPrevious()
        {
            if (CurrentCell.RowIndex - 1 < 0)
            {
                throw new InvalidOperationException("Индекс выделяемого меньше нуля");
            }

            CurrentCell = this[0, CurrentCell.RowIndex - 1];
            RowSelectedIndex = CurrentCell.RowIndex;
        }


        public void SetSelection(Int32 index)
        {
            if (!(index < RowCount))
                throw new ArgumentOutOfRangeException(nameof(index), 
                    "Индекс вне границ массива строк");
            
            if (index < 0) 
                throw new ArgumentOutOfRangeException(nameof(index), 
                    "Индекс не может быть отрицательным");

            // Only the tracked index changes here; CurrentCell stays where it was.
            RowSelectedIndex = index;
        }

        protected override void OnCellClick(DataGridViewCellEventArgs e)
        {
            base.OnCellClick(e);

            // Row -1 is the column header, so a header click leaves the flag unset and the release
            // resets the selection.
            if (e.RowIndex == -1) return;
            
            _isCellClicked = true;
        }
        
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            
            if (!_isCellClicked) ResetSelection();
            _isCellClicked = false;
        }



    }
}
