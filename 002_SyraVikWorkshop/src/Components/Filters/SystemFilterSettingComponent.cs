/*
 * Builds and drives an expandable panel for editing a SystemFilter's message type and source
 * criteria as two-character hex fields. InitUI creates the controls and InitEvents subscribes to
 * them, so InitUI must run first. SetUI copies the filter's values into the fields and enables
 * them, and ResetUI puts "XX" back and disables them. Edits flow the other way through the
 * TextChanged handlers, which write each parsed byte and its Enabled flag into the filter. Setting
 * Text in SetUI or ResetUI also raises TextChanged, so the same handlers run during those calls.
 */
using System;

using SyraVik.Workshop.Filters;

using static System.Windows.Forms.AutoSizeMode;
using static System.Windows.Forms.BorderStyle;
using static System.Drawing.ContentAlignment;
using static System.Windows.Forms.Cursors;
using static System.Windows.Forms.DockStyle;
using static System.Windows.Forms.InsertKeyMode;
using static System.Windows.Forms.MaskFormat;
using static System.Windows.Forms.SizeType;
using AnchorStyles = System.Windows.Forms.AnchorStyles;
using Panel = System.Windows.Forms.Panel;
using Padding = System.Windows.Forms.Padding;
using Button = System.Windows.Forms.Button;
using Control = System.Windows.Forms.Control;
using Size = System.Drawing.Size;
using TextBox = System.Windows.Forms.TextBox;


namespace SyraVik.Workshop.Components.Filters
{
    public class SystemFilterSettingComponent : FilterSettingBaseComponent
    {
        private Expander _systemExpander;
        private TableLayoutPanelWithSeparator _tableLayoutPanel;
        private Panel _separatorPanel;
        private TextBox _messageTypeFilterLabelTextBox;
        private System.Windows.Forms.MaskedTextBox _messageTypeFilterMaskedTextBox;
        private Button _resetMessageTypeFilterButton;
        private TextBox _sourceNndFilterLabelTextBox;
        private System.Windows.Forms.MaskedTextBox _sourceNndFilterMaskedTextBox;
        private Button _resetSourceNndFilterButton;

