using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using JetBrains.Annotations;
using SyraVik.Workshop.Properties;

namespace SyraVik.Workshop.Windows
{
    public partial class ProjectSettingsDialogWindow
    {
        protected override void Dispose([CanBeNull] bool disposing)
        {
            if(disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources =
                new ComponentResourceManager(typeof(ProjectSettingsDialogWindow));

            _mainTableLayoutPanel = new TableLayoutPanel();

            tableLayoutPanel2 = new TableLayoutPanel();
            PortLabelTextBox = new TextBox();
            TimeInterfaceLabelTextBox = new TextBox();
            TimeControllerLabelTextBox = new TextBox();
            _timeInterfaceComboBox = new ComboBox();
            _portTextBox = new TextBox();
            _timeControllerMaskedTextBox = new MaskedTextBox();
            CollectionCANLabelTextBox = new TextBox();
            _canInterfacesSettingsButton = new Button();

            tableLayoutPanel3 = new TableLayoutPanel();
            _applyButton = new Button();
            _cancelButton = new Button();

            _mainTableLayoutPanel.SuspendLayout();
            tableLayoutPanel2.SuspendLayout();
            tableLayoutPanel3.SuspendLayout();
            SuspendLayout();

            _mainTableLayoutPanel.ColumnCount = 1;
            _mainTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            _mainTableLayoutPanel.Controls.Add(tableLayoutPanel2, 0, 0);
            _mainTableLayoutPanel.Controls.Add(tableLayoutPanel3, 0, 2);
            _mainTableLayoutPanel.Dock = DockStyle.Fill;
            _mainTableLayoutPanel.Location = new Point(0, 0);
            _mainTableLayoutPanel.Name = "_mainTableLayoutPanel";
            _mainTableLayoutPanel.RowCount = 3;
            _mainTableLayoutPanel.RowStyles.Add(new RowStyle());
            _mainTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            _mainTableLayoutPanel.RowStyles.Add(new RowStyle());
            _mainTableLayoutPanel.Size = new Size(464, 201);
            _mainTableLayoutPanel.TabIndex = 0;

            tableLayoutPanel2.AutoScroll = true;
            tableLayoutPanel2.AutoSize = true;
            tableLayoutPanel2.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            tableLayoutPanel2.ColumnCount = 2;
            tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 75F));
            tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 25F));
            tableLayoutPanel2.Controls.Add(PortLabelTextBox, 0, 0);
            tableLayoutPanel2.Controls.Add(TimeInterfaceLabelTextBox, 0, 1);
            tableLayoutPanel2.Controls.Add(TimeControllerLabelTextBox, 0, 2);
            tableLayoutPanel2.Controls.Add(_timeInterfaceComboBox, 1, 1);
            tableLayoutPanel2.Controls.Add(_portTextBox, 1, 0);
            tableLayoutPanel2.Controls.Add(_timeControllerMaskedTextBox, 1, 2);
            tableLayoutPanel2.Controls.Add(CollectionCANLabelTextBox, 0, 3);
            tableLayoutPanel2.Controls.Add(_canInterfacesSettingsButton, 1, 3);
            tableLayoutPanel2.Dock = DockStyle.Fill;
            tableLayoutPanel2.Location = new Point(2, 2);
            tableLayoutPanel2.Margin = new Padding(2);
            tableLayoutPanel2.Name = "tableLayoutPanel2";
            tableLayoutPanel2.Padding = new Padding(4);
            tableLayoutPanel2.RowCount = 5;
            tableLayoutPanel2.RowStyles.Add(new RowStyle());
            tableLayoutPanel2.RowStyles.Add(new RowStyle());
            tableLayoutPanel2.RowStyles.Add(new RowStyle());
            tableLayoutPanel2.RowStyles.Add(new RowStyle());
            tableLayoutPanel2.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            tableLayoutPanel2.Size = new Size(460, 109);
            tableLayoutPanel2.TabIndex = 1;

            PortLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            PortLabelTextBox.Dock = DockStyle.Fill;
            PortLabelTextBox.Location = new Point(6, 6);
            PortLabelTextBox.Margin = new Padding(2);
            PortLabelTextBox.Multiline = true;
            PortLabelTextBox.Name = "PortLabelTextBox";
            PortLabelTextBox.ReadOnly = true;
            PortLabelTextBox.Size = new Size(335, 20);
            PortLabelTextBox.TabIndex = 0;
            PortLabelTextBox.Text = "Порт TCP";

            TimeInterfaceLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            TimeInterfaceLabelTextBox.Dock = DockStyle.Fill;
            TimeInterfaceLabelTextBox.Location = new Point(6, 30);
            TimeInterfaceLabelTextBox.Margin = new Padding(2);
            TimeInterfaceLabelTextBox.Multiline = true;
            TimeInterfaceLabelTextBox.Name = "TimeInterfaceLabelTextBox";
            TimeInterfaceLabelTextBox.ReadOnly = true;
            TimeInterfaceLabelTextBox.Size = new Size(335, 21);
            TimeInterfaceLabelTextBox.TabIndex = 2;
            TimeInterfaceLabelTextBox.Text = "Номер интерфейса времени (Номер сети CAN)";

            TimeControllerLabelTextBox.Dock = DockStyle.Fill;
            TimeControllerLabelTextBox.Location = new Point(6, 55);
            TimeControllerLabelTextBox.Margin = new Padding(2);
            TimeControllerLabelTextBox.Multiline = true;
            TimeControllerLabelTextBox.Name = "TimeControllerLabelTextBox";
            TimeControllerLabelTextBox.ReadOnly = true;
            TimeControllerLabelTextBox.Size = new Size(335, 20);
            TimeControllerLabelTextBox.TabIndex = 4;
            TimeControllerLabelTextBox.Text = "Номер контроллера времени (адресс ~ FC)";

            _timeInterfaceComboBox.Dock = DockStyle.Fill;
            _timeInterfaceComboBox.FormattingEnabled = true;
            _timeInterfaceComboBox.Location = new Point(345, 30);
            _timeInterfaceComboBox.Margin = new Padding(2);
            _timeInterfaceComboBox.Name = "_timeInterfaceComboBox";
            _timeInterfaceComboBox.Size = new Size(109, 21);
            _timeInterfaceComboBox.TabIndex = 7;
            _timeInterfaceComboBox.SelectedIndexChanged += TimeInterfaceComboBoxOnSelectedIndexChanged;

            _portTextBox.Dock = DockStyle.Fill;
            _portTextBox.Location = new Point(345, 6);
            _portTextBox.Margin = new Padding(2);
            _portTextBox.Name = "_portTextBox";
            _portTextBox.Size = new Size(109, 20);
            _portTextBox.TabIndex = 8;
            _portTextBox.TextAlign = HorizontalAlignment.Center;
            _portTextBox.TextChanged += PortTextBoxOnTextChanged;
            _portTextBox.KeyPress += PortTextBoxOnKeyPress;

            _timeControllerMaskedTextBox.AsciiOnly = true;
            _timeControllerMaskedTextBox.CutCopyMaskFormat = MaskFormat.IncludePromptAndLiterals;
            _timeControllerMaskedTextBox.Dock = DockStyle.Fill;
            _timeControllerMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
            _timeControllerMaskedTextBox.Location = new Point(345, 55);
            _timeControllerMaskedTextBox.Margin = new Padding(2);
            _timeControllerMaskedTextBox.Mask = "&&";
            _timeControllerMaskedTextBox.Name = "_timeControllerMaskedTextBox";
            _timeControllerMaskedTextBox.Size = new Size(109, 20);
            _timeControllerMaskedTextBox.TabIndex = 9;
            _timeControllerMaskedTextBox.TextAlign = HorizontalAlignment.Center;
            _timeControllerMaskedTextBox.TextChanged += TimeControllerMaskedTextBoxOnTextChanged;

            CollectionCANLabelTextBox.Dock = DockStyle.Fill;
            CollectionCANLabelTextBox.Location = new Point(6, 79);
            CollectionCANLabelTextBox.Margin = new Padding(2);
            CollectionCANLabelTextBox.Multiline = true;
            CollectionCANLabelTextBox.Name = "CollectionCANLabelTextBox";
            CollectionCANLabelTextBox.ReadOnly = true;
            CollectionCANLabelTextBox.Size = new Size(335, 24);
            CollectionCANLabelTextBox.TabIndex = 10;
            CollectionCANLabelTextBox.Text = "Настройка интерфейсов (CAN'ов)";

            _canInterfacesSettingsButton.AutoSize = true;
            _canInterfacesSettingsButton.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            _canInterfacesSettingsButton.Dock = DockStyle.Fill;
            _canInterfacesSettingsButton.Location = new Point(345, 79);
            _canInterfacesSettingsButton.Margin = new Padding(2);
            _canInterfacesSettingsButton.Name = "_canInterfacesSettingsButton";
            _canInterfacesSettingsButton.Size = new Size(109, 24);
            _canInterfacesSettingsButton.TabIndex = 11;
            _canInterfacesSettingsButton.Text = "Настройка";
            _canInterfacesSettingsButton.UseVisualStyleBackColor = true;
            _canInterfacesSettingsButton.Click += CanInterfacesSettingsButtonOnClick;

            tableLayoutPanel3.AutoSize = true;
            tableLayoutPanel3.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            tableLayoutPanel3.ColumnCount = 3;
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle());
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle());
            tableLayoutPanel3.Controls.Add(_applyButton, 0, 0);
            tableLayoutPanel3.Controls.Add(_cancelButton, 2, 0);
            tableLayoutPanel3.Dock = DockStyle.Fill;
            tableLayoutPanel3.Location = new Point(3, 169);
            tableLayoutPanel3.Name = "tableLayoutPanel3";
            tableLayoutPanel3.RowCount = 1;
            tableLayoutPanel3.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            tableLayoutPanel3.Size = new Size(458, 29);
            tableLayoutPanel3.TabIndex = 2;

            _applyButton.DialogResult = DialogResult.OK;
            _applyButton.Image = Resources.Checked16x16;
            _applyButton.Location = new Point(3, 3);
            _applyButton.Name = "_applyButton";
            _applyButton.Size = new Size(75, 23);
            _applyButton.TabIndex = 0;
            _applyButton.Text = "ОК";
            _applyButton.TextImageRelation = TextImageRelation.ImageBeforeText;
            _applyButton.UseVisualStyleBackColor = true;
            _applyButton.Click += ApplyButtonOnClick;

            _cancelButton.DialogResult = DialogResult.Cancel;
            _cancelButton.Image = Resources.CrossWithPadding16x16;
            _cancelButton.Location = new Point(380, 3);
            _cancelButton.Name = "_cancelButton";
            _cancelButton.Size = new Size(75, 23);
            _cancelButton.TabIndex = 1;
            _cancelButton.Text = "Отмена";
            _cancelButton.TextImageRelation = TextImageRelation.ImageBeforeText;
            _cancelButton.UseVisualStyleBackColor = true;
            _cancelButton.Click += CancelButtonOnClick;

            AutoScaleDimensions = new SizeF(96F, 96F);
            AutoScaleMode = AutoScaleMode.Dpi;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            ClientSize = new Size(464, 201);
            Controls.Add(_mainTableLayoutPanel);
            DoubleBuffered = true;
            HelpButton = true;
            Icon = (Icon) resources.GetObject("$this.Icon");
            Margin = new Padding(2);
            MaximizeBox = false;
            MaximumSize = new Size(480, 240);
            MinimizeBox = false;
            MinimumSize = new Size(360, 160);
            Name = "ProjectSettingsDialogWindow";
            Text = "Настройки проекта";

            _mainTableLayoutPanel.ResumeLayout(false);
            _mainTableLayoutPanel.PerformLayout();
            tableLayoutPanel2.ResumeLayout(false);
            tableLayoutPanel2.PerformLayout();
            tableLayoutPanel3.ResumeLayout(false);
            ResumeLayout(false);
        }

        private IContainer components = null;

        private TableLayoutPanel _mainTableLayoutPanel;
        private TableLayoutPanel tableLayoutPanel2;
        private TextBox PortLabelTextBox;
        private TextBox TimeInterfaceLabelTextBox;
        private TextBox TimeControllerLabelTextBox;
        private ComboBox _timeInterfaceComboBox;
        private TextBox _portTextBox;
        private MaskedTextBox _timeControllerMaskedTextBox;
        private TextBox CollectionCANLabelTextBox;
        private Button _canInterfacesSettingsButton;
        private TableLayoutPanel tableLayoutPanel3;
        private Button _applyButton;
        private Button _cancelButton;
    }
}
