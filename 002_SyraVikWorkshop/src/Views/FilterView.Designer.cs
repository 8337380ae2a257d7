using System.ComponentModel;
using System.Windows.Forms;

using SyraVik.Workshop.Components;
using SyraVik.Workshop.Components.Filters;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Views
{
    partial class FilterView
    {
        /// <summary> 
        /// Обязательная переменная конструктора.
        /// </summary>
        private IContainer components = null;

        /// <summary> 
        /// Освободить все используемые ресурсы.
        /// </summary>
        /// <param name="disposing">истинно, если управляемый ресурс должен быть удален; иначе ложно.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Код, автоматически созданный конструктором компонентов

        /// <summary> 
        /// Требуемый метод для поддержки конструктора — не изменяйте 
        /// содержимое этого метода с помощью редактора кода.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FilterView));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.ControlToolStrip = new System.Windows.Forms.ToolStrip();
            this._enableToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._addFilterDropDownButton = new System.Windows.Forms.ToolStripDropDownButton();
            this._generalFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._systemFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._applicationFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._motorFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._bootFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._objectFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._infoFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._fileFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._deleteFilterToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._updateToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this._saveToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._loadToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._mainFilterTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.IntermediateTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.DropButton = new System.Windows.Forms.Button();
            this.RiseTopButton = new System.Windows.Forms.Button();
            this.RiseButton = new System.Windows.Forms.Button();
            this.DropDownButton = new System.Windows.Forms.Button();
            this.AutoHideButton = new System.Windows.Forms.Button();
            this._filterSettingsComponent = new SyraVik.Workshop.Components.Filters.FilterSettingsComponent();
            this._filterDataGridViewComponent = new SyraVik.Workshop.Components.FilterDataGridViewComponent();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewCheckBoxColumn1 = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ControlToolStrip.SuspendLayout();
            this._mainFilterTableLayoutPanel.SuspendLayout();
            this.IntermediateTableLayoutPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._filterDataGridViewComponent)).BeginInit();
            this.SuspendLayout();
            // 
            // ControlToolStrip
            // 
            this.ControlToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._enableToolStripButton,
            this._addFilterDropDownButton,
            this._deleteFilterToolStripButton,
            this._updateToolStripButton,
            this.toolStripSeparator1,
            this._saveToolStripButton,
            this._loadToolStripButton});
            this.ControlToolStrip.Location = new System.Drawing.Point(0, 0);
            this.ControlToolStrip.Name = "ControlToolStrip";
            this.ControlToolStrip.Size = new System.Drawing.Size(750, 25);
            this.ControlToolStrip.TabIndex = 2;
            this.ControlToolStrip.Text = "toolStrip1";
            // 
            // _enableToolStripButton
            // 
            this._enableToolStripButton.CheckOnClick = true;
            this._enableToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._enableToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Checked16x16;
            this._enableToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._enableToolStripButton.Name = "_enableToolStripButton";
            this._enableToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._enableToolStripButton.Text = "Включить фильтры";
            // 
            // _addFilterDropDownButton
            // 
            this._addFilterDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this._addFilterDropDownButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._generalFilterToolStripMenuItem,
            this._systemFilterToolStripMenuItem,
            this._applicationFilterToolStripMenuItem,
            this._motorFilterToolStripMenuItem,
            this._bootFilterToolStripMenuItem,
            this._objectFilterToolStripMenuItem,
            this._infoFilterToolStripMenuItem,
            this._fileFilterToolStripMenuItem});
            this._addFilterDropDownButton.Image = ((System.Drawing.Image)(resources.GetObject("_addFilterDropDownButton.Image")));
            this._addFilterDropDownButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._addFilterDropDownButton.Name = "_addFilterDropDownButton";
            this._addFilterDropDownButton.Size = new System.Drawing.Size(116, 22);
            this._addFilterDropDownButton.Text = "Добавить фильтр";
            // 
            // _generalFilterToolStripMenuItem
            // 
            this._generalFilterToolStripMenuItem.Name = "_generalFilterToolStripMenuItem";
            this._generalFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._generalFilterToolStripMenuItem.Text = "Общий (Gen)";
            // 
            // _systemFilterToolStripMenuItem
            // 
            this._systemFilterToolStripMenuItem.Name = "_systemFilterToolStripMenuItem";
            this._systemFilterToolStripMenuItem.ShowShortcutKeys = false;
            this._systemFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._systemFilterToolStripMenuItem.Text = "Системный (Sys)";
            // 
            // _applicationFilterToolStripMenuItem
            // 
            this._applicationFilterToolStripMenuItem.Name = "_applicationFilterToolStripMenuItem";
            this._applicationFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._applicationFilterToolStripMenuItem.Text = "Приложения (App)";
            // 
            // _motorFilterToolStripMenuItem
            // 
            this._motorFilterToolStripMenuItem.Name = "_motorFilterToolStripMenuItem";
            this._motorFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._motorFilterToolStripMenuItem.Text = "Привода (Motor)";
            // 
            // _bootFilterToolStripMenuItem
            // 
            this._bootFilterToolStripMenuItem.Name = "_bootFilterToolStripMenuItem";
            this._bootFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._bootFilterToolStripMenuItem.Text = "Загрузочный (Boot)";
            // 
            // _objectFilterToolStripMenuItem
            // 
            this._objectFilterToolStripMenuItem.Name = "_objectFilterToolStripMenuItem";
            this._objectFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._objectFilterToolStripMenuItem.Text = "Объектный (Obj)";
            // 
            // _infoFilterToolStripMenuItem
            // 
            this._infoFilterToolStripMenuItem.Name = "_infoFilterToolStripMenuItem";
            this._infoFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._infoFilterToolStripMenuItem.Text = "Информационный (Info)";
            // 
            // _fileFilterToolStripMenuItem
            // 
            this._fileFilterToolStripMenuItem.Name = "_fileFilterToolStripMenuItem";
            this._fileFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._fileFilterToolStripMenuItem.Text = "Файловый (File)";
            // 
            // _deleteFilterToolStripButton
            // 
            this._deleteFilterToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._deleteFilterToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Close16x16;
            this._deleteFilterToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._deleteFilterToolStripButton.Name = "_deleteFilterToolStripButton";
            this._deleteFilterToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._deleteFilterToolStripButton.Text = "toolStripButton2";
            // 
            // _updateToolStripButton
            // 
            this._updateToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this._updateToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("_updateToolStripButton.Image")));
            this._updateToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._updateToolStripButton.Name = "_updateToolStripButton";
            this._updateToolStripButton.Size = new System.Drawing.Size(65, 22);
            this._updateToolStripButton.Text = "Обновить";
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // _saveToolStripButton
            // 
            this._saveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._saveToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Upload16x16;
            this._saveToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._saveToolStripButton.Name = "_saveToolStripButton";
            this._saveToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._saveToolStripButton.Text = "Сохранить фильтры";
            // 
            // _loadToolStripButton
            // 
            this._loadToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._loadToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Download16x16;
            this._loadToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._loadToolStripButton.Name = "_loadToolStripButton";
            this._loadToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._loadToolStripButton.Text = "Загрузить фильтры";
            // 
            // _mainFilterTableLayoutPanel
            // 
            this._mainFilterTableLayoutPanel.ColumnCount = 3;
            this._mainFilterTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._mainFilterTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16F));
            this._mainFilterTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200F));
            this._mainFilterTableLayoutPanel.Controls.Add(this.IntermediateTableLayoutPanel, 1, 0);
            this._mainFilterTableLayoutPanel.Controls.Add(this._filterSettingsComponent, 2, 0);
            this._mainFilterTableLayoutPanel.Controls.Add(this._filterDataGridViewComponent, 0, 0);
            this._mainFilterTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._mainFilterTableLayoutPanel.Location = new System.Drawing.Point(0, 25);
            this._mainFilterTableLayoutPanel.Name = "_mainFilterTableLayoutPanel";
            this._mainFilterTableLayoutPanel.RowCount = 1;
            this._mainFilterTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._mainFilterTableLayoutPanel.Size = new System.Drawing.Size(750, 406);
            this._mainFilterTableLayoutPanel.TabIndex = 3;
            // 
            // IntermediateTableLayoutPanel
            // 
            this.IntermediateTableLayoutPanel.AllowDrop = true;
            this.IntermediateTableLayoutPanel.AutoSize = true;
            this.IntermediateTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.IntermediateTableLayoutPanel.ColumnCount = 1;
            this.IntermediateTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.IntermediateTableLayoutPanel.Controls.Add(this.DropButton, 0, 4);
            this.IntermediateTableLayoutPanel.Controls.Add(this.RiseTopButton, 0, 2);
            this.IntermediateTableLayoutPanel.Controls.Add(this.RiseButton, 0, 3);
            this.IntermediateTableLayoutPanel.Controls.Add(this.DropDownButton, 0, 5);
            this.IntermediateTableLayoutPanel.Controls.Add(this.AutoHideButton, 0, 0);
            this.IntermediateTableLayoutPanel.Cursor = System.Windows.Forms.Cursors.SizeWE;
            this.IntermediateTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.IntermediateTableLayoutPanel.Location = new System.Drawing.Point(534, 0);
            this.IntermediateTableLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
            this.IntermediateTableLayoutPanel.Name = "IntermediateTableLayoutPanel";
            this.IntermediateTableLayoutPanel.RowCount = 7;
            this.IntermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this.IntermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.IntermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this.IntermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this.IntermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this.IntermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this.IntermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.IntermediateTableLayoutPanel.Size = new System.Drawing.Size(16, 406);
            this.IntermediateTableLayoutPanel.TabIndex = 1;
            this.IntermediateTableLayoutPanel.MouseDown += new System.Windows.Forms.MouseEventHandler(this.IntermediateTableLayoutPanelMouseDown);
            this.IntermediateTableLayoutPanel.MouseUp += new System.Windows.Forms.MouseEventHandler(this.IntermediateTableLayoutPanelMouseUp);
            // 
            // DropButton
            // 
            this.DropButton.AutoSize = true;
            this.DropButton.BackColor = System.Drawing.Color.Transparent;
            this.DropButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.DownArrow16x16;
            this.DropButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.DropButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.DropButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.DropButton.Enabled = false;
            this.DropButton.Location = new System.Drawing.Point(0, 212);
            this.DropButton.Margin = new System.Windows.Forms.Padding(0);
            this.DropButton.Name = "DropButton";
            this.DropButton.Size = new System.Drawing.Size(16, 18);
            this.DropButton.TabIndex = 0;
            this.DropButton.UseVisualStyleBackColor = false;
            this.DropButton.Click += new System.EventHandler(this.DropButtonOnClick);
            // 
            // RiseTopButton
            // 
            this.RiseTopButton.AutoSize = true;
            this.RiseTopButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.RiseTopButton.BackColor = System.Drawing.Color.Transparent;
            this.RiseTopButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.TwoUpArrow16x16;
            this.RiseTopButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.RiseTopButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.RiseTopButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.RiseTopButton.Enabled = false;
            this.RiseTopButton.Location = new System.Drawing.Point(0, 176);
            this.RiseTopButton.Margin = new System.Windows.Forms.Padding(0);
            this.RiseTopButton.Name = "RiseTopButton";
            this.RiseTopButton.Size = new System.Drawing.Size(16, 18);
            this.RiseTopButton.TabIndex = 1;
            this.RiseTopButton.UseVisualStyleBackColor = false;
            this.RiseTopButton.Click += new System.EventHandler(this.RiseTopButtonOnClick);
            // 
            // RiseButton
            // 
            this.RiseButton.AutoSize = true;
            this.RiseButton.BackColor = System.Drawing.Color.Transparent;
            this.RiseButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.UpArrow16x16;
            this.RiseButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.RiseButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.RiseButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.RiseButton.Enabled = false;
            this.RiseButton.Location = new System.Drawing.Point(0, 194);
            this.RiseButton.Margin = new System.Windows.Forms.Padding(0);
            this.RiseButton.Name = "RiseButton";
            this.RiseButton.Size = new System.Drawing.Size(16, 18);
            this.RiseButton.TabIndex = 2;
            this.RiseButton.UseVisualStyleBackColor = false;
            this.RiseButton.Click += new System.EventHandler(this.RiseButtonOnClick);
            // 
            // DropDownButton
            // 
            this.DropDownButton.AutoSize = true;
            this.DropDownButton.BackColor = System.Drawing.Color.Transparent;
            this.DropDownButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.TwoDownArrow16x16;
            this.DropDownButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.DropDownButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.DropDownButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.DropDownButton.Enabled = false;
            this.DropDownButton.Location = new System.Drawing.Point(0, 230);
            this.DropDownButton.Margin = new System.Windows.Forms.Padding(0);
            this.DropDownButton.Name = "DropDownButton";
            this.DropDownButton.Size = new System.Drawing.Size(16, 18);
            this.DropDownButton.TabIndex = 3;
            this.DropDownButton.UseVisualStyleBackColor = false;
            this.DropDownButton.Click += new System.EventHandler(this.DropDownButtonOnClick);
            // 
            // AutoHideButton
            // 
            this.AutoHideButton.BackColor = System.Drawing.Color.Transparent;
            this.AutoHideButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.PushPin16x16;
            this.AutoHideButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.AutoHideButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.AutoHideButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.AutoHideButton.Location = new System.Drawing.Point(0, 0);
            this.AutoHideButton.Margin = new System.Windows.Forms.Padding(0);
            this.AutoHideButton.Name = "AutoHideButton";
            this.AutoHideButton.Size = new System.Drawing.Size(16, 18);
            this.AutoHideButton.TabIndex = 4;
            this.AutoHideButton.UseVisualStyleBackColor = false;
            // 
            // _filterSettingsComponent
            // 
            this._filterSettingsComponent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._filterSettingsComponent.Dock = System.Windows.Forms.DockStyle.Fill;
            this._filterSettingsComponent.Filter = null;
            this._filterSettingsComponent.Location = new System.Drawing.Point(553, 3);
            this._filterSettingsComponent.Name = "_filterSettingsComponent";
            this._filterSettingsComponent.Size = new System.Drawing.Size(194, 400);
            this._filterSettingsComponent.TabIndex = 2;
            // 
            // _filterDataGridViewComponent
            // 
            this._filterDataGridViewComponent.AllowUserToAddRows = false;
            this._filterDataGridViewComponent.AllowUserToDeleteRows = false;
            this._filterDataGridViewComponent.AllowUserToOrderColumns = true;
            this._filterDataGridViewComponent.AllowUserToResizeRows = false;
            this._filterDataGridViewComponent.BackgroundColor = System.Drawing.Color.White;
            this._filterDataGridViewComponent.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Consolas", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this._filterDataGridViewComponent.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this._filterDataGridViewComponent.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._filterDataGridViewComponent.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn1,
            this.dataGridViewCheckBoxColumn1,
            this.dataGridViewTextBoxColumn2,
            this.dataGridViewTextBoxColumn3});
            this._filterDataGridViewComponent.Dock = System.Windows.Forms.DockStyle.Fill;
            this._filterDataGridViewComponent.EnableHeadersVisualStyles = false;
            this._filterDataGridViewComponent.Font = new System.Drawing.Font("Consolas", 10F);
            this._filterDataGridViewComponent.GridColor = System.Drawing.Color.FromArgb(((int)(((byte)(244)))), ((int)(((byte)(244)))), ((int)(((byte)(244)))));
            this._filterDataGridViewComponent.Location = new System.Drawing.Point(3, 3);
            this._filterDataGridViewComponent.Name = "_filterDataGridViewComponent";
            this._filterDataGridViewComponent.ReadOnly = true;
            this._filterDataGridViewComponent.RowHeadersVisible = false;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this._filterDataGridViewComponent.RowsDefaultCellStyle = dataGridViewCellStyle2;
            this._filterDataGridViewComponent.RowSelectedIndex = 0;
            this._filterDataGridViewComponent.RowTemplate.Height = 18;
            this._filterDataGridViewComponent.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._filterDataGridViewComponent.Size = new System.Drawing.Size(528, 400);
            this._filterDataGridViewComponent.TabIndex = 3;
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.HeaderText = "#";
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            this.dataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.dataGridViewTextBoxColumn1.Width = 20;
            // 
            // dataGridViewCheckBoxColumn1
            // 
            this.dataGridViewCheckBoxColumn1.HeaderText = "Статус";
            this.dataGridViewCheckBoxColumn1.Name = "dataGridViewCheckBoxColumn1";
            this.dataGridViewCheckBoxColumn1.ReadOnly = true;
            this.dataGridViewCheckBoxColumn1.Width = 60;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.HeaderText = "Тип";
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            this.dataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.dataGridViewTextBoxColumn2.Width = 80;
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn3.HeaderText = "Наименование";
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            this.dataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // FilterView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._mainFilterTableLayoutPanel);
            this.Controls.Add(this.ControlToolStrip);
            this.DoubleBuffered = true;
            this.Name = "FilterView";
            this.Size = new System.Drawing.Size(750, 431);
            this.ControlToolStrip.ResumeLayout(false);
            this.ControlToolStrip.PerformLayout();
            this._mainFilterTableLayoutPanel.ResumeLayout(false);
            this._mainFilterTableLayoutPanel.PerformLayout();
            this.IntermediateTableLayoutPanel.ResumeLayout(false);
            this.IntermediateTableLayoutPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._filterDataGridViewComponent)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
        private TableLayoutPanel _mainFilterTableLayoutPanel;
        private TableLayoutPanel IntermediateTableLayoutPanel;
        private Button DropButton;
        private Button RiseTopButton;
        private Button RiseButton;
        private Button DropDownButton;
        private Button AutoHideButton;
        private FilterSettingsComponent _filterSettingsComponent;
        private FilterDataGridViewComponent _filterDataGridViewComponent;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewCheckBoxColumn dataGridViewCheckBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private FilterManager _filterManager;
        private bool _isInitialized;
        private ToolStrip ControlToolStrip;
        private ToolStripButton _enableToolStripButton;
        private ToolStripDropDownButton _addFilterDropDownButton;
        private ToolStripMenuItem _generalFilterToolStripMenuItem;
        private ToolStripMenuItem _systemFilterToolStripMenuItem;
        private ToolStripMenuItem _applicationFilterToolStripMenuItem;
        private ToolStripMenuItem _motorFilterToolStripMenuItem;
        private ToolStripMenuItem _bootFilterToolStripMenuItem;
        private ToolStripMenuItem _objectFilterToolStripMenuItem;
        private ToolStripMenuItem _infoFilterToolStripMenuItem;
        private ToolStripMenuItem _fileFilterToolStripMenuItem;
        private ToolStripButton _deleteFilterToolStripButton;
        private ToolStripButton _updateToolStripButton;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripButton _saveToolStripButton;
        private ToolStripButton _loadToolStripButton;
        private bool _autoHideSettingsPanel;
    }
}
