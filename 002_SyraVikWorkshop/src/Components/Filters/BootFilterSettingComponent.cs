/*
 * Builds and drives a two-row editor for a BootFilter's source and target NND values inside a
 * collapsible expander. InitUI creates the controls and InitEvents wires them, both as overrides
 * of the base component's hooks. SetUI copies the filter's values into the masked boxes, and
 * ResetUI clears and disables them. Each masked box's TextChanged handler parses its two hex
 * characters back into the filter, so the boxes and the filter share state through Filter, which
 * must be a BootFilter whenever it is non-null. The reset buttons only write "XX" and leave it to
 * the TextChanged path to switch the address off.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters
{
    public sealed class BootFilterSettingComponent : FilterSettingBaseComponent
    {
        /// <summary>
        /// Collapsible container whose Content area holds the table; its resizes set the table's
        /// width in BootExpanderOnResize.
        /// </summary>
        private Expander _bootExpander;
        
        private TableLayoutPanelWithSeparator _tableLayoutPanel;
        
        private Panel _separatorPanel;
        
        private TextBox _targetNndFilterLabelTextBox;
        private MaskedTextBox _targetNndFilterMaskedTextBox;
        private Button _resetTargetNndFilterButton;
        
        private TextBox _sourceNndFilterLabelTextBox;
        private MaskedTextBox _sourceNndFilterMaskedTextBox;
        private Button _resetSourceNndFilterButton;

        protected override void InitUI()
        {
            base.InitUI();
            
            SuspendLayout();
            
            _bootExpander = new Expander
            {
                Dock = DockStyle.Fill,
                Header = "Настройка загрузочного фильтра",
            };
            
            // Fills the 4-pixel column 1 across both rows between the label and value columns, and
            // the SizeWE cursor marks it as a horizontal drag handle.
            _separatorPanel = new Panel
            {
                Dock = DockStyle.Fill,
                Cursor = Cursors.SizeWE,
                Margin = new Padding(1,  0, 1, 0),
            };
            
            // The columns are label (50%), separator (4 px), value (50%) and a 21-px column sized
            // for the 20x20 reset buttons. Both rows are 21 px tall to fit those buttons.
            _tableLayoutPanel = new TableLayoutPanelWithSeparator
            {
                Anchor = AnchorStyles.Left | AnchorStyles.Top | AnchorStyles.Right,
                AutoSize = true,
                AutoSizeMode = AutoSizeMode.GrowAndShrink,
                ColumnCount = 4,
                ColumnStyles =
                {
                    new ColumnStyle(SizeType.Percent, 50F), 
                    new ColumnStyle(SizeType.Absolute, 4F), 
                    new ColumnStyle(SizeType.Percent, 50F), 
                    new ColumnStyle(SizeType.Absolute, 21F) 
                },
                FirstColumnMinWidth = 10f,
                RowCount = 2,
                RowStyles =
                {
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F) 
                },
                SecondColumnMinWidth = 10f,
            };
            
            _targetNndFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "SourceNndFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = "Целевой NND",
            };
            // Mask "&&" takes exactly two ASCII characters, and Overwrite mode replaces them in
            // place. Typing "3" over "XX" therefore leaves "3X", which the TextChanged handler
            // reads as 0x30.
            _targetNndFilterMaskedTextBox = new MaskedTextBox
            {
                AllowPromptAsInput = true, AsciiOnly = true, CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill, InsertKeyMode = InsertKeyMode.Overwrite,
                Name = "TargetNndFilterMaskedTextBox",
                Margin = new Padding(0), Mask = new string('&', 2),
                Padding = new Padding(0), TextAlign = HorizontalAlignment.Center, 
            };
            _resetTargetNndFilterButton = new Button
            {
                Margin = new Padding(0),
                Size = new Size(20, 20),
                Padding = new Padding(0),
                Text = "x",
                TextAlign = ContentAlignment.MiddleCenter,
            };

            _sourceNndFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "SourceNndFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = "Источник NND",
            };
            _sourceNndFilterMaskedTextBox = new MaskedTextBox
            {
                AllowPromptAsInput = true, AsciiOnly = true, CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill, InsertKeyMode = InsertKeyMode.Overwrite,
                Name = "SourceNndFilterMaskedTextBox",
                Margin = new Padding(0), Mask = new string('&', 2),
                Padding = new Padding(0), TextAlign = HorizontalAlignment.Center, 
            };
            _resetSourceNndFilterButton = new Button
            {
                Margin = new Padding(0),
                Size = new Size(20, 20),
                Padding = new Padding(0),
                Text = "x",
                TextAlign = ContentAlignment.MiddleCenter,
            };
            
            // Layout is suspended while the children are added, so the table lays out once in the
            // PerformLayout calls below rather than after every Add. The source row is row 0 and
            // the target row is row 1.
            _tableLayoutPanel.SuspendLayout();
            _tableLayoutPanel.Controls.Add(_separatorPanel, 1, 0);
            _tableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 0);
            _tableLayoutPanel.Controls.Add(_targetNndFilterLabelTextBox, 0, 1);
            _tableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 0);
            _tableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 0);
            _tableLayoutPanel.Controls.Add(_targetNndFilterMaskedTextBox, 2, 1);
            _tableLayoutPanel.Controls.Add(_resetTargetNndFilterButton, 3, 1);
            // Spanning both rows makes the separator one continuous strip between the two halves.
            _tableLayoutPanel.SetRowSpan(_separatorPanel, 2);

            _bootExpander.SuspendLayout();
            _bootExpander.Content.Controls.Add(_tableLayoutPanel);
            // The two-index Add places the expander in column 0, row 1 of this component's own
            // table-style control collection.
            Controls.Add(_bootExpander, 0, 1);
            
            // ResumeLayout(false) followed by PerformLayout gives each container one explicit
            // layout pass, innermost first. The table is sized before the expander, and the
            // expander before this component.
            _tableLayoutPanel.ResumeLayout(false);
            _tableLayoutPanel.PerformLayout();
            _bootExpander.ResumeLayout(false);
            _bootExpander.PerformLayout();
            
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Shows the current Filter. Filter must be a BootFilter here, or the casts throw
        /// InvalidCastException.
        /// </summary>
        protected override  void SetUI()
        {
            base.SetUI();
            
            SuspendLayout();
            _bootExpander.SuspendLayout();
            _tableLayoutPanel.SuspendLayout();
            
            // X2 gives exactly two uppercase hex digits to match the two-character mask, so 5
            // shows as "05" and 255 as "FF", while a disabled address shows "XX". Assigning Text
            // raises TextChanged, whose handler writes the same enabled state and value back into
            // the filter.
            _sourceNndFilterMaskedTextBox.Text = ((BootFilter)Filter).EnabledSourceNnd ? ((BootFilter)Filter).SourceNnd.ToString("X2") : "XX";
            _targetNndFilterMaskedTextBox.Text = ((BootFilter)Filter).EnabledTargetNnd ? ((BootFilter)Filter).TargetNnd.ToString("X2") : "XX";
            _resetSourceNndFilterButton.Enabled = _sourceNndFilterMaskedTextBox.Enabled = true;
            _resetTargetNndFilterButton.Enabled = _targetNndFilterMaskedTextBox.Enabled = true;
            
            _tableLayoutPanel.ResumeLayout();
            _bootExpander.ResumeLayout();
            ResumeLayout();
        }

        /// <summary>
        /// Clears both boxes to "XX" and disables them together with their reset buttons. The "XX"
        /// assignments also raise TextChanged: those handlers return early when Filter is null and
        /// otherwise switch both addresses off in it.
        /// </summary>
        protected override  void ResetUI()
        {
            base.ResetUI();
            
            SuspendLayout();
            _bootExpander.SuspendLayout();
            _tableLayoutPanel.SuspendLayout();
            
            _sourceNndFilterMaskedTextBox.Text = "XX";
            _targetNndFilterMaskedTextBox.Text = "XX";
            _resetSourceNndFilterButton.Enabled = _sourceNndFilterMaskedTextBox.Enabled = false;
            _resetTargetNndFilterButton.Enabled = _targetNndFilterMaskedTextBox.Enabled = false;
            
            _tableLayoutPanel.ResumeLayout();
            _bootExpander.ResumeLayout();
            ResumeLayout();
        }

        /// <summary>
        /// Must run after InitUI, because it subscribes to controls that InitUI creates. Both
        /// masked boxes share the base's KeyPress and LostFocus handlers.
        /// </summary>
        protected override void InitEvents()
        {
            base.InitEvents();
            
            _bootExpander.Resize += BootExpanderOnResize;
            _resetSourceNndFilterButton.Click += ResetSourceNndFilterButtonOnClick;
            _resetTargetNndFilterButton.Click += ResetTargetNndFilterButtonOnClick;
            _targetNndFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _sourceNndFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
           _targetNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
           _sourceNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
           _targetNndFilterMaskedTextBox.TextChanged += TargetNndFilterMaskedTextBoxOnTextChanged;
           _sourceNndFilterMaskedTextBox.TextChanged += SourceNndFilterMaskedTextBoxOnTextChanged;
        }

        private void BootExpanderOnResize(object sender, EventArgs e)
        {
            // AutoSize is turned off during the assignment so the width taken from the expander's
            // content area is applied. It is then turned back on so the panel keeps growing and
            // shrinking its height to its rows.
            _tableLayoutPanel.AutoSize = false;
            _tableLayoutPanel.Width = _bootExpander.Content.Width;
            _tableLayoutPanel.AutoSize = true;
        }
            
        private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e)
        {
            // Only the text is changed; the TextChanged handler turns the resulting "XX" into
            // EnabledSourceNnd = false.
            _sourceNndFilterMaskedTextBox.Text = "XX";
        }
            
        private void ResetTargetNndFilterButtonOnClick(object sender, EventArgs e)
        {
            _targetNndFilterMaskedTextBox.Text = "XX";
        }

        /// <summary>
        /// "XX" or an empty field switches target filtering off and keeps the last TargetNnd. Any
        /// other text enables it. A remaining 'X' becomes '0', so "3X" parses as 0x30. Text that
        /// is not hex switches it off.
        /// </summary>
        private new void TargetNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            // Before a filter is bound, text changes such as the "XX" written by ResetUI are
            // ignored.
            if (Filter == null) return;
            
            byte targetNnd;
            // The "XX" check must come before Replace, or "XX" would become "00" and enable
            // filtering on address 0. With HexNumber and the invariant culture, "1F" parses to 31,
            // while "GZ" fails and disables the address.
            if ((_targetNndFilterMaskedTextBox.Text != "XX") && (_targetNndFilterMaskedTextBox.Text != "") &&
                byte.TryParse(_targetNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out targetNnd))
            {
                ((BootFilter)Filter).EnabledTargetNnd = true;
                ((BootFilter)Filter).TargetNnd = targetNnd;
            }
            else
            {
                ((BootFilter)Filter).EnabledTargetNnd = false;
            }
        }

        private new void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            // Works like the target handler for the source box. "XX", empty or non-hex text sets
            // EnabledSourceNnd to false and leaves SourceNnd unchanged, while "A5" sets SourceNnd
            // to 0xA5 (165) and enables it.
            if (Filter == null) return;
            
            byte sourceNnd;
            if ((_sourceNndFilterMaskedTextBox.Text != "XX") && (_sourceNndFilterMaskedTextBox.Text != "") &&
                byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd))
            {
                ((BootFilter)Filter).EnabledSourceNnd = true;
                ((BootFilter)Filter).SourceNnd = sourceNnd;
            }
            else
            {
                ((BootFilter)Filter).EnabledSourceNnd = false;
            }
        }
    }
}
