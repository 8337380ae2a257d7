/*
 * Splits a table between two percent-sized columns with a separator panel in the column between
 * them. SetSeparator creates or moves that panel and spans it over all rows. Assigning
 * SeparatorPanel sets the resize cursor and hooks mouse down and up. On mouse up, the release
 * offset in pixels is turned into percent with PercentWidth. ChangePositionSeparator then moves
 * that share from one neighbour to the other, clamped to the minimum widths. It needs a separator
 * column with a column on each side.
 */
using System.Windows.Forms;

namespace SyraVik.Workshop.Components
{
    public class TableLayoutPanelWithSeparator : TableLayoutPanel
    {
        //public variables
        public int ColumnSeparatorIndex => _separatorPanel == null ? -1 : GetColumn(_separatorPanel);
        public float FirstColumnMinWidth { get; set; }
        public float SecondColumnMinWidth { get; set; }

        public Panel SeparatorPanel
        {
            get => _separatorPanel;
            set
            {
                _separatorPanel = value;
                if (_separatorPanel == null) return;
                SeparatorPanel.Cursor = Cursors.SizeWE;
                SeparatorPanel.MouseDown += SeparatorPanelOnMouseDown;
                SeparatorPanel.MouseUp += SeparatorPanelOnMouseUp;
            }
        }

        //protected variables
        protected float PercentWidth
        {
            // Gives the pixels per percent of the width left after absolute columns. For example,
            // with Width 520 and 20 px of absolute columns, this returns 5.
            get
            {
                float tableSizeWithAutoContent = 0;
                foreach (ColumnStyle columnStyle in ColumnStyles)
                {
                    if (columnStyle.SizeType == SizeType.Absolute)
                        tableSizeWithAutoContent += columnStyle.Width;
                }
                return (Width - tableSizeWithAutoContent) / 100;
            }
        }

        //private unmovable variables
        private bool _move;
        private Panel _separatorPanel;
        private int _columnSeparatorIndex;

        //public methods
        public void ChangePositionSeparator(float position)
        {
            // The pixel shift becomes percent. For example, with position 50 and PercentWidth 5,
            // the shift is 10, so a 40/60 split becomes 50/50.
            var firstColumnNewWidth = ColumnStyles[ColumnSeparatorIndex - 1].Width + position / PercentWidth > FirstColumnMinWidth
                ? ColumnStyles[ColumnSeparatorIndex - 1].Width + position / PercentWidth
                : FirstColumnMinWidth;
            var secondColumnNewWidth = ColumnStyles[ColumnSeparatorIndex + 1].Width - position / PercentWidth > SecondColumnMinWidth
                ? ColumnStyles[ColumnSeparatorIndex + 1].Width - position / PercentWidth
                : SecondColumnMinWidth;
            // When a column hits its minimum, the other column takes the rest of 100, so the pair
            // still sums to 100.
            if (firstColumnNewWidth == FirstColumnMinWidth) secondColumnNewWidth = 100 - FirstColumnMinWidth;
            if (secondColumnNewWidth == SecondColumnMinWidth) firstColumnNewWidth = 100 - SecondColumnMinWidth;
            SuspendLayout();
            ColumnStyles[ColumnSeparatorIndex - 1].Width = firstColumnNewWidth;
            ColumnStyles[ColumnSeparatorIndex + 1].Width = secondColumnNewWidth;
            ResumeLayout(false);
            PerformLayout();
        }

        public void SetSeparator(int columnIndex)
        {
            if (SeparatorPanel == null)
            {
                // Assigning through the property also hooks the mouse handlers.
                SeparatorPanel = new Panel { Cursor = Cursors.SizeWE };
                Controls.Add(SeparatorPanel, columnIndex, 0);
            }
            else
            {
                SetColumn(SeparatorPanel, columnIndex);
                SetRow(SeparatorPanel, 0);
            }
            // Spanning every row lets the separator cover the full height.
            SetRowSpan(SeparatorPanel, RowCount);
        }

        //private and protected methods
        private void SeparatorPanelOnMouseDown(object sender, MouseEventArgs e)
        {
            _move = true;
        }

        private void SeparatorPanelOnMouseUp(object sender, MouseEventArgs e)
        {
            _move = false;
            // e.X is relative to the separator panel. Subtracting half the separator column's
            // width measures the drag from its centre; with a width of 6, releasing at X 3 moves
            // nothing.
            ChangePositionSeparator(e.X - ColumnStyles[ColumnSeparatorIndex].Width / 2);
        }
    }
}
