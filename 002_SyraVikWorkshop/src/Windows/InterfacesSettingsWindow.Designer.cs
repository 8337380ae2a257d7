using System.Windows.Forms;

namespace SyraVik.Workshop.Windows
{
    partial class InterfacesSettingsWindow
    {
        /// <summary>
        /// Обязательная переменная конструктора.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Освободить все используемые ресурсы.
        /// </summary>
        /// <param name="disposing">истинно, если управляемый ресурс должен быть удален; иначе ложно.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Код, автоматически созданный конструктором форм Windows

        /// <summary>
        /// Требуемый метод для поддержки конструктора — не изменяйте 
        /// содержимое этого метода с помощью редактора кода.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(InterfacesSettingsWindow));
            this._mainTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this._interfaceCollectionTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this._addButton = new System.Windows.Forms.Button();
            this._removeButton = new System.Windows.Forms.Button();
            this._interfaceDataGridViewComponent = new SyraVik.Workshop.Components.InterfaceDataGridViewComponent();
            this.NumberColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ProtocolSyravikColumn = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.DecoderColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._interfaceSettingsTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this._applySettingsButton = new System.Windows.Forms.Button();
            this._cancelButton = new System.Windows.Forms.Button();
            this._canInterfaceComponent = new SyraVik.Workshop.Components.CanInterfaces.CanInterfaceComponent();
            this._mainTableLayoutPanel.SuspendLayout();
            this._interfaceCollectionTableLayoutPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._interfaceDataGridViewComponent)).BeginInit();
            this._interfaceSettingsTableLayoutPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // _mainTableLayoutPanel
            // 
            this._mainTableLayoutPanel.ColumnCount = 2;
            this._mainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._mainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._mainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this._mainTableLayoutPanel.Controls.Add(this._interfaceCollectionTableLayoutPanel, 0, 0);
            this._mainTableLayoutPanel.Controls.Add(this._interfaceSettingsTableLayoutPanel, 1, 0);
            this._mainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._mainTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this._mainTableLayoutPanel.Name = "_mainTableLayoutPanel";
            this._mainTableLayoutPanel.RowCount = 1;
            this._mainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._mainTableLayoutPanel.Size = new System.Drawing.Size(577, 353);
            this._mainTableLayoutPanel.TabIndex = 0;
            // 
            // _interfaceCollectionTableLayoutPanel
            // 
            this._interfaceCollectionTableLayoutPanel.ColumnCount = 2;
            this._interfaceCollectionTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._interfaceCollectionTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._interfaceCollectionTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this._interfaceCollectionTableLayoutPanel.Controls.Add(this._addButton, 0, 1);
            this._interfaceCollectionTableLayoutPanel.Controls.Add(this._removeButton, 1, 1);
            this._interfaceCollectionTableLayoutPanel.Controls.Add(this._interfaceDataGridViewComponent, 0, 0);
            this._interfaceCollectionTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._interfaceCollectionTableLayoutPanel.Location = new System.Drawing.Point(3, 3);
            this._interfaceCollectionTableLayoutPanel.Name = "_interfaceCollectionTableLayoutPanel";
            this._interfaceCollectionTableLayoutPanel.RowCount = 2;
            this._interfaceCollectionTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._interfaceCollectionTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this._interfaceCollectionTableLayoutPanel.Size = new System.Drawing.Size(282, 347);
            this._interfaceCollectionTableLayoutPanel.TabIndex = 0;
            // 
            // _addButton
            // 
            this._addButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._addButton.Image = global::SyraVik.Workshop.Properties.Resources.Plus16x16;
            this._addButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this._addButton.Location = new System.Drawing.Point(3, 321);
            this._addButton.Name = "_addButton";
            this._addButton.Size = new System.Drawing.Size(135, 23);
            this._addButton.TabIndex = 0;
            this._addButton.Text = "Добавить";
            this._addButton.UseVisualStyleBackColor = true;
            this._addButton.Click += new System.EventHandler(this.AddButtonOnClick);
            // 
            // _removeButton
            // 
            this._removeButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._removeButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._removeButton.Image = global::SyraVik.Workshop.Properties.Resources.CrossWithPadding16x16;
            this._removeButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this._removeButton.Location = new System.Drawing.Point(144, 321);
            this._removeButton.Name = "_removeButton";
            this._removeButton.Size = new System.Drawing.Size(135, 23);
            this._removeButton.TabIndex = 2;
            this._removeButton.Text = "Удалить";
            this._removeButton.UseVisualStyleBackColor = true;
            this._removeButton.Click += new System.EventHandler(this.RemoveButtonOnClick);
            // 
            // _interfaceDataGridViewComponent
            // 
            this._interfaceDataGridViewComponent.AllowUserToAddRows = false;
            this._interfaceDataGridViewComponent.AllowUserToDeleteRows = false;
            this._interfaceDataGridViewComponent.AllowUserToOrderColumns = true;
            this._interfaceDataGridViewComponent.AllowUserToResizeRows = false;
            this._interfaceDataGridViewComponent.BackgroundColor = System.Drawing.Color.White;
            this._interfaceDataGridViewComponent.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Consolas", 10F);
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this._interfaceDataGridViewComponent.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this._interfaceDataGridViewComponent.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._interfaceDataGridViewComponent.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.NumberColumn,
            this.ProtocolSyravikColumn,
            this.DecoderColumn});
            this._interfaceCollectionTableLayoutPanel.SetColumnSpan(this._interfaceDataGridViewComponent, 2);
            this._interfaceDataGridViewComponent.Dock = System.Windows.Forms.DockStyle.Fill;
            this._interfaceDataGridViewComponent.EnableHeadersVisualStyles = false;
            this._interfaceDataGridViewComponent.Font = new System.Drawing.Font("Consolas", 10F);
            this._interfaceDataGridViewComponent.GridColor = System.Drawing.Color.FromArgb(((int)(((byte)(244)))), ((int)(((byte)(244)))), ((int)(((byte)(244)))));
            this._interfaceDataGridViewComponent.Location = new System.Drawing.Point(0, 0);
            this._interfaceDataGridViewComponent.Margin = new System.Windows.Forms.Padding(0);
            this._interfaceDataGridViewComponent.Name = "_interfaceDataGridViewComponent";
            this._interfaceDataGridViewComponent.ReadOnly = true;
            this._interfaceDataGridViewComponent.RowHeadersVisible = false;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this._interfaceDataGridViewComponent.RowsDefaultCellStyle = dataGridViewCellStyle2;
            this._interfaceDataGridViewComponent.RowSelectedIndex = 0;
            this._interfaceDataGridViewComponent.RowTemplate.Height = 18;
            this._interfaceDataGridViewComponent.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._interfaceDataGridViewComponent.Size = new System.Drawing.Size(282, 318);
            this._interfaceDataGridViewComponent.TabIndex = 3;
            // 
            // NumberColumn
            // 
            this.NumberColumn.HeaderText = "#";
            this.NumberColumn.Name = "NumberColumn";
            this.NumberColumn.ReadOnly = true;
            this.NumberColumn.Width = 35;
            // 
            // ProtocolSyravikColumn
            // 
            this.ProtocolSyravikColumn.HeaderText = "SyraVik";
            this.ProtocolSyravikColumn.Name = "ProtocolSyravikColumn";
            this.ProtocolSyravikColumn.ReadOnly = true;
            this.ProtocolSyravikColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.ProtocolSyravikColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.ProtocolSyravikColumn.Width = 50;
            // 
            // DecoderColumn
            // 
            this.DecoderColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.DecoderColumn.HeaderText = "Декодер";
            this.DecoderColumn.Name = "DecoderColumn";
            this.DecoderColumn.ReadOnly = true;
            // 
            // _interfaceSettingsTableLayoutPanel
            // 
            this._interfaceSettingsTableLayoutPanel.ColumnCount = 2;
            this._interfaceSettingsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._interfaceSettingsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._interfaceSettingsTableLayoutPanel.Controls.Add(this._applySettingsButton, 0, 2);
            this._interfaceSettingsTableLayoutPanel.Controls.Add(this._cancelButton, 1, 2);
            this._interfaceSettingsTableLayoutPanel.Controls.Add(this._canInterfaceComponent, 0, 0);
            this._interfaceSettingsTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._interfaceSettingsTableLayoutPanel.Location = new System.Drawing.Point(291, 3);
            this._interfaceSettingsTableLayoutPanel.Name = "_interfaceSettingsTableLayoutPanel";
            this._interfaceSettingsTableLayoutPanel.RowCount = 3;
            this._interfaceSettingsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this._interfaceSettingsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._interfaceSettingsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this._interfaceSettingsTableLayoutPanel.Size = new System.Drawing.Size(283, 347);
            this._interfaceSettingsTableLayoutPanel.TabIndex = 1;
            // 
            // _applySettingsButton
            // 
            this._applySettingsButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this._applySettingsButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._applySettingsButton.Image = global::SyraVik.Workshop.Properties.Resources.Checked16x16;
            this._applySettingsButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this._applySettingsButton.Location = new System.Drawing.Point(3, 321);
            this._applySettingsButton.Name = "_applySettingsButton";
            this._applySettingsButton.Size = new System.Drawing.Size(135, 23);
            this._applySettingsButton.TabIndex = 0;
            this._applySettingsButton.Text = "OK";
            this._applySettingsButton.UseVisualStyleBackColor = true;
            this._applySettingsButton.Click += new System.EventHandler(this.ApplyButtonOnClick);
            // 
            // _cancelButton
            // 
            this._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._cancelButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._cancelButton.Image = global::SyraVik.Workshop.Properties.Resources.CrossWithPadding16x16;
            this._cancelButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this._cancelButton.Location = new System.Drawing.Point(144, 321);
            this._cancelButton.Name = "_cancelButton";
            this._cancelButton.Size = new System.Drawing.Size(136, 23);
            this._cancelButton.TabIndex = 1;
            this._cancelButton.Text = "Отмена";
            this._cancelButton.UseVisualStyleBackColor = true;
            this._cancelButton.Click += new System.EventHandler(this.CancelButtonOnClick);
            // 
            // _canInterfaceComponent
            // 
            this._canInterfaceComponent.AutoSize = true;
            this._canInterfaceComponent.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._canInterfaceComponent.ColumnCount = 4;
            this._interfaceSettingsTableLayoutPanel.SetColumnSpan(this._canInterfaceComponent, 2);
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.Dock = System.Windows.Forms.DockStyle.Fill;
            this._canInterfaceComponent.Location = new System.Drawing.Point(0, 0);
            this._canInterfaceComponent.Margin = new System.Windows.Forms.Padding(0);
            this._canInterfaceComponent.MinimumSize = new System.Drawing.Size(50, 25);
            this._canInterfaceComponent.Name = "_canInterfaceComponent";
            this._canInterfaceComponent.RowCount = 2;
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this._canInterfaceComponent.Size = new System.Drawing.Size(283, 84);
            this._canInterfaceComponent.TabIndex = 2;
            // 
            // InterfacesSettingsWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(577, 353);
            this.Controls.Add(this._mainTableLayoutPanel);
            this.DoubleBuffered = true;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "InterfacesSettingsWindow";
            this.Text = "Настройка интерфейсов";
            this._mainTableLayoutPanel.ResumeLayout(false);
            this._interfaceCollectionTableLayoutPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._interfaceDataGridViewComponent)).EndInit();
            this._interfaceSettingsTableLayoutPanel.ResumeLayout(false);
            this._interfaceSettingsTableLayoutPanel.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        private TableLayoutPanel _mainTableLayoutPanel;
        private TableLayoutPanel _interfaceCollectionTableLayoutPanel;
        private Button _addButton;
        private Button _removeButton;
        private TableLayoutPanel _interfaceSettingsTableLayoutPanel;
        private Button _applySettingsButton;
        private Button _cancelButton;

        private Components.InterfaceDataGridViewComponent _interfaceDataGridViewComponent;
        private Components.CanInterfaces.CanInterfaceComponent _canInterfaceComponent;
        private DataGridViewTextBoxColumn NumberColumn;
        private DataGridViewCheckBoxColumn ProtocolSyravikColumn;
        private DataGridViewTextBoxColumn DecoderColumn;
    }
}
