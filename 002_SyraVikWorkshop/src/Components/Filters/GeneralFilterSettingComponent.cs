/*
 * Builds an editor panel for a GeneralFilter with an address part (8 hex digits) and a data part
 * (16 hex digits), each with its own enable checkbox, a template field, a value field and reset
 * buttons. The base class drives the lifecycle: InitUI creates and places the controls, InitEvents
 * wires the handlers, ResetUI loads default text, and SetUI copies the current Filter into the
 * controls. Edits flow back the other way: each TextChanged or CheckedChanged handler parses the
 * control text and writes it straight into the shared Filter object. Every handler casts Filter to
 * GeneralFilter, so Filter must be a GeneralFilter or null.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;
using CommonInfrastructure.Common.Helpers;

namespace SyraVik.Workshop.Components.Filters
{
    /// <summary>
    /// Concrete filter editor. Because every control is created in InitUI, InitUI must run before
    /// InitEvents, ResetUI or SetUI touch the fields.
    /// </summary>
    public sealed class GeneralFilterSettingComponent : FilterSettingBaseComponent
    {
        /// <summary>
        /// Container for the whole editor; its resize drives the table width.
        /// </summary>
        private Expander _generalExpander;
        private TableLayoutPanelWithSeparator _tableLayoutPanel;
        /// <summary>
        /// Spans all six rows of column 1 between the labels and the editors.
        /// </summary>
        private Panel _separatorPanel;

        /// <summary>
        /// Each label is a read-only TextBox, not a Label, and sits in column 0 of its row.
        /// </summary>
        private TextBox _addressFilterLabelTextBox;
        private CheckBox _enabledAddressFilterCheckBox;

        private TextBox _addressTemplateFilterLabelTextBox;
        /// <summary>
        /// Address masks have 8 edit positions (4 pairs), matching the "X8" text SetUI writes.
        /// </summary>
        private MaskedTextBox _addressTemplateFilterMaskedTextBox;
        private Button _resetAddressTemplateFilterButton;

        private TextBox _addressValueFilterLabelTextBox;
        private MaskedTextBox _addressValueFilterMaskedTextBox;
        private Button _resetAddressValueFilterButton;

        private TextBox _dataFilterLabelTextBox;
        private CheckBox _enabledDataFilterCheckBox;

        private TextBox _dataTemplateFilterLabelTextBox;
        /// <summary>
        /// Data masks have 16 edit positions (8 pairs), matching the "X16" text SetUI writes.
        /// </summary>
        private MaskedTextBox _dataTemplateFilterMaskedTextBox;
        private Button _resetDataTemplateFilterButton;

        private TextBox _dataValueFilterLabelTextBox;
        private MaskedTextBox _dataValueFilterMaskedTextBox;
        private Button _resetDataValueFilterButton;

        #region Methods

        /// <summary>
        /// Creates all controls, places them in a 4-column by 6-row grid and adds the result to the
        /// base layout, with layout suspended throughout so the grid is arranged once at the end.
        /// </summary>
        protected override void InitUI()
        {
            base.InitUI();

            SuspendLayout();

            // Base setup runs first; this expander is later added to the base Controls at column
            // 0, row 1.
            _generalExpander = new Expander
            {
                Dock = DockStyle.Fill,
                Header = "Настройки общего фильтра"
            };
            _separatorPanel = new Panel
                {
                    Dock = DockStyle.Fill,
                    Cursor = Cursors.SizeWE,
                    Margin = new Padding(1, 0, 1, 0)
                };
            // Columns are: labels (50%), a 4 px separator, editors (50%), and a 21 px column for
            // the 20 px reset buttons. All six rows are a fixed 21 px. AutoSize is off, so the
            // width is set by hand in GeneralExpanderOnResize.
            _tableLayoutPanel = new TableLayoutPanelWithSeparator
            {
                Anchor = (AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right,
                AutoSize = false,
                AutoSizeMode = AutoSizeMode.GrowAndShrink,
                ColumnCount = 4,
                ColumnStyles =
                {
                    new ColumnStyle(SizeType.Percent, 50F),
                    new ColumnStyle(SizeType.Absolute, 4F),
                    new ColumnStyle(SizeType.Percent, 50F),
                    new ColumnStyle(SizeType.Absolute, 21F)
                },
                FirstColumnMinWidth = 10F,
                RowCount = 6,
                RowStyles =
                {
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F)
                },
                SecondColumnMinWidth = 10F
            };

            _addressFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "AddressFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = @"Использовать адрес"
            };
            // The checkbox starts unchecked, and the masked boxes below start disabled, so a new
            // panel matches a disabled filter until SetUI runs.
            _enabledAddressFilterCheckBox = new CheckBox
            {
                Dock = DockStyle.Fill,
                Name = "EnabledAddressFilterCheckBox",
                Margin = new Padding(0),
                Padding = new Padding(0)
            };

            _addressTemplateFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "AddressTemplateFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = @"Шаблон"
            };
            // '&' in the mask is a required character position, and the spaces are literals. With
            // AsciiOnly any ASCII character is accepted by the mask itself, so hex checking relies
            // on the shared KeyPress handler wired in InitEvents. Copy and cut drop prompts and
            // literals, so copying yields only the typed digits.
            _addressTemplateFilterMaskedTextBox = new MaskedTextBox
            {
                AllowPromptAsInput = true,
                AsciiOnly = true,
                CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill,
                Enabled = false,
                InsertKeyMode = InsertKeyMode.Overwrite,
                Name = "AddressTemplateFilterMaskedTextBox",
                Mask = @"&& && && &&",
                Margin = new Padding(0),
                Padding = new Padding(0),
                TextAlign = HorizontalAlignment.Center
            };
            // Reset buttons have no Dock, so the fixed 20x20 size keeps them inside the 21 px
            // cells.
            _resetAddressTemplateFilterButton = new Button
            {
                Margin = new Padding(0),
                Size = new Size(20, 20),
                Padding = new Padding(0),
                Text = @"x",
                TextAlign = ContentAlignment.MiddleCenter
            };

            _addressValueFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "AddressValueFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = @"Значение"
            };
            _addressValueFilterMaskedTextBox = new MaskedTextBox
            {
                AllowPromptAsInput = true,
                AsciiOnly = true,
                CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill,
                Enabled = false,
                InsertKeyMode = InsertKeyMode.Overwrite,
                Name = "AddressValueFilterTextBox",
                Mask = @"&& && && &&",
                Margin = new Padding(0),
                Padding = new Padding(0),
                TextAlign = HorizontalAlignment.Center
            };
            _resetAddressValueFilterButton = new Button
            {
                Margin = new Padding(0),
                Size = new Size(20, 20),
                Padding = new Padding(0),
                Text = @"x",
                TextAlign = ContentAlignment.MiddleCenter
            };

            _dataFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "DataFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = @"Использовать данные"
            };
            _enabledDataFilterCheckBox = new CheckBox
            {
                Dock = DockStyle.Fill,
                Name = "EnabledDataFilterCheckBox",
                Margin = new Padding(0),
                Padding = new Padding(0)
            };

            _dataTemplateFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "DataTemplateFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = @"Шаблон"
            };
            // The same setup as the address boxes, but with eight digit pairs, so the value can
            // hold a full 64-bit number.
            _dataTemplateFilterMaskedTextBox = new MaskedTextBox
            {
                AllowPromptAsInput = true,
                AsciiOnly = true,
                CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill,
                Enabled = false,
                InsertKeyMode = InsertKeyMode.Overwrite,
                Name = "DataTemplateFilterTextBox",
                Mask = @"&& && && && && && && &&",
                Margin = new Padding(0),
                Padding = new Padding(0),
                TextAlign = HorizontalAlignment.Center
            };
            _resetDataTemplateFilterButton = new Button
            {
                Margin = new Padding(0),
                Size = new Size(20, 20),
                Padding = new Padding(0),
                Text = @"x",
                TextAlign = ContentAlignment.MiddleCenter
            };

            _dataValueFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "DataValueFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = @"Значение"
            };
            _dataValueFilterMaskedTextBox = new MaskedTextBox
            {
                AllowPromptAsInput = true,
                AsciiOnly = true,
                CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill,
                Enabled = false,
                InsertKeyMode = InsertKeyMode.Overwrite,
                Name = "DataValueFilterTextBox",
                Mask = @"&& && && && && && && &&",
                Margin = new Padding(0),
                Padding = new Padding(0),
                TextAlign = HorizontalAlignment.Center
            };
            _resetDataValueFilterButton = new Button
            {
                Margin = new Padding(0),
                Size = new Size(20, 20),
                Padding = new Padding(0),
                Text = @"x",
                TextAlign = ContentAlignment.MiddleCenter
            };

            // Table layout is paused while the sixteen controls are added, so it is not recomputed
            // on each Add.
            _tableLayoutPanel.SuspendLayout();

            // Add(control, column, row): column 0 holds the six labels, column 2 the checkboxes
            // and masked boxes, and column 3 the reset buttons. Rows 0 and 3 (the checkboxes) have
            // no button.
            _tableLayoutPanel.Controls.Add(_separatorPanel, 1, 0);
            _tableLayoutPanel.Controls.Add(_addressFilterLabelTextBox, 0, 0);
            _tableLayoutPanel.Controls.Add(_addressTemplateFilterLabelTextBox, 0, 1);
            _tableLayoutPanel.Controls.Add(_addressValueFilterLabelTextBox, 0, 2);
            _tableLayoutPanel.Controls.Add(_dataFilterLabelTextBox, 0, 3);
            _tableLayoutPanel.Controls.Add(_dataTemplateFilterLabelTextBox, 0, 4);
            _tableLayoutPanel.Controls.Add(_dataValueFilterLabelTextBox, 0, 5);

            _tableLayoutPanel.Controls.Add(_enabledAddressFilterCheckBox, 2, 0);
            _tableLayoutPanel.Controls.Add(_addressTemplateFilterMaskedTextBox, 2, 1);
            _tableLayoutPanel.Controls.Add(_resetAddressTemplateFilterButton, 3, 1);
            _tableLayoutPanel.Controls.Add(_addressValueFilterMaskedTextBox, 2, 2);
            _tableLayoutPanel.Controls.Add(_resetAddressValueFilterButton, 3, 2);
            _tableLayoutPanel.Controls.Add(_enabledDataFilterCheckBox, 2, 3);
            _tableLayoutPanel.Controls.Add(_dataTemplateFilterMaskedTextBox, 2, 4);
            _tableLayoutPanel.Controls.Add(_resetDataTemplateFilterButton, 3, 4);
            _tableLayoutPanel.Controls.Add(_dataValueFilterMaskedTextBox, 2, 5);
            _tableLayoutPanel.Controls.Add(_resetDataValueFilterButton, 3, 5);

            // Without the span the separator would cover only row 0.
            _tableLayoutPanel.SetRowSpan(_separatorPanel, 6);

            _generalExpander.SuspendLayout();
            // The table goes into the expander's Content panel, whose width
            // GeneralExpanderOnResize later reads.
            _generalExpander.Content.Controls.Add(_tableLayoutPanel);
            Controls.Add(_generalExpander, 0, 1);

            // Resumes from the inner table outward, each followed by PerformLayout, so every
            // parent lays out after its child has its final size.
            _tableLayoutPanel.ResumeLayout(false);
            _tableLayoutPanel.PerformLayout();
            _generalExpander.ResumeLayout(false);
            _generalExpander.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
        /// <summary>
        /// Wires handlers after base.InitEvents. None of the TextChanged or CheckedChanged handlers
        /// needs Filter to be set, because each returns early when it is null.
        /// </summary>
        protected override void InitEvents()
        {
            base.InitEvents();
            _generalExpander.Resize += GeneralExpanderOnResize;
            _resetAddressTemplateFilterButton.Click += ResetAddressTemplateFilterButtonOnClick;
            _resetAddressValueFilterButton.Click += ResetAddressValueFilterButtonOnClick;
            _resetDataTemplateFilterButton.Click += ResetDataTemplateFilterButtonOnClick;
            _resetDataValueFilterButton.Click += ResetDataValueFilterButtonOnClick;
            _enabledAddressFilterCheckBox.CheckedChanged += EnabledAddressFilterCheckBoxOnCheckedChanged;
            _enabledDataFilterCheckBox.CheckedChanged += EnabledDataFilterCheckBoxOnCheckedChanged;

            // One shared KeyPress handler serves all four masked boxes.
            _addressTemplateFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _addressValueFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _dataTemplateFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;
            _dataValueFilterMaskedTextBox.KeyPress += MaskedTextBoxKeyPress;

            // These handlers keep the Filter in step with every text change, including changes
            // made in code by ResetUI, SetUI and the reset buttons.
            _addressTemplateFilterMaskedTextBox.TextChanged += AddressTemplateFilterMaskedTextBoxOnTextChanged;
            _addressValueFilterMaskedTextBox.TextChanged += AddressValueFilterMaskedTextBoxOnTextChanged;
            _dataTemplateFilterMaskedTextBox.TextChanged += DataTemplateFilterMaskedTextBoxOnTextChanged;
            _dataValueFilterMaskedTextBox.TextChanged += DataValueFilterMaskedTextBoxOnTextChanged;
        }
        /// <summary>
        /// Puts default text in the four boxes and disables the editors and reset buttons. The
        /// checkboxes are left as they are. Setting Text raises TextChanged, so if Filter is
        /// already set its template and value fields are overwritten with these defaults too.
        /// </summary>
        protected override void ResetUI()
        {
            base.ResetUI();
            SuspendLayout();
            _generalExpander.SuspendLayout();
            _tableLayoutPanel.SuspendLayout();

            // The defaults are an all-F template and an all-zero value, in both widths: 8 digits
            // for the address, 16 for the data.
            _addressTemplateFilterMaskedTextBox.Text = @"FFFFFFFF";
            _addressValueFilterMaskedTextBox.Text = @"00000000";
            _dataTemplateFilterMaskedTextBox.Text = @"FFFFFFFFFFFFFFFF";
            _dataValueFilterMaskedTextBox.Text = @"0000000000000000";

            _resetAddressTemplateFilterButton.Enabled = false;
            _resetAddressValueFilterButton.Enabled = false;
            _resetDataTemplateFilterButton.Enabled = false;
            _resetDataValueFilterButton.Enabled = false;
            _addressTemplateFilterMaskedTextBox.Enabled = false;
            _addressValueFilterMaskedTextBox.Enabled = false;
            _dataTemplateFilterMaskedTextBox.Enabled = false;
            _dataValueFilterMaskedTextBox.Enabled = false;

            _tableLayoutPanel.ResumeLayout();
            _generalExpander.ResumeLayout();
            ResumeLayout();
        }
        /// <summary>
        /// Copies the current Filter into the controls. Text is written first and the enable flags
        /// last, so the CheckedChanged handlers that may fire read the text that was just loaded.
        /// </summary>
        protected override void SetUI()
        {
            base.SetUI();
            SuspendLayout();
            _generalExpander.SuspendLayout();
            _tableLayoutPanel.SuspendLayout();

            // "X8" gives exactly 8 uppercase hex digits, filling every address mask position. For
            // example, 0x1A2B becomes "00001A2B", shown as "00 00 1A 2B".
            _addressTemplateFilterMaskedTextBox.Text = ((GeneralFilter)Filter).TemplateAddress.ToString("X8");
            _addressValueFilterMaskedTextBox.Text = ((GeneralFilter)Filter).ValueAddress.ToString("X8");
            // The data value goes through ReversBySegments(2) for display. The data parse handlers
            // apply the same call before converting, so the display and the parse use one
            // transform.
            _dataTemplateFilterMaskedTextBox.Text = ((GeneralFilter)Filter).TemplateData.ToString("X16").ReversBySegments(2);
            _dataValueFilterMaskedTextBox.Text = ((GeneralFilter)Filter).ValueData.ToString("X16").ReversBySegments(2);

            // In a chained assignment the rightmost assignment runs first: Checked takes
            // EnabledAddress, and that same bool then enables or disables both boxes and both
            // buttons. If Checked actually changes, EnabledAddressFilterCheckBoxOnCheckedChanged
            // fires and writes the flag, and the parsed text, back into Filter.
            _addressTemplateFilterMaskedTextBox.Enabled =  
                _addressValueFilterMaskedTextBox.Enabled =
                    _resetAddressValueFilterButton.Enabled = 
                        _resetAddressTemplateFilterButton.Enabled =
                            _enabledAddressFilterCheckBox.Checked = ((GeneralFilter)Filter).EnabledAddress;
            // The same chained assignment for the data row, driven by EnabledData.
            _dataTemplateFilterMaskedTextBox.Enabled =  
                _dataValueFilterMaskedTextBox.Enabled =
                    _resetDataValueFilterButton.Enabled = 
                        _resetDataTemplateFilterButton.Enabled =
                            _enabledDataFilterCheckBox.Checked = ((GeneralFilter)Filter).EnabledData;

            // performLayout is false on each resume, followed by an explicit PerformLayout from
            // the inner table outward, so each level is laid out once.
            _tableLayoutPanel.ResumeLayout(performLayout: false);
            _tableLayoutPanel.PerformLayout();
            _generalExpander.ResumeLayout(performLayout: false);
            _generalExpander.PerformLayout();
            ResumeLayout(performLayout: false);
            PerformLayout();
        }

        /// <summary>
        /// Keeps the non-autosized table 20 px narrower than the expander's content area whenever
        /// the expander is resized.
        /// </summary>
        private void GeneralExpanderOnResize(object sender, EventArgs e)
        {
            _tableLayoutPanel.SuspendLayout();
            _tableLayoutPanel.Width = _generalExpander.Content.Width - 20;
            _tableLayoutPanel.ResumeLayout(performLayout: false);
            _tableLayoutPanel.PerformLayout();
        }
        
        /// <summary>
        /// Each reset button only sets default text. The TextChanged handler then stores the value
        /// in Filter, so the displayed text and the filter stay in step.
        /// </summary>
        private void ResetAddressTemplateFilterButtonOnClick(object sender, EventArgs e)
        {
            _addressTemplateFilterMaskedTextBox.Text = @"FFFFFFFF";
        }
        private void ResetAddressValueFilterButtonOnClick(object sender, EventArgs e)
        {
            _addressValueFilterMaskedTextBox.Text = @"00000000";
        }
        private void ResetDataTemplateFilterButtonOnClick(object sender, EventArgs e)
        {
            _dataTemplateFilterMaskedTextBox.Text = @"FFFFFFFFFFFFFFFF";
        }
        private void ResetDataValueFilterButtonOnClick(object sender, EventArgs e)
        {
            _dataValueFilterMaskedTextBox.Text = @"0000000000000000";
        }
        
        /// <summary>
        /// Does nothing without a Filter. Otherwise it enables the address editors to match the
        /// checkbox and stores the flag. When the box is unchecked it returns before touching
        /// TemplateAddress or ValueAddress, so they keep their last values. When checked, it
        /// re-reads both boxes; only spaces are removed here, and an empty result gives 0.
        /// </summary>
        private void EnabledAddressFilterCheckBoxOnCheckedChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            var generalFilter = (GeneralFilter)Filter;
            // A chained assignment: all four address controls take the checkbox's Checked value.
            _addressTemplateFilterMaskedTextBox.Enabled = _addressValueFilterMaskedTextBox.Enabled = _resetAddressValueFilterButton.Enabled = _resetAddressTemplateFilterButton.Enabled = _enabledAddressFilterCheckBox.Checked;
            generalFilter.EnabledAddress = _enabledAddressFilterCheckBox.Checked;
            if (!_enabledAddressFilterCheckBox.Checked) return;
            ((GeneralFilter)Filter).TemplateAddress = _addressTemplateFilterMaskedTextBox.Text.Replace(@" ", @"").Length == 0 ? 0 : Convert.ToUInt32(_addressTemplateFilterMaskedTextBox.Text.Replace(@" ", @""), 16);
            ((GeneralFilter) Filter).ValueAddress = _addressValueFilterMaskedTextBox.Text.Replace(@" ", @"").Length == 0 ? 0 : Convert.ToUInt32(_addressValueFilterMaskedTextBox.Text.Replace(@" ", @""), 16);
        }
        /// <summary>
        /// The data version of the address checkbox handler. Unchecking stores only the flag.
        /// Checking re-parses both data boxes the same way
        /// DataTemplateFilterMaskedTextBoxOnTextChanged does.
        /// </summary>
        private void EnabledDataFilterCheckBoxOnCheckedChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            var generalFilter = (GeneralFilter)Filter;
            _dataTemplateFilterMaskedTextBox.Enabled = _dataValueFilterMaskedTextBox.Enabled = _resetDataTemplateFilterButton.Enabled = _resetDataValueFilterButton.Enabled = _enabledDataFilterCheckBox.Checked;
            generalFilter.EnabledData = _enabledDataFilterCheckBox.Checked;
            // Leaving early keeps TemplateData and ValueData unchanged while the data part is off.
            if (!_enabledDataFilterCheckBox.Checked) return;
            ((GeneralFilter)Filter).TemplateData = Convert.ToUInt64(_dataTemplateFilterMaskedTextBox.MaskedTextProvider.ToString(true, false).Replace(_dataTemplateFilterMaskedTextBox.PromptChar, '0').ReversBySegments(2), 16);
            ((GeneralFilter)Filter).ValueData = Convert.ToUInt64(_dataValueFilterMaskedTextBox.MaskedTextProvider.ToString(true, false).Replace(_dataValueFilterMaskedTextBox.PromptChar, '0').ReversBySegments(2), 16);
        }

        /// <summary>
        /// Removes spaces and '_' from the text, so the remaining characters are packed together
        /// and read as base-16. Example: digits typed only into the first three positions, "12 3_
        /// __ __", become "123", stored as 0x123. If no characters remain, 0 is stored.
        /// </summary>
        private void AddressTemplateFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            ((GeneralFilter)Filter).TemplateAddress = _addressTemplateFilterMaskedTextBox.Text.Replace(@" ", @"").Replace(@"_", @"").Length == 0 ? 0 : Convert.ToUInt32(_addressTemplateFilterMaskedTextBox.Text.Replace(@" ", @"").Replace(@"_", @""), 16);
        }
        /// <summary>
        /// Same parsing as the template handler, but the result goes into ValueAddress.
        /// </summary>
        private void AddressValueFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            ((GeneralFilter)Filter).ValueAddress = _addressValueFilterMaskedTextBox.Text.Replace(@" ", @"").Replace(@"_", @"").Length == 0 ? 0 : Convert.ToUInt32(_addressValueFilterMaskedTextBox.Text.Replace(@" ", @"").Replace(@"_", @""), 16);
        }
        /// <summary>
        /// Unlike the address parse, unfilled positions count as '0' instead of being dropped.
        /// ToString(true, false) keeps prompts and drops the literal spaces, giving exactly 16
        /// characters; prompts become '0', then ReversBySegments(2) runs before the base-16 parse.
        /// Example: only "AB" typed at the start gives "AB00000000000000" before that call.
        /// </summary>
        private void DataTemplateFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            ((GeneralFilter)Filter).TemplateData = Convert.ToUInt64(_dataTemplateFilterMaskedTextBox.MaskedTextProvider.ToString(true, false).Replace(_dataTemplateFilterMaskedTextBox.PromptChar, '0').ReversBySegments(2), 16);
        }
        /// <summary>
        /// Same zero-filled parse as the data template handler, but the result goes into ValueData.
        /// </summary>
        private void DataValueFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            ((GeneralFilter)Filter).ValueData = Convert.ToUInt64(_dataValueFilterMaskedTextBox.MaskedTextProvider.ToString(true, false).Replace(_dataValueFilterMaskedTextBox.PromptChar, '0').ReversBySegments(2), 16);
        }

        #endregion
    }
}
