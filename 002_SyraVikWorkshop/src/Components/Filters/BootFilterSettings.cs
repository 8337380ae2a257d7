/*
 * Lays out a two-row editor for a BootFilter's source and target NND values directly in a table,
 * with no expander. The constructor builds the controls and then wires their events. SetUI and
 * ResetUI, overrides of the base's hooks, either push the bound filter into the masked boxes or
 * clear and disable them. Each box's TextChanged handler parses its two hex characters back into
 * the filter field, which must be a BootFilter whenever it is non-null.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters
{
    public class BootFilterSettings : FilterSettings
    {
        private System.Windows.Forms.TextBox _targetNndFilterLabelTextBox;
        private System.Windows.Forms.MaskedTextBox _targetNndFilterMaskedTextBox;
        private System.Windows.Forms.Button _resetTargetNndFilterButton;
        
        private System.Windows.Forms.TextBox _sourceNndFilterLabelTextBox;
        private System.Windows.Forms.MaskedTextBox _sourceNndFilterMaskedTextBox;
        private System.Windows.Forms.Button _resetSourceNndFilterButton;

        public BootFilterSettings()
        {
            // InitializeComponent must run first, because InitEvents subscribes to the controls it
            // creates and would throw NullReferenceException on null fields.
            InitializeComponent();
            InitEvents();
        }

        protected override void ResetUI()
        {
            // Layout is suspended before base.ResetUI, so the base's changes and the ones below
            // are applied in one layout pass at the end.
            SuspendLayout();
            TableLayoutPanel.SuspendLayout();
            
            base.ResetUI();
            
            _sourceNndFilterMaskedTextBox.Text = "XX";
            _targetNndFilterMaskedTextBox.Text = "XX";
            _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = false;
            _targetNndFilterMaskedTextBox.Enabled = _resetTargetNndFilterButton.Enabled = false;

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
            
            // X2 pads to two uppercase hex digits, so 10 shows as "0A". The assignment raises
            // TextChanged, which writes the same value and enabled state back into the filter.
            _sourceNndFilterMaskedTextBox.Text = ((BootFilter)filter).EnabledSourceNnd ? ((BootFilter)filter).SourceNnd.ToString("X2") : "XX";
            _targetNndFilterMaskedTextBox.Text = ((BootFilter)filter).EnabledTargetNnd ? ((BootFilter)filter).TargetNnd.ToString("X2") : "XX";
            _sourceNndFilterMaskedTextBox.Enabled = _resetSourceNndFilterButton.Enabled = true;
            _targetNndFilterMaskedTextBox.Enabled = _resetTargetNndFilterButton.Enabled = true;
            
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        private void InitEvents()
        {
            // The shared KeyPress and LostFocus handlers come from the base class, and both boxes
            // use them.
            _sourceNndFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _targetNndFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;

            _sourceNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
            _targetNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
            
            _sourceNndFilterMaskedTextBox.TextChanged += SourceNndFilterMaskedTextBoxOnTextChanged;
            _resetSourceNndFilterButton.Click += ResetSourceNndFilterButtonOnClick;
            
            _targetNndFilterMaskedTextBox.TextChanged += TargetNndFilterMaskedTextBoxOnTextChanged;
            _resetTargetNndFilterButton.Click += ResetTargetNndFilterButtonOnClick;
        }

        private void ResetTargetNndFilterButtonOnClick(object sender, EventArgs e)
        {
            _targetNndFilterMaskedTextBox.Text = "XX";
        }

        private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e)
        {
            _sourceNndFilterMaskedTextBox.Text = "XX";
        }

        /// <summary>
        /// "XX" or empty switches the source address off. Otherwise a leftover 'X' counts as '0',
        /// so "X5" becomes 0x05. Text that is not hex switches it off too.
        /// </summary>
        private new void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            // With no bound filter, a text change only updates the box.
            if (filter == null) return;
            
            byte sourceNnd;
            if ((_sourceNndFilterMaskedTextBox.Text != "XX") && (_sourceNndFilterMaskedTextBox.Text != "") &&
                byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd))
            {
                ((BootFilter)filter).EnabledSourceNnd = true;
                ((BootFilter)filter).SourceNnd = sourceNnd;
            }
            else
            {
                ((BootFilter)filter).EnabledSourceNnd = false;
            }
        }

        private new void TargetNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (filter == null) return;
            
            byte targetNnd;
            // Checking for "XX" before Replace keeps it from parsing as 0x00. "C4" yields 196 and
            // enables the target address, while non-hex text disables it and leaves TargetNnd as
            // it was.
            if ((_targetNndFilterMaskedTextBox.Text != "XX") && (_targetNndFilterMaskedTextBox.Text != "") &&
                byte.TryParse(_targetNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out targetNnd))
            {
                ((BootFilter)filter).EnabledTargetNnd = true;
                ((BootFilter)filter).TargetNnd = targetNnd;
            }
            else
            {
                ((BootFilter)filter).EnabledTargetNnd = false;
            }
        }

        /// <summary>
        /// Builds the same 50%/4px/50%/21px grid as the expander-based component. The grid is
        /// assigned to the base's TableLayoutPanel property before the controls are added through
        /// that property. This control then auto-sizes to the table, growing and shrinking with it.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();

            var table = new TableLayoutPanelWithSeparator
            {
                AutoSize = true,
                Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right,
                ColumnCount = 4,
                ColumnStyles =
                {
                    new ColumnStyle(SizeType.Percent, 50F),
                    new ColumnStyle(SizeType.Absolute, 4F),
                    new ColumnStyle(SizeType.Percent, 50F),
                    new ColumnStyle(SizeType.Absolute, 21F)
                },
                FirstColumnMinWidth = 10f,
                Margin = new Padding(0),
                MinimumSize = new Size(50, 25),
                RowCount = 2,
                RowStyles =
                {
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F)
                },
                SecondColumnMinWidth = 10f,
            };
            table.SetSeparator(1);
            TableLayoutPanel = table;

            _targetNndFilterLabelTextBox = new System.Windows.Forms.TextBox
            {
                BorderStyle = BorderStyle.FixedSingle,
                Dock = DockStyle.Fill,
                Margin = new Padding(0),
                Name = "TargetNndFilterLabelTextBox",
                ReadOnly = true,
                Text = "Целевой NND",
            };
            _targetNndFilterMaskedTextBox = new System.Windows.Forms.MaskedTextBox
            {
                AllowPromptAsInput = true, AsciiOnly = true, BorderStyle = BorderStyle.FixedSingle,
                CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill, InsertKeyMode = InsertKeyMode.Overwrite,
                Margin = new Padding(0), Mask = new string('&', 2),
                Name = "TargetNndFilterMaskedTextBox",
                TextAlign = HorizontalAlignment.Center,
            };
            _resetTargetNndFilterButton = new System.Windows.Forms.Button
            {
                Margin = new Padding(0),
                Name = "ResetTargetNndFilterButton",
                Padding = new Padding(0),
                Size = new Size(20, 20),
                Text = "x",
                TextAlign = ContentAlignment.MiddleCenter,
            };

            _sourceNndFilterLabelTextBox = new System.Windows.Forms.TextBox
            {
                BorderStyle = BorderStyle.FixedSingle,
                Dock = DockStyle.Fill,
                Margin = new Padding(0),
                Name = "SourceNndFilterLabelTextBox",
                ReadOnly = true,
                Text = "Источник NND",
            };
            _sourceNndFilterMaskedTextBox = new System.Windows.Forms.MaskedTextBox
            {
                AllowPromptAsInput = true, AsciiOnly = true, BorderStyle = BorderStyle.FixedSingle,
                CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill, InsertKeyMode = InsertKeyMode.Overwrite,
                Margin = new Padding(0), Mask = new string('&', 2),
                Name = "SourceNndFilterMaskedTextBox",
                TextAlign = HorizontalAlignment.Center,
            };
            _resetSourceNndFilterButton = new System.Windows.Forms.Button
            {
                Margin = new Padding(0),
                Name = "ResetSourceNndFilterButton",
                Padding = new Padding(0),
                Size = new Size(20, 20),
                Text = "x",
                TextAlign = ContentAlignment.MiddleCenter,
            };

            TableLayoutPanel.SuspendLayout();
            TableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 0);
            TableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 0);
            TableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 0);
            TableLayoutPanel.Controls.Add(_targetNndFilterLabelTextBox, 0, 1);
            TableLayoutPanel.Controls.Add(_targetNndFilterMaskedTextBox, 2, 1);
            TableLayoutPanel.Controls.Add(_resetTargetNndFilterButton, 3, 1);
            TableLayoutPanel.Size = new Size(200, 100);

            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            Controls.Add(TableLayoutPanel);
            DoubleBuffered = true;
            Name = "BootFilterSettings";

            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
