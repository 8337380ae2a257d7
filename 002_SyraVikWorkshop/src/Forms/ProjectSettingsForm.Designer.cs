namespace SyraVik.Workshop.Forms
{
    partial class ProjectSettingsForm
    {
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.TextBox PortLabelTextBox;
        private System.Windows.Forms.TextBox TimeInterfaceLabelTextBox;
        private System.Windows.Forms.TextBox TimeControllerLabelTextBox;
        private System.Windows.Forms.ComboBox TimeInterfaceComboBox;
        private System.Windows.Forms.TextBox PortTextBox;
        private System.Windows.Forms.MaskedTextBox TimeControllerMaskedTextBox;
        private System.Windows.Forms.TextBox CollectionCANLabelTextBox;
        private System.Windows.Forms.Button OpenCANInterfaceCollectionSettingsButton;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.PortLabelTextBox = new System.Windows.Forms.TextBox();
            this.TimeInterfaceLabelTextBox = new System.Windows.Forms.TextBox();
            this.TimeControllerLabelTextBox = new System.Windows.Forms.TextBox();
            this.TimeInterfaceComboBox = new System.Windows.Forms.ComboBox();
            this.PortTextBox = new System.Windows.Forms.TextBox();
            this.TimeControllerMaskedTextBox = new System.Windows.Forms.MaskedTextBox();
            this.CollectionCANLabelTextBox = new System.Windows.Forms.TextBox();
            this.OpenCANInterfaceCollectionSettingsButton = new System.Windows.Forms.Button();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Controls.Add(this.PortLabelTextBox, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.TimeInterfaceLabelTextBox, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.TimeControllerLabelTextBox, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.TimeInterfaceComboBox, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.PortTextBox, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.TimeControllerMaskedTextBox, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.CollectionCANLabelTextBox, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.OpenCANInterfaceCollectionSettingsButton, 1, 3);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.Padding = new System.Windows.Forms.Padding(5, 0, 5, 0);
            this.tableLayoutPanel1.RowCount = 6;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(730, 148);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // PortLabelTextBox
            // 
            this.PortLabelTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.PortLabelTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PortLabelTextBox.Location = new System.Drawing.Point(8, 3);
            this.PortLabelTextBox.Multiline = true;
            this.PortLabelTextBox.Name = "PortLabelTextBox";
            this.PortLabelTextBox.ReadOnly = true;
            this.PortLabelTextBox.Size = new System.Drawing.Size(354, 22);
            this.PortLabelTextBox.TabIndex = 0;
            this.PortLabelTextBox.Text = "Порт TCP";
            // 
            // TimeInterfaceLabelTextBox
            // 
            this.TimeInterfaceLabelTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.TimeInterfaceLabelTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TimeInterfaceLabelTextBox.Location = new System.Drawing.Point(8, 31);
            this.TimeInterfaceLabelTextBox.Multiline = true;
            this.TimeInterfaceLabelTextBox.Name = "TimeInterfaceLabelTextBox";
            this.TimeInterfaceLabelTextBox.ReadOnly = true;
            this.TimeInterfaceLabelTextBox.Size = new System.Drawing.Size(354, 25);
            this.TimeInterfaceLabelTextBox.TabIndex = 2;
            this.TimeInterfaceLabelTextBox.Text = "Номер интерфейса времени (Номер сети CAN)";
            // 
            // TimeControllerLabelTextBox
            // 
            this.TimeControllerLabelTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TimeControllerLabelTextBox.Location = new System.Drawing.Point(8, 62);
            this.TimeControllerLabelTextBox.Multiline = true;
            this.TimeControllerLabelTextBox.Name = "TimeControllerLabelTextBox";
            this.TimeControllerLabelTextBox.ReadOnly = true;
            this.TimeControllerLabelTextBox.Size = new System.Drawing.Size(354, 22);
            this.TimeControllerLabelTextBox.TabIndex = 4;
            this.TimeControllerLabelTextBox.Text = "Номер контроллера времени (адресс ~ FC)";
            // 
            // TimeInterfaceComboBox
            // 
            this.TimeInterfaceComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TimeInterfaceComboBox.FormattingEnabled = true;
            this.TimeInterfaceComboBox.Location = new System.Drawing.Point(368, 31);
            this.TimeInterfaceComboBox.Name = "TimeInterfaceComboBox";
            this.TimeInterfaceComboBox.Size = new System.Drawing.Size(354, 24);
            this.TimeInterfaceComboBox.TabIndex = 7;
            // 
            // PortTextBox
            // 
            this.PortTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PortTextBox.Location = new System.Drawing.Point(368, 3);
            this.PortTextBox.Name = "PortTextBox";
            this.PortTextBox.Size = new System.Drawing.Size(354, 22);
            this.PortTextBox.TabIndex = 8;
            this.PortTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // TimeControllerMaskedTextBox
            // 
            this.TimeControllerMaskedTextBox.AsciiOnly = true;
            this.TimeControllerMaskedTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TimeControllerMaskedTextBox.InsertKeyMode = System.Windows.Forms.InsertKeyMode.Overwrite;
            this.TimeControllerMaskedTextBox.Location = new System.Drawing.Point(368, 62);
            this.TimeControllerMaskedTextBox.Mask = "&&";
            this.TimeControllerMaskedTextBox.Name = "TimeControllerMaskedTextBox";
            this.TimeControllerMaskedTextBox.Size = new System.Drawing.Size(354, 22);
            this.TimeControllerMaskedTextBox.TabIndex = 9;
            this.TimeControllerMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // CollectionCANLabelTextBox
            // 
            this.CollectionCANLabelTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.CollectionCANLabelTextBox.Location = new System.Drawing.Point(8, 90);
            this.CollectionCANLabelTextBox.Multiline = true;
            this.CollectionCANLabelTextBox.Name = "CollectionCANLabelTextBox";
            this.CollectionCANLabelTextBox.ReadOnly = true;
            this.CollectionCANLabelTextBox.Size = new System.Drawing.Size(354, 29);
            this.CollectionCANLabelTextBox.TabIndex = 10;
            this.CollectionCANLabelTextBox.Text = "Настройка интерфейсов (CAN\'ов)";
            // 
            // OpenCANInterfaceCollectionSettingsButton
            // 
            this.OpenCANInterfaceCollectionSettingsButton.AutoSize = true;
            this.OpenCANInterfaceCollectionSettingsButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.OpenCANInterfaceCollectionSettingsButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.OpenCANInterfaceCollectionSettingsButton.Location = new System.Drawing.Point(368, 90);
            this.OpenCANInterfaceCollectionSettingsButton.Name = "OpenCANInterfaceCollectionSettingsButton";
            this.OpenCANInterfaceCollectionSettingsButton.Size = new System.Drawing.Size(354, 29);
            this.OpenCANInterfaceCollectionSettingsButton.TabIndex = 11;
            this.OpenCANInterfaceCollectionSettingsButton.Text = "Настройка";
            this.OpenCANInterfaceCollectionSettingsButton.UseVisualStyleBackColor = true;
            // 
            // ProjectSettingsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.ClientSize = new System.Drawing.Size(730, 148);
            this.Controls.Add(this.tableLayoutPanel1);
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(1920, 1080);
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(480, 195);
            this.Name = "ProjectSettingsForm";
            this.Text = "Настройки проекта";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
