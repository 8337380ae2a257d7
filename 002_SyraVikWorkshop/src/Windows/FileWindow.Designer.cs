namespace SyraVik.Workshop.Windows
{
    partial class FileWindow
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        System.ComponentModel.IContainer components = null;
        System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        System.Windows.Forms.TextBox LabelFileModeTextBox;
        System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        System.Windows.Forms.RadioButton _allRadioButton;
        System.Windows.Forms.RadioButton _rangeIndexRadioButton;
        System.Windows.Forms.RadioButton _rangeTimeRadioButton;
        System.Windows.Forms.Button _applyButton;
        System.Windows.Forms.Button _cancelButton;
        System.Windows.Forms.Panel panel1;
        Components.DateTimeRange _dateTimeRange;
        Components.NumberRange _numericRange;
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(FileWindow));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.LabelFileModeTextBox = new System.Windows.Forms.TextBox();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this._allRadioButton = new System.Windows.Forms.RadioButton();
            this._rangeIndexRadioButton = new System.Windows.Forms.RadioButton();
            this._rangeTimeRadioButton = new System.Windows.Forms.RadioButton();
            this._applyButton = new System.Windows.Forms.Button();
            this._cancelButton = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this._dateTimeRange = new SyraVik.Workshop.Components.DateTimeRange();
            this._numericRange = new SyraVik.Workshop.Components.NumberRange();
            this.tableLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Controls.Add(this.LabelFileModeTextBox, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this._applyButton, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this._cancelButton, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.panel1, 0, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.Padding = new System.Windows.Forms.Padding(3);
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(531, 202);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // LabelFileModeTextBox
            // 
            this.LabelFileModeTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.LabelFileModeTextBox.Location = new System.Drawing.Point(6, 6);
            this.LabelFileModeTextBox.Name = "LabelFileModeTextBox";
            this.LabelFileModeTextBox.ReadOnly = true;
            this.LabelFileModeTextBox.Size = new System.Drawing.Size(256, 20);
            this.LabelFileModeTextBox.TabIndex = 0;
            this.LabelFileModeTextBox.Text = "Режим интерпретации";
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 1;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.Controls.Add(this._allRadioButton, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this._rangeIndexRadioButton, 0, 1);
            this.tableLayoutPanel2.Controls.Add(this._rangeTimeRadioButton, 0, 2);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(268, 6);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 3;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.Size = new System.Drawing.Size(257, 77);
            this.tableLayoutPanel2.TabIndex = 1;
            // 
            // _allRadioButton
            // 
            this._allRadioButton.AutoSize = true;
            this._allRadioButton.Checked = true;
            this._allRadioButton.Location = new System.Drawing.Point(3, 3);
            this._allRadioButton.Name = "_allRadioButton";
            this._allRadioButton.Size = new System.Drawing.Size(50, 17);
            this._allRadioButton.TabIndex = 0;
            this._allRadioButton.TabStop = true;
            this._allRadioButton.Text = "Весь";
            this._allRadioButton.UseVisualStyleBackColor = true;
            this._allRadioButton.CheckedChanged += new System.EventHandler(this.AllRadioButtonOnCheckedChanged);
            // 
            // _rangeIndexRadioButton
            // 
            this._rangeIndexRadioButton.AutoSize = true;
            this._rangeIndexRadioButton.Location = new System.Drawing.Point(3, 26);
            this._rangeIndexRadioButton.Name = "_rangeIndexRadioButton";
            this._rangeIndexRadioButton.Size = new System.Drawing.Size(127, 17);
            this._rangeIndexRadioButton.TabIndex = 1;
            this._rangeIndexRadioButton.Text = "Диапазон индексов";
            this._rangeIndexRadioButton.UseVisualStyleBackColor = true;
            this._rangeIndexRadioButton.CheckedChanged += new System.EventHandler(this.RangeIndexRadioButtonOnCheckedChanged);
            // 
            // _rangeTimeRadioButton
            // 
            this._rangeTimeRadioButton.AutoSize = true;
            this._rangeTimeRadioButton.Location = new System.Drawing.Point(3, 49);
            this._rangeTimeRadioButton.Name = "_rangeTimeRadioButton";
            this._rangeTimeRadioButton.Size = new System.Drawing.Size(123, 17);
            this._rangeTimeRadioButton.TabIndex = 2;
            this._rangeTimeRadioButton.Text = "Диапазон времени";
            this._rangeTimeRadioButton.UseVisualStyleBackColor = true;
            this._rangeTimeRadioButton.CheckedChanged += new System.EventHandler(this.RangeTimeRadioButtonOnCheckedChanged);
            // 
            // _applyButton
            // 
            this._applyButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this._applyButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._applyButton.Image = global::SyraVik.Workshop.Properties.Resources.Checked16x16;
            this._applyButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this._applyButton.Location = new System.Drawing.Point(6, 172);
            this._applyButton.Name = "_applyButton";
            this._applyButton.Size = new System.Drawing.Size(256, 24);
            this._applyButton.TabIndex = 2;
            this._applyButton.Text = "OK";
            this._applyButton.UseVisualStyleBackColor = true;
            this._applyButton.Click += new System.EventHandler(this.ApplyButtonOnClick);
            // 
            // _cancelButton
            // 
            this._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._cancelButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._cancelButton.Image = global::SyraVik.Workshop.Properties.Resources.CrossWithPadding16x16;
            this._cancelButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this._cancelButton.Location = new System.Drawing.Point(268, 172);
            this._cancelButton.Name = "_cancelButton";
            this._cancelButton.Size = new System.Drawing.Size(257, 24);
            this._cancelButton.TabIndex = 3;
            this._cancelButton.Text = "Отмена";
            this._cancelButton.UseVisualStyleBackColor = true;
            this._cancelButton.Click += new System.EventHandler(this.CancelButtonOnClick);
            // 
            // panel1
            // 
            this.panel1.AutoSize = true;
            this.panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.SetColumnSpan(this.panel1, 2);
            this.panel1.Controls.Add(this._dateTimeRange);
            this.panel1.Controls.Add(this._numericRange);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(6, 89);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(519, 77);
            this.panel1.TabIndex = 4;
            // 
            // _dateTimeRange
            // 
            this._dateTimeRange.AutoSize = true;
            this._dateTimeRange.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._dateTimeRange.ColumnCount = 2;
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.Dock = System.Windows.Forms.DockStyle.Fill;
            this._dateTimeRange.Location = new System.Drawing.Point(0, 0);
            this._dateTimeRange.Name = "_dateTimeRange";
            this._dateTimeRange.RowCount = 2;
            this._dateTimeRange.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._dateTimeRange.Size = new System.Drawing.Size(519, 77);
            this._dateTimeRange.TabIndex = 6;
            this._dateTimeRange.Visible = false;
            // 
            // _numericRange
            // 
            this._numericRange.AutoSize = true;
            this._numericRange.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._numericRange.ColumnCount = 2;
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.Dock = System.Windows.Forms.DockStyle.Fill;
            this._numericRange.Location = new System.Drawing.Point(0, 0);
            this._numericRange.Name = "_numericRange";
            this._numericRange.RowCount = 2;
            this._numericRange.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._numericRange.Size = new System.Drawing.Size(519, 77);
            this._numericRange.TabIndex = 5;
            this._numericRange.Visible = false;
            // 
            // FileWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(531, 202);
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "FileWindow";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Окно файла";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

    }
}