        protected override void InitUI()
        {
            base.InitUI();
            // Layout stays suspended while controls are created and added, then is resumed and
            // performed once at the end, so the table is measured a single time.
            SuspendLayout();
            _systemExpander = new Expander {Dock = Fill, Header = "Настройки системного фильтра"};
            _separatorPanel = new Panel {Dock = Fill, Cursor = SizeWE, Margin = new Padding(1, 0, 1, 0)};
            // Four columns hold the label at 50%, a 4-px separator, the field at 50% and a 21-px
            // reset-button column. The two rows are 21 px each, which fits the 20x20 buttons.
            _tableLayoutPanel = new TableLayoutPanelWithSeparator
            {
                Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right, AutoSize = true, AutoSizeMode = GrowAndShrink, ColumnCount = 4,
                ColumnStyles =
                {
                    new System.Windows.Forms.ColumnStyle(Percent, 50),
                    new System.Windows.Forms.ColumnStyle(Absolute, 4),
                    new System.Windows.Forms.ColumnStyle(Percent, 50),
                    new System.Windows.Forms.ColumnStyle(Absolute, 21)
                },
                FirstColumnMinWidth = 10, RowCount = 2,
                RowStyles =
                {
                    new System.Windows.Forms.RowStyle(Absolute, 21),
                    new System.Windows.Forms.RowStyle(Absolute, 21)
                },
                SecondColumnMinWidth = 10
            };
            _messageTypeFilterLabelTextBox = new TextBox
            {
                Dock = Fill,
                Name = "MessageTypeFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = "Тип сообщения"
            };
            // Mask "&&" takes exactly two ASCII characters; the text is read as hex only in the
            // TextChanged handler, which switches the criterion off for non-hex input.
            _messageTypeFilterMaskedTextBox = new System.Windows.Forms.MaskedTextBox
            {
                AllowPromptAsInput = true,
                AsciiOnly = true,
                CutCopyMaskFormat = ExcludePromptAndLiterals,
                Dock = Fill,
                InsertKeyMode = Overwrite,
                Name = "MessageTypeFilterMaskedTextBox",
                Margin = new Padding(0),
                Mask = new string('&', 2),
                Padding = new Padding(0),
                TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            };
            _resetMessageTypeFilterButton = new Button
            {
                Margin = new Padding(0),
                Size = new Size(20, 20),
                Padding = new Padding(0),
                Text = "x",
                TextAlign = MiddleCenter
            };
            _sourceNndFilterLabelTextBox = new TextBox
            {
                Dock = Fill,
                Name = "SourceNNDFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = "Источник сообщения"
            };
            // Same settings as the message type field, so both fields accept the same
            // two-character input and are parsed by the same rule.
            _sourceNndFilterMaskedTextBox = new System.Windows.Forms.MaskedTextBox
            {
                AllowPromptAsInput = true,
                AsciiOnly = true,
                CutCopyMaskFormat = ExcludePromptAndLiterals,
                Dock = Fill,
                InsertKeyMode = Overwrite,
                Name = "SourceNNDFilterMaskedTextBox",
                Margin = new Padding(0),
                Mask = new string('&', 2),
                Padding = new Padding(0),
                TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            };
            _resetSourceNndFilterButton = new Button
            {
                Margin = new Padding(0),
                Size = new Size(20, 20),
                Padding = new Padding(0),
                Text = "x",
                TextAlign = MiddleCenter
            };
            _tableLayoutPanel.SuspendLayout();
            // Column 1 holds only the separator panel; SetRowSpan below stretches it across both
            // rows.
            _tableLayoutPanel.Controls.Add(_separatorPanel, 1, 0);
            _tableLayoutPanel.Controls.Add(_messageTypeFilterLabelTextBox, 0, 0);
            _tableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 1);
            _tableLayoutPanel.Controls.Add(_messageTypeFilterMaskedTextBox, 2, 0);
            _tableLayoutPanel.Controls.Add(_resetMessageTypeFilterButton, 3, 0);
            _tableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 1);
            _tableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 1);
            _tableLayoutPanel.SetRowSpan(_separatorPanel, 2);
            _systemExpander.SuspendLayout();
            // The table goes into the expander's Content, and the expander goes into column 0, row
            // 1 of this component's own layout.
            _systemExpander.Content.Controls.Add(_tableLayoutPanel);
            Controls.Add(_systemExpander, 0, 1);
            // Containers resume from the innermost outward, and each PerformLayout applies the
            // layout skipped while it was suspended.
            _tableLayoutPanel.ResumeLayout(false);
            _tableLayoutPanel.PerformLayout();
            _systemExpander.ResumeLayout(false);
            _systemExpander.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        protected override void InitEvents()
        {
            base.InitEvents();
            // Resizing the expander re-fits the table's width. Both fields share one KeyPress
            // handler and one LostFocus handler.
            _systemExpander.Resize += SystemExpanderOnResize;
            _resetSourceNndFilterButton.Click += ResetSourceNndFilterButtonOnClick;
            _resetMessageTypeFilterButton.Click += ResetMessageTypeFilterButtonOnClick;
            _messageTypeFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _sourceNndFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _messageTypeFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
            _sourceNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
            // Each field's TextChanged handler writes its value straight into the filter as the
            // text changes.
            _messageTypeFilterMaskedTextBox.TextChanged += MessageTypeFilterMaskedTextBoxOnTextChanged;
            _sourceNndFilterMaskedTextBox.TextChanged += SourceNndFilterMaskedTextBoxOnTextChanged;
        }

        protected override void ResetUI()
        {
            base.ResetUI();
            SuspendLayout();
            _systemExpander.SuspendLayout();
            _tableLayoutPanel.SuspendLayout();
            // The chained assignment sets both fields to "XX". The resulting TextChanged switches
            // off both criteria of an attached filter, or does nothing when Filter is null.
            _sourceNndFilterMaskedTextBox.Text = _messageTypeFilterMaskedTextBox.Text = "XX";
            // SetUI enables these again.
            _resetSourceNndFilterButton.Enabled = _sourceNndFilterMaskedTextBox.Enabled = false;
            _messageTypeFilterMaskedTextBox.Enabled = _resetMessageTypeFilterButton.Enabled = false;
            _tableLayoutPanel.ResumeLayout();
            _systemExpander.ResumeLayout();
            ResumeLayout();
        }

        /// <summary>
        /// Requires Filter to be a non-null SystemFilter, because the casts and reads below have no
        /// null check.
        /// </summary>
        protected override void SetUI()
        {
            base.SetUI();
            SuspendLayout();
            _systemExpander.SuspendLayout();
            _tableLayoutPanel.SuspendLayout();

            // A disabled criterion shows "XX", and an enabled one shows two uppercase hex digits:
            // source 10 becomes "0A". Writing the text fires TextChanged, which parses "0A" back
            // to 10 and keeps the criterion on, so the round trip leaves the filter as it was.
            _sourceNndFilterMaskedTextBox.Text =
                ((SystemFilter)Filter).EnabledSourceNnd ? ((SystemFilter)Filter).SourceNnd.ToString("X2") : "XX";
            // The source handler above touches only source fields, so the message type values read
            // here are unaffected by it.
            _messageTypeFilterMaskedTextBox.Text =
                ((SystemFilter)Filter).EnabledMessageType ? ((SystemFilter)Filter).MessageType.ToString("X2") : "XX";
            _resetSourceNndFilterButton.Enabled = _sourceNndFilterMaskedTextBox.Enabled = true;
            _messageTypeFilterMaskedTextBox.Enabled = _resetMessageTypeFilterButton.Enabled = true;

            _tableLayoutPanel.ResumeLayout();
            _systemExpander.ResumeLayout();
            ResumeLayout();
        }

        private void SystemExpanderOnResize(object sender, EventArgs e)
        {
            // An auto-sized control takes its size from its contents, so AutoSize is turned off
            // while the width is set and then restored. An expander content 300 px wide gives a
            // 280-px table.
            _tableLayoutPanel.AutoSize = false;
            _tableLayoutPanel.Width = _systemExpander.Content.Width - 20;
            _tableLayoutPanel.AutoSize = true;
        }

        /// <summary>
        /// Each reset button only writes "XX"; the field's TextChanged handler then switches that
        /// criterion off in the filter.
        /// </summary>
        private void ResetMessageTypeFilterButtonOnClick(object sender, EventArgs e) { _messageTypeFilterMaskedTextBox.Text = "XX"; }

        private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e) { _sourceNndFilterMaskedTextBox.Text = "XX"; }

        /// <summary>
        /// Turns the field text into the filter's message type criterion; any text other than "XX"
        /// or empty that parses as hex switches it on.
        /// </summary>
        private void MessageTypeFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            // With no filter attached, text changes touch nothing; a Filter that is not a
            // SystemFilter would make the casts below throw.
            if (Filter == null) return;
            byte messageType;
            // 'X' is read as 0, so "1X" becomes 0x10 = 16. AllowHexSpecifier accepts hex digits
            // only, so "ZZ", a lowercase "1x" or any space fails and turns the criterion off.
            if (_messageTypeFilterMaskedTextBox.Text != "XX" && _messageTypeFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_messageTypeFilterMaskedTextBox.Text.Replace('X', '0'),
                    System.Globalization.NumberStyles.AllowHexSpecifier,
                    System.Globalization.CultureInfo.InvariantCulture, out messageType))
            {
                ((SystemFilter)Filter).EnabledMessageType = true;
                ((SystemFilter)Filter).MessageType = messageType;
            }
            else { ((SystemFilter)Filter).EnabledMessageType = false; }
        }

        /// <summary>
        /// Same rule as for message type: "XX", empty or non-hex text switches the source node
        /// criterion off, anything else is parsed as a hex byte with 'X' read as '0'.
        /// </summary>
        private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            byte sourceNnd;
            // "X5" becomes "05" and sets source 5. "GG" fails and only sets EnabledSourceNnd to
            // false, keeping the old SourceNnd value.
            if (_sourceNndFilterMaskedTextBox.Text != "XX" && _sourceNndFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'),
                    System.Globalization.NumberStyles.AllowHexSpecifier,
                    System.Globalization.CultureInfo.InvariantCulture, out sourceNnd))
            {
                ((SystemFilter)Filter).EnabledSourceNnd = true;
                ((SystemFilter)Filter).SourceNnd = sourceNnd;
            }
            else { ((SystemFilter)Filter).EnabledSourceNnd = false; }
        }
    }
}
