/*
 * Edits the two optional byte fields of an application filter, the source NND and the command, in
 * two-character boxes shown as hex, with "XX" standing for a field that is switched off. SetUI
 * copies the filter into the boxes and ResetUI sets both to "XX" and disables them. Each box's
 * TextChanged handler parses the text back into the filter, so every write to Text, whether from
 * those methods or a reset button, passes through it.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters
{
    /// <summary>
    /// Whenever a filter is attached it must be an ApplicationFilter, because SetUI and both
    /// TextChanged handlers cast it and a cast of another filter type throws InvalidCastException.
    /// </summary>
    public class ApplicationFilterSettings : FilterSettings
    {
        private TextBox _sourceNndFilterLabelTextBox;
        private MaskedTextBox _sourceNndFilterMaskedTextBox;
        private Button _resetSourceNndFilterButton;
        private TextBox _commandFilterLabelTextBox;
        private MaskedTextBox _commandFilterMaskedTextBox;
        private Button _resetCommandFilterButton;

        public ApplicationFilterSettings()
        {
            InitializeComponent();
            InitEvents();
        }

        protected override void ResetUI()
        {
            SuspendLayout();
            TableLayoutPanel.SuspendLayout();
            
            base.ResetUI();
            
            // Writing "XX" fires the TextChanged handlers, which switch both fields off if a
            // filter is attached and otherwise stop at their null check.
            _sourceNndFilterMaskedTextBox.Text = _commandFilterMaskedTextBox.Text = "XX";
            _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled =
                _commandFilterMaskedTextBox.Enabled = _resetCommandFilterButton.Enabled = false;
            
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
            
            // X2 gives two uppercase hex digits, e.g. 10 becomes "0A", which the handler parses
            // back to the same byte, so this write leaves the filter unchanged.
            _sourceNndFilterMaskedTextBox.Text = ((ApplicationFilter) filter).EnabledSourceNnd ? ((ApplicationFilter) filter).SourceNnd.ToString("X2") : "XX";
            _commandFilterMaskedTextBox.Text = ((ApplicationFilter) filter).EnabledCommand ? ((ApplicationFilter) filter).Command.ToString("X2") : "XX";
            _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled =
                _commandFilterMaskedTextBox.Enabled = _resetCommandFilterButton.Enabled = true;
            
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
        
        private void InitEvents()
        {
            _sourceNndFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _commandFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;

            _sourceNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
            _commandFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;

            _sourceNndFilterMaskedTextBox.TextChanged += SourceNndFilterMaskedTextBoxOnTextChanged;
            _resetSourceNndFilterButton.Click += ResetSourceNndFilterButtonOnClick;
            _commandFilterMaskedTextBox.TextChanged += CommandFilterMaskedTextBoxOnTextChanged;
            _resetCommandFilterButton.Click += ResetCommandFilterButtonOnClick;
        }

        /// <summary>
        /// A parsed value sets Command and switches the field on, while "XX", an empty box or
        /// unparsable text only switches it off and leaves the last Command stored.
        /// </summary>
        private void CommandFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (filter == null) return;

            // Any partially filled value has its X characters read as zero, so "AX" stores 0xA0
            // and "XA" stores 0x0A. Characters outside hex switch the field off.
            byte command;
            if (_commandFilterMaskedTextBox.Text != "XX" && _commandFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_commandFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out command))
            {
                ((ApplicationFilter) filter).EnabledCommand = true;
                ((ApplicationFilter) filter).Command = command;
            }
            else
            {
                ((ApplicationFilter) filter).EnabledCommand = false;
            }
        }

        /// <summary>
        /// Clearing works through the text: "XX" makes the TextChanged handler switch the command
        /// field off.
        /// </summary>
        private void ResetCommandFilterButtonOnClick(object sender, EventArgs e)
        {
            _commandFilterMaskedTextBox.Text = "XX";
        }

        private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e)
        {
            _sourceNndFilterMaskedTextBox.Text = "XX";
        }

        /// <summary>
        /// Mirrors the command handler for the source NND, e.g. "3X" stores 0x30.
        /// </summary>
        private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (filter == null) return;

            byte sourceNnd;
            if (_sourceNndFilterMaskedTextBox.Text != "XX" && _sourceNndFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd))
            {
                ((ApplicationFilter) filter).EnabledSourceNnd = true;
                ((ApplicationFilter) filter).SourceNnd = sourceNnd;
            }
            else
            {
                ((ApplicationFilter) filter).EnabledSourceNnd = false;
            }
        }
        
        /// <summary>
        /// Each row holds a label, a 4-pixel separator, the value box and a 21-pixel reset column,
        /// and the two 50% columns share the rest of the width. The '&amp;' mask accepts two
        /// characters of any kind, so hex checking is left to the TextChanged handlers.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();

            TableLayoutPanel = new TableLayoutPanelWithSeparator();
            _sourceNndFilterLabelTextBox = new TextBox();
            _sourceNndFilterMaskedTextBox = new MaskedTextBox();
            _resetSourceNndFilterButton = new Button();
            _commandFilterLabelTextBox = new TextBox();
            _commandFilterMaskedTextBox = new MaskedTextBox();
            _resetCommandFilterButton = new Button();

            TableLayoutPanel.AutoSize = true;
            TableLayoutPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            TableLayoutPanel.ColumnCount = 4;
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 4F));
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.FirstColumnMinWidth = 10F;
            TableLayoutPanel.Margin = new Padding(0);
            TableLayoutPanel.MinimumSize = new System.Drawing.Size(50, 25);
            TableLayoutPanel.RowCount = 2;
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.SecondColumnMinWidth = 10F;
            TableLayoutPanel.SetSeparator(1);
            
            _sourceNndFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _sourceNndFilterLabelTextBox.Dock = DockStyle.Fill;
            _sourceNndFilterLabelTextBox.Margin = new Padding(0);
            _sourceNndFilterLabelTextBox.Name = "SourceNndFilterLabelTextBox";
            _sourceNndFilterLabelTextBox.ReadOnly = true;
            _sourceNndFilterLabelTextBox.Text = "Источник NND";

            _sourceNndFilterMaskedTextBox.AllowPromptAsInput = true;
            _sourceNndFilterMaskedTextBox.AsciiOnly = true;
            _sourceNndFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
            _sourceNndFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
            _sourceNndFilterMaskedTextBox.Dock = DockStyle.Fill;
            _sourceNndFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
            _sourceNndFilterMaskedTextBox.Margin = new Padding(0);
            _sourceNndFilterMaskedTextBox.Mask = new string('&', 2);
            _sourceNndFilterMaskedTextBox.Name = "SourceNndFilterMaskedTextBox";
            _sourceNndFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;

            _resetSourceNndFilterButton.Margin = new Padding(0);
            _resetSourceNndFilterButton.Name = "ResetSourceNndFilterButton";
            _resetSourceNndFilterButton.Padding = new Padding(0);
            _resetSourceNndFilterButton.Size = new System.Drawing.Size(20, 20);
            _resetSourceNndFilterButton.Text = "x";
            _resetSourceNndFilterButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            _commandFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _commandFilterLabelTextBox.Dock = DockStyle.Fill;
            _commandFilterLabelTextBox.Margin = new Padding(0);
            _commandFilterLabelTextBox.Name = "CommandFilterLabelTextBox";
            _commandFilterLabelTextBox.ReadOnly = true;
            _commandFilterLabelTextBox.Text = "Комманда";

            _commandFilterMaskedTextBox.AllowPromptAsInput = true;
            _commandFilterMaskedTextBox.AsciiOnly = true;
            _commandFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
            _commandFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
            _commandFilterMaskedTextBox.Dock = DockStyle.Fill;
            _commandFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
            _commandFilterMaskedTextBox.Margin = new Padding(0);
            _commandFilterMaskedTextBox.Mask = new string('&', 2);
            _commandFilterMaskedTextBox.Name = "CommandFilterMaskedTextBox";
            _commandFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;

            _resetCommandFilterButton.Margin = new Padding(0);
            _resetCommandFilterButton.Name = "ResetCommandFilterButton";
            _resetCommandFilterButton.Padding = new Padding(0);
            _resetCommandFilterButton.Size = new System.Drawing.Size(20, 20);
            _resetCommandFilterButton.Text = "x";
            _resetCommandFilterButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            TableLayoutPanel.SuspendLayout();

            TableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 0);
            TableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 0);
            TableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 0);
            TableLayoutPanel.Controls.Add(_commandFilterLabelTextBox, 0, 1);
            TableLayoutPanel.Controls.Add(_commandFilterMaskedTextBox, 2, 1);
            TableLayoutPanel.Controls.Add(_resetCommandFilterButton, 3, 1);
            TableLayoutPanel.Size = new System.Drawing.Size(200, 100);

            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            Controls.Add(TableLayoutPanel);
            DoubleBuffered = true;
            Name = "ApplicationFilterSettings";
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
