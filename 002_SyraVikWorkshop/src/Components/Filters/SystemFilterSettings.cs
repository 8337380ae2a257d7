/*
 * Edits a SystemFilter's message type and source criteria through two two-character hex fields
 * placed in TableLayoutPanel. The constructor builds the controls and then subscribes to their
 * events. SetUI fills the fields from filter and enables them, and ResetUI writes "XX" and
 * disables them. Each field's TextChanged handler writes its parsed byte and Enabled flag back
 * into filter, including when SetUI or ResetUI change the text.
 */
using System;
using System.Globalization;

using static System.Windows.Forms.AutoSizeMode;
using static System.Windows.Forms.BorderStyle;
using static System.Drawing.ContentAlignment;
using static System.Windows.Forms.DockStyle;
using static System.Windows.Forms.InsertKeyMode;
using static System.Windows.Forms.MaskFormat;
using static System.Windows.Forms.SizeType;

using AnchorStyles = System.Windows.Forms.AnchorStyles;
using Padding = System.Windows.Forms.Padding;
using Button = System.Windows.Forms.Button;
using Control = System.Windows.Forms.Control;
using Size = System.Drawing.Size;
using TextBox = System.Windows.Forms.TextBox;
using SystemFilter = SyraVik.Workshop.Filters.SystemFilter;


namespace SyraVik.Workshop.Components.Filters
{
    public class SystemFilterSettings : FilterSettings
    {
        public SystemFilterSettings()
        {
            // InitializeComponent must come first, because InitEvents subscribes to the controls
            // it creates.
            InitializeComponent();
            InitEvents();
        }

        protected override void ResetUI()
        {
            // This control and its table stay suspended through base.ResetUI and the field
            // changes, then are resumed without an immediate pass and laid out once.
            SuspendLayout();
            TableLayoutPanel.SuspendLayout();
            base.ResetUI();
            // Each "XX" raises TextChanged, which turns off the matching criterion when a filter
            // is attached.
            _messageTypeFilterMaskedTextBox.Text = "XX";
            _sourceNndFilterMaskedTextBox.Text = "XX";
            _messageTypeFilterMaskedTextBox.Enabled = _resetMessageTypeFilterButton.Enabled = false;
            _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = false;
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        protected override void SetUI()
        {
            SuspendLayout();
            TableLayoutPanel.SuspendLayout();
            base.SetUI();
            // Reads filter with no null check, so a SystemFilter must be attached. Enabled values
            // show as two uppercase hex digits (200 becomes "C8"), and the TextChanged this raises
            // parses them back unchanged.
            _messageTypeFilterMaskedTextBox.Text =
                ((SystemFilter)filter).EnabledMessageType ? ((SystemFilter)filter).MessageType.ToString("X2") : "XX";
            _sourceNndFilterMaskedTextBox.Text =
                ((SystemFilter)filter).EnabledSourceNnd ? ((SystemFilter)filter).SourceNnd.ToString("X2") : "XX";
            _messageTypeFilterMaskedTextBox.Enabled = _resetMessageTypeFilterButton.Enabled = true;
            _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = true;
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        private void InitEvents()
        {
            // Both fields share one KeyPress handler and one LostFocus handler.
            _messageTypeFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _sourceNndFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _messageTypeFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
            _sourceNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
            _messageTypeFilterMaskedTextBox.TextChanged += MessageTypeFilterMaskedTextBoxOnTextChanged;
            _resetMessageTypeFilterButton.Click += ResetMessageTypeFilterButtonOnClick;
            _sourceNndFilterMaskedTextBox.TextChanged += SourceNndFilterMaskedTextBoxOnTextChanged;
            _resetSourceNndFilterButton.Click += ResetSourceNndFilterButtonOnClick;
        }

        /// <summary>
        /// Any text other than "XX" or empty that parses as hex switches message type filtering on;
        /// a leftover 'X' counts as 0, so "1X" parses as 0x10.
        /// </summary>
        private void MessageTypeFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (filter == null) return;
            byte messageType;
            // HexNumber, unlike plain AllowHexSpecifier, also accepts leading and trailing white
            // space, so " 5" parses as 5.
            if (_messageTypeFilterMaskedTextBox.Text != "XX" && _messageTypeFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_messageTypeFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out messageType))
            {
                ((SystemFilter)filter).EnabledMessageType = true;
                ((SystemFilter)filter).MessageType = messageType;
            }
            else { ((SystemFilter)filter).EnabledMessageType = false; }
        }

        /// <summary>
        /// Reset buttons only write "XX"; the TextChanged handler then clears the criterion.
        /// </summary>
        private void ResetMessageTypeFilterButtonOnClick(object sender, EventArgs e) { _messageTypeFilterMaskedTextBox.Text = "XX"; }

        private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e) { _sourceNndFilterMaskedTextBox.Text = "XX"; }

