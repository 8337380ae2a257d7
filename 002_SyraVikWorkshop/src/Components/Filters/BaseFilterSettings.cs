/*
 * Edits the settings every filter has (type, label, on/off state, display colour and CAN number)
 * in a grid of labels and values. SetUI copies the attached filter into the controls and enables
 * them, and ResetUI blanks them and disables the grid. Each control's change handler writes its
 * value straight back to the filter, so writes made by SetUI pass through those handlers too.
 * FilterOnPropertyChanged re-reads only the Enabled flag into the check box.
 */
using System;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters
{
    public class BaseFilterSettings : FilterSettings
    {
        private ColorDialog _colorDialog;
        private TextBox _typeFilterLabelTextBox;
        private ComboBox _typeFilterComboBox;
        private TextBox _labelFilterLabelTextBox;
        private TextBox _labelFilterTextBox;
        private TextBox _enabledFilterLabelTextBox;
        private CheckBox _enabledFilterCheckBox;
        private TextBox _numberCanFilterLabelTextBox;
        private TextBox _numberCanFilterTextBox;
        private Button _resetNumberCanFilterButton;
        private TextBox _colorFilterLabelTextBox;
        private Button _colorFilterButton;
        private Button _resetColorFilterButton;

        public BaseFilterSettings()
        {
            InitializeComponent();
            InitEvents();
        }

        private void InitEvents()
        {
            _typeFilterComboBox.SelectedIndexChanged += TypeFilterComboBoxOnSelectedIndexChanged;
            _colorFilterButton.Click += ColorFilterButtonOnClick;

            _enabledFilterCheckBox.CheckedChanged += EnabledFilterCheckBoxOnCheckedChanged;

            _labelFilterTextBox.TextChanged += LabelFilterTextBoxOnTextChanged;

            _numberCanFilterTextBox.TextChanged += NumberCanFilterTextBoxOnTextChanged;

            _resetColorFilterButton.Click += ResetColorFilterButtonOnClick;
            _resetNumberCanFilterButton.Click += ResetNumberCanFilterButtonOnClick;
        }

        protected override void ResetUI()
        {
            SuspendLayout();
            TableLayoutPanel.SuspendLayout();
            
            base.ResetUI();
            
            _typeFilterComboBox.Text = "";
            _labelFilterTextBox.Text = "";
            _colorFilterButton.BackColor = System.Drawing.Color.Black;
            _numberCanFilterTextBox.Text = "";
            _labelFilterTextBox.Enabled = false;
            _enabledFilterCheckBox.Enabled = false;
            _colorFilterButton.Enabled = false;
            // Disabling the panel also disables its children, including the type box and CAN
            // number box, which are not switched off one by one.
            TableLayoutPanel.Enabled = false;
            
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
            
            // These strings must match the combo items and the handler's cases exactly, and a type
            // with no case keeps the previous selection. A changed selection fires the
            // SelectedIndexChanged handler, which maps the string back to the same type.
            switch (filter.Type)
            {
                case EFilterType.General:
                    _typeFilterComboBox.SelectedItem = "Общий (Gen)";
                    break;
                case EFilterType.System:
                    _typeFilterComboBox.SelectedItem = "Системный (Sys)";
                    break;
                case EFilterType.Application:
                    _typeFilterComboBox.SelectedItem = "Приложения (App)";
                    break;
                case EFilterType.Boot:
                    _typeFilterComboBox.SelectedItem = "Загрузочный (Boot)";
                    break;
                case EFilterType.Object:
                    _typeFilterComboBox.SelectedItem = "Объектный (Obj)";
                    break;
                case EFilterType.Info:
                    _typeFilterComboBox.SelectedItem = "Информационный (Info)";
                    break;
                case EFilterType.File:
                    _typeFilterComboBox.SelectedItem = "Файловый (File)";
                    break;
            }

            _labelFilterTextBox.Text = filter.Label;
            _enabledFilterCheckBox.Checked = filter.Enabled;
            // Color holds ToArgb's bits as a uint, and casting back to int restores them, e.g.
            // 0xFFFF0000 becomes -65536, opaque red.
            _colorFilterButton.BackColor = filter.UseColor ? System.Drawing.Color.FromArgb((int) filter.Color) : System.Drawing.Color.Black;
            // The CAN number is shown in decimal, unlike the hex fields of the application filter.
            _numberCanFilterTextBox.Text = filter.EnabledCan ? filter.NumberCan.ToString() : "XX";
            _labelFilterTextBox.Enabled = true;
            _enabledFilterCheckBox.Enabled = true;
            _colorFilterButton.Enabled = true;

            TableLayoutPanel.Enabled = true;
            
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        protected override void FilterOnPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // CheckedChanged fires only when the value differs, so its handler stores the value
            // just read and the two do not loop.
            _enabledFilterCheckBox.Checked = filter.Enabled;
        }
        
        /// <summary>
        /// Picking black updates the button and Color but leaves UseColor as it was; in this class
        /// only the reset button switches colour off.
        /// </summary>
        private void ColorFilterButtonOnClick(object sender, EventArgs e)
        {
            if (filter == null) return;
            
            if (_colorDialog.ShowDialog() != DialogResult.OK) return;
            
            _colorFilterButton.BackColor = _colorDialog.Color;

            if (_colorDialog.Color != System.Drawing.Color.Black) filter.UseColor = true;

            filter.Color = (uint) _colorDialog.Color.ToArgb();
        }

        private void EnabledFilterCheckBoxOnCheckedChanged(object sender, EventArgs e)
        {
            if (filter == null) return;

            filter.Enabled = _enabledFilterCheckBox.Checked;
        }

        private void LabelFilterTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (filter == null) return;

            filter.Label = _labelFilterTextBox.Text;
        }

        private void NumberCanFilterTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (filter == null) return;

            // Truncating fires this handler again with two characters, and that call stores the
            // number before this one parses the same text, e.g. "123" becomes "12" and stores 12.
            if (_numberCanFilterTextBox.Text.Length > 2) _numberCanFilterTextBox.Text = _numberCanFilterTextBox.Text.Remove(2);
            // Two decimal digits keep the value within 0 to 99, so the byte parse cannot overflow.
            byte numberCan;
            if (_numberCanFilterTextBox.Text != "XX" && _numberCanFilterTextBox.Text != "" &&
                byte.TryParse(_numberCanFilterTextBox.Text.Replace('X', '0'), out numberCan))
            {
                // Replacing X with 0 also re-enters this handler. Unlike the application fields,
                // the number is parsed as decimal, so "1X" stores 10 and "XX" clears. Non-digits
                // switch the number off.
                _numberCanFilterTextBox.Text = _numberCanFilterTextBox.Text.Replace('X', '0');
                filter.EnabledCan = true;
                filter.NumberCan = numberCan;
            }
            else filter.EnabledCan = false;
        }
        
        /// <summary>
        /// Only UseColor is cleared, and Color keeps the last chosen value, which SetUI ignores
        /// while UseColor is false.
        /// </summary>
        private void ResetColorFilterButtonOnClick(object sender, EventArgs e)
        {
            _colorFilterButton.BackColor = System.Drawing.Color.Black;
            filter.UseColor = false;
        }
        
        private void ResetNumberCanFilterButtonOnClick(object sender, EventArgs e)
        {
            // "XX" makes the TextChanged handler switch EnabledCan off.
            _numberCanFilterTextBox.Text = "XX";
        }
        
        /// <summary>
        /// Maps the chosen display string back to EFilterType; text outside the cases leaves Type
        /// unchanged.
        /// </summary>
        private void TypeFilterComboBoxOnSelectedIndexChanged(object sender, EventArgs e)
        {
            if (filter == null) return;

            switch (_typeFilterComboBox.SelectedItem.ToString())
            {
                case "Общий (Gen)":
                    filter.Type = EFilterType.General;
                    break;
                case "Системный (Sys)":
                    filter.Type = EFilterType.System;
                    break;
                case "Приложения (App)":
                    filter.Type = EFilterType.Application;
                    break;
                case "Загрузочный (Boot)":
                    filter.Type = EFilterType.Boot;
                    break;
                case "Объектный (Obj)":
                    filter.Type = EFilterType.Object;
                    break;
                case "Информационный (Info)":
                    filter.Type = EFilterType.Info;
                    break;
                case "Файловый (File)":
                    filter.Type = EFilterType.File;
                    break;
            }
        }

        /// <summary>
        /// The type, label and status controls span the value and reset columns because they have
        /// no reset button. One ColorDialog is built here and reused for every pick, so it opens on
        /// the last colour chosen.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();

            TableLayoutPanel = new TableLayoutPanelWithSeparator();
            _typeFilterLabelTextBox = new TextBox();
            _typeFilterComboBox = new ComboBox();
            _labelFilterLabelTextBox = new TextBox();
            _labelFilterTextBox = new TextBox();
            _enabledFilterLabelTextBox = new TextBox();
            _enabledFilterCheckBox = new CheckBox();
            _colorFilterLabelTextBox = new TextBox();
            _colorFilterButton = new Button();
            _resetColorFilterButton = new Button();
            _numberCanFilterLabelTextBox = new TextBox();
            _numberCanFilterTextBox = new TextBox();
            _resetNumberCanFilterButton = new Button();

            _colorDialog = new ColorDialog();
            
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
            TableLayoutPanel.RowCount = 4;
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.SecondColumnMinWidth = 10F;
            TableLayoutPanel.SetSeparator(1);
            
            _typeFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _typeFilterLabelTextBox.Dock = DockStyle.Fill;
            _typeFilterLabelTextBox.Margin = new Padding(0);
            _typeFilterLabelTextBox.Name = "TypeFilterLabelTextBox";
            _typeFilterLabelTextBox.ReadOnly = true;
            _typeFilterLabelTextBox.Text = "Тип";

            _typeFilterComboBox.Dock = DockStyle.Fill;
            _typeFilterComboBox.Items.AddRange(new object[]
            {
                "Общий (Gen)",
                "Системный (Sys)",
                "Приложения (App)",
                "Загрузочный (Boot)",
                "Объектный (Obj)",
                "Информационный (Info)",
                "Файловый (File)"
            });
            _typeFilterComboBox.Margin = new Padding(0);
            _typeFilterComboBox.Name = "TypeFilterComboBox";

            _labelFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _labelFilterLabelTextBox.Dock = DockStyle.Fill;
            _labelFilterLabelTextBox.Margin = new Padding(0);
            _labelFilterLabelTextBox.Name = "LabelFilterLabelTextBox";
            _labelFilterLabelTextBox.ReadOnly = true;
            _labelFilterLabelTextBox.Text = "Наименование";

            _labelFilterTextBox.BorderStyle = BorderStyle.FixedSingle;
            _labelFilterTextBox.Dock = DockStyle.Fill;
            _labelFilterTextBox.Margin = new Padding(0);
            _labelFilterTextBox.Name = "LabelFilterTextBox";

            _enabledFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _enabledFilterLabelTextBox.Dock = DockStyle.Fill;
            _enabledFilterLabelTextBox.Margin = new Padding(0);
            _enabledFilterLabelTextBox.Name = "EnabledFilterLabelTextBox";
            _enabledFilterLabelTextBox.ReadOnly = true;
            _enabledFilterLabelTextBox.Text = "Статус";

            _enabledFilterCheckBox.Dock = DockStyle.Fill;
            _enabledFilterCheckBox.Margin = new Padding(0);
            _enabledFilterCheckBox.Name = "EnabledFilterCheckBox";

            _colorFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _colorFilterLabelTextBox.Dock = DockStyle.Fill;
            _colorFilterLabelTextBox.Margin = new Padding(0);
            _colorFilterLabelTextBox.Name = "ColorFilterLabelTextBox";
            _colorFilterLabelTextBox.ReadOnly = true;
            _colorFilterLabelTextBox.Text = "Цвет";

            _colorFilterButton.BackColor = System.Drawing.Color.Black;
            _colorFilterButton.FlatStyle = FlatStyle.Flat;
            _colorFilterButton.Margin = new Padding(0);
            _colorFilterButton.Name = "ColorFilterButton";
            _colorFilterButton.Size = new System.Drawing.Size(20, 20);

            _resetColorFilterButton.Margin = new Padding(0);
            _resetColorFilterButton.Name = "ResetColorFilterButton";
            _resetColorFilterButton.Padding = new Padding(0);
            _resetColorFilterButton.Size = new System.Drawing.Size(20, 20);
            _resetColorFilterButton.Text = "x";
            _resetColorFilterButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            _numberCanFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _numberCanFilterLabelTextBox.Dock = DockStyle.Fill;
            _numberCanFilterLabelTextBox.Margin = new Padding(0);
            _numberCanFilterLabelTextBox.Name = "NumberCanFilterLabelTextBox";
            _numberCanFilterLabelTextBox.ReadOnly = true;
            _numberCanFilterLabelTextBox.Text = "# CAN";

            _numberCanFilterTextBox.BorderStyle = BorderStyle.FixedSingle;
            _numberCanFilterTextBox.Dock = DockStyle.Fill;
            _numberCanFilterTextBox.Margin = new Padding(0);
            _numberCanFilterTextBox.Name = "NumberCanFilterTextBox";

            _resetNumberCanFilterButton.Margin = new Padding(0);
            _resetNumberCanFilterButton.Name = "ResetNumberCanFilterButton";
            _resetNumberCanFilterButton.Padding = new Padding(0);
            _resetNumberCanFilterButton.Size = new System.Drawing.Size(20, 20);
            _resetNumberCanFilterButton.Text = "x";
            _resetNumberCanFilterButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            TableLayoutPanel.SuspendLayout();

            TableLayoutPanel.Controls.Add(_typeFilterLabelTextBox, 0, 0);
            TableLayoutPanel.Controls.Add(_typeFilterComboBox, 2, 0);
            TableLayoutPanel.Controls.Add(_labelFilterLabelTextBox, 0, 1);
            TableLayoutPanel.Controls.Add(_labelFilterTextBox, 2, 1);
            TableLayoutPanel.Controls.Add(_enabledFilterLabelTextBox, 0, 2);
            TableLayoutPanel.Controls.Add(_enabledFilterCheckBox, 2, 2);
            TableLayoutPanel.Controls.Add(_colorFilterLabelTextBox, 0, 3);
            TableLayoutPanel.Controls.Add(_colorFilterButton, 2, 3);
            TableLayoutPanel.Controls.Add(_resetColorFilterButton, 3, 3);
            TableLayoutPanel.Controls.Add(_numberCanFilterLabelTextBox, 0, 4);
            TableLayoutPanel.Controls.Add(_numberCanFilterTextBox, 2, 4);
            TableLayoutPanel.Controls.Add(_resetNumberCanFilterButton, 3, 4);
            TableLayoutPanel.SetColumnSpan(_typeFilterComboBox, 2);
            TableLayoutPanel.SetColumnSpan(_labelFilterTextBox, 2);
            TableLayoutPanel.SetColumnSpan(_enabledFilterCheckBox, 2);
            TableLayoutPanel.Size = new System.Drawing.Size(200, 100);

            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            Controls.Add(TableLayoutPanel);
            DoubleBuffered = true;
            Name = "BaseFilterSettings";
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