        /// <summary>
        /// Uses the same rule as message type: "X5" is read as 0x05, while non-hex text only clears
        /// EnabledSourceNnd and keeps the previous SourceNnd.
        /// </summary>
        private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (filter == null) return;
            byte sourceNnd;
            if (_sourceNndFilterMaskedTextBox.Text != "XX" && _sourceNndFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd))
            {
                ((SystemFilter)filter).EnabledSourceNnd = true;
                ((SystemFilter)filter).SourceNnd = sourceNnd;
            }
            else { ((SystemFilter)filter).EnabledSourceNnd = false; }
        }

        #region UI

        private TextBox _messageTypeFilterLabelTextBox;
        private System.Windows.Forms.MaskedTextBox _messageTypeFilterMaskedTextBox;
        private Button _resetMessageTypeFilterButton;
        private TextBox _sourceNndFilterLabelTextBox;
        private System.Windows.Forms.MaskedTextBox _sourceNndFilterMaskedTextBox;
        private Button _resetSourceNndFilterButton;

        /// <summary>
        /// Sets up a 4-column, 2-row table with the label, a 4-px column 1 passed to SetSeparator,
        /// the field, and a 21-px button column. The 21-px rows hold the 20x20 buttons, and
        /// DoubleBuffered paints off-screen first to cut flicker.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();
            TableLayoutPanel = new TableLayoutPanelWithSeparator();
            _messageTypeFilterLabelTextBox = new TextBox();
            _messageTypeFilterMaskedTextBox = new System.Windows.Forms.MaskedTextBox();
            _resetMessageTypeFilterButton = new Button();
            _sourceNndFilterLabelTextBox = new TextBox();
            _sourceNndFilterMaskedTextBox = new System.Windows.Forms.MaskedTextBox();
            _resetSourceNndFilterButton = new Button();
            TableLayoutPanel.AutoSize = true;
            TableLayoutPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            TableLayoutPanel.ColumnCount = 4;
            TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(Percent, 50));
            TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(Absolute, 4));
            TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(Percent, 50));
            TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(Absolute, 21));
            TableLayoutPanel.FirstColumnMinWidth = 10;
            TableLayoutPanel.Margin = new Padding(0);
            TableLayoutPanel.MinimumSize = new Size(50, 25);
            TableLayoutPanel.RowCount = 2;
            TableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(Absolute, 21));
            TableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(Absolute, 21));
            TableLayoutPanel.SecondColumnMinWidth = 10;
            TableLayoutPanel.SetSeparator(1);
            _messageTypeFilterLabelTextBox.BorderStyle = FixedSingle;
            _messageTypeFilterLabelTextBox.Dock = Fill;
            _messageTypeFilterLabelTextBox.Margin = new Padding(0);
            _messageTypeFilterLabelTextBox.Name = "MessageTypeFilterLabelTextBox";
            _messageTypeFilterLabelTextBox.ReadOnly = true;
            _messageTypeFilterLabelTextBox.Text = "Тип сообщения";
            _messageTypeFilterMaskedTextBox.AllowPromptAsInput = true;
            _messageTypeFilterMaskedTextBox.AsciiOnly = true;
            _messageTypeFilterMaskedTextBox.BorderStyle = FixedSingle;
            _messageTypeFilterMaskedTextBox.CutCopyMaskFormat = ExcludePromptAndLiterals;
            _messageTypeFilterMaskedTextBox.Dock = Fill;
            _messageTypeFilterMaskedTextBox.InsertKeyMode = Overwrite;
            _messageTypeFilterMaskedTextBox.Margin = new Padding(0);
            _messageTypeFilterMaskedTextBox.Mask = new string('&', 2);
            _messageTypeFilterMaskedTextBox.Name = "MessageTypeFilterMaskedTextBox";
            _messageTypeFilterMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            _resetMessageTypeFilterButton.Margin = new Padding(0);
            _resetMessageTypeFilterButton.Name = "ResetMessageTypeFilterButton";
            _resetMessageTypeFilterButton.Padding = new Padding(0);
            _resetMessageTypeFilterButton.Size = new Size(20, 20);
            _resetMessageTypeFilterButton.Text = "x";
            _resetMessageTypeFilterButton.TextAlign = MiddleCenter;
            _sourceNndFilterLabelTextBox.BorderStyle = FixedSingle;
            _sourceNndFilterLabelTextBox.Dock = Fill;
            _sourceNndFilterLabelTextBox.Margin = new Padding(0);
            _sourceNndFilterLabelTextBox.Name = "SourceNndFilterLabelTextBox";
            _sourceNndFilterLabelTextBox.ReadOnly = true;
            _sourceNndFilterLabelTextBox.Text = "Источник NND";
            _sourceNndFilterMaskedTextBox.AllowPromptAsInput = true;
            _sourceNndFilterMaskedTextBox.AsciiOnly = true;
            _sourceNndFilterMaskedTextBox.BorderStyle = FixedSingle;
            _sourceNndFilterMaskedTextBox.CutCopyMaskFormat = ExcludePromptAndLiterals;
            _sourceNndFilterMaskedTextBox.Dock = Fill;
            _sourceNndFilterMaskedTextBox.InsertKeyMode = Overwrite;
            _sourceNndFilterMaskedTextBox.Margin = new Padding(0);
            _sourceNndFilterMaskedTextBox.Mask = new string('&', 2);
            _sourceNndFilterMaskedTextBox.Name = "SourceNndFilterMaskedTextBox";
            _sourceNndFilterMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            _resetSourceNndFilterButton.Margin = new Padding(0);
            _resetSourceNndFilterButton.Name = "ResetSourceNndFilterButton";
            _resetSourceNndFilterButton.Padding = new Padding(0);
            _resetSourceNndFilterButton.Size = new Size(20, 20);
            _resetSourceNndFilterButton.Text = "x";
            _resetSourceNndFilterButton.TextAlign = MiddleCenter;
            TableLayoutPanel.SuspendLayout();
            TableLayoutPanel.Controls.Add(_messageTypeFilterLabelTextBox, 0, 0);
            TableLayoutPanel.Controls.Add(_messageTypeFilterMaskedTextBox, 2, 0);
            TableLayoutPanel.Controls.Add(_resetMessageTypeFilterButton, 3, 0);
            TableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 1);
            TableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 1);
            TableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 1);
            TableLayoutPanel.Size = new Size(200, 100);
            AutoSize = true;
            AutoSizeMode = GrowAndShrink;
            Controls.Add(TableLayoutPanel);
            DoubleBuffered = true;
            Name = "SystemFilterSettings";
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion
    }
}
