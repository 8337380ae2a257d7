using System.Windows.Forms;
using SyraVik.Workshop.Components;
using SyraVik.Workshop.Components.Filters;

namespace SyraVik.Workshop.Views
{
	partial class FilterViewTest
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
		    System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FilterViewTest));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            this.ControlToolStrip = new System.Windows.Forms.ToolStrip();
            this._enableFiltersToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._addFilterDropDownButton = new System.Windows.Forms.ToolStripDropDownButton();
            this._generalFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._systemFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._applicationFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._bootFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._objectFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._infoFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._fileFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._deleteFilterToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._updateToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this._saveFiltersToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._loadFiltersToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._motorFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._tableLayoutPanelWithSeparator = new SyraVik.Workshop.Components.TableLayoutPanelWithSeparator();
            this._filterSettingsComponent = new SyraVik.Workshop.Components.Filters.FilterSettingsComponent();
            this._intermediateTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this._dropFilterButton = new System.Windows.Forms.Button();
            this._riseTopFilterButton = new System.Windows.Forms.Button();
            this._riseFilterButton = new System.Windows.Forms.Button();
            this._dropDownFilterButton = new System.Windows.Forms.Button();
            this._autoHideSettingsPanelButton = new System.Windows.Forms.Button();
            this._filterDataGridView = new SyraVik.Workshop.Components.FilterDataGridView();
            this.NumberColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.EnabledProtocolSyravikColumn = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.TypeColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.LabelColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ControlToolStrip.SuspendLayout();
            this._tableLayoutPanelWithSeparator.SuspendLayout();
            this._intermediateTableLayoutPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._filterDataGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // ControlToolStrip
            // 
            this.ControlToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._enableFiltersToolStripButton,
            this._addFilterDropDownButton,
            this._deleteFilterToolStripButton,
            this._updateToolStripButton,
            this.toolStripSeparator1,
            this._saveFiltersToolStripButton,
            this._loadFiltersToolStripButton});
            this.ControlToolStrip.Location = new System.Drawing.Point(0, 0);
            this.ControlToolStrip.Name = "ControlToolStrip";
            this.ControlToolStrip.Size = new System.Drawing.Size(1008, 25);
            this.ControlToolStrip.TabIndex = 4;
            this.ControlToolStrip.Text = "toolStrip1";
            // 
            // _enableFiltersToolStripButton
            // 
            this._enableFiltersToolStripButton.CheckOnClick = true;
            this._enableFiltersToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._enableFiltersToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Checked16x16;
            this._enableFiltersToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._enableFiltersToolStripButton.Name = "_enableFiltersToolStripButton";
            this._enableFiltersToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._enableFiltersToolStripButton.Text = "Включить фильтры";
            this._enableFiltersToolStripButton.Click += new System.EventHandler(this.EnableFiltersToolStripButtonOnClick);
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
            this._addFilterDropDownButton.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.AddFilterDropDownButtonOnDropDownItemClicked);
            // 
            // _generalFilterToolStripMenuItem
            // 
            this._generalFilterToolStripMenuItem.Name = "_generalFilterToolStripMenuItem";
            this._generalFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._generalFilterToolStripMenuItem.Text = "Общий (Gen)";
            this._generalFilterToolStripMenuItem.Click += new System.EventHandler(this.GeneralFilterToolStripMenuItemOnClick);
            // 
            // _systemFilterToolStripMenuItem
            // 
            this._systemFilterToolStripMenuItem.Name = "_systemFilterToolStripMenuItem";
            this._systemFilterToolStripMenuItem.ShowShortcutKeys = false;
            this._systemFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._systemFilterToolStripMenuItem.Text = "Системный (Sys)";
            this._systemFilterToolStripMenuItem.Click += new System.EventHandler(this.SystemFilterToolStripMenuItemOnClick);
            // 
            // _applicationFilterToolStripMenuItem
            // 
            this._applicationFilterToolStripMenuItem.Name = "_applicationFilterToolStripMenuItem";
            this._applicationFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._applicationFilterToolStripMenuItem.Text = "Приложения (App)";
            this._applicationFilterToolStripMenuItem.Click += new System.EventHandler(this.ApplicationFilterToolStripMenuItemOnClick);
            // 
            // _bootFilterToolStripMenuItem
            // 
            this._bootFilterToolStripMenuItem.Name = "_bootFilterToolStripMenuItem";
            this._bootFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._bootFilterToolStripMenuItem.Text = "Загрузочный (Boot)";
            this._bootFilterToolStripMenuItem.Click += new System.EventHandler(this.BootFilterToolStripMenuItemOnClick);
            // 
            // _objectFilterToolStripMenuItem
            // 
            this._objectFilterToolStripMenuItem.Name = "_objectFilterToolStripMenuItem";
            this._objectFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._objectFilterToolStripMenuItem.Text = "Объектный (Obj)";
            this._objectFilterToolStripMenuItem.Click += new System.EventHandler(this.ObjectFilterToolStripMenuItemOnClick);
            // 
            // _infoFilterToolStripMenuItem
            // 
            this._infoFilterToolStripMenuItem.Name = "_infoFilterToolStripMenuItem";
            this._infoFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._infoFilterToolStripMenuItem.Text = "Информационный (Info)";
            this._infoFilterToolStripMenuItem.Click += new System.EventHandler(this.InfoFilterToolStripMenuItemOnClick);
            // 
            // _fileFilterToolStripMenuItem
            // 
            this._fileFilterToolStripMenuItem.Name = "_fileFilterToolStripMenuItem";
            this._fileFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._fileFilterToolStripMenuItem.Text = "Файловый (File)";
            this._fileFilterToolStripMenuItem.Click += new System.EventHandler(this.FileFilterToolStripMenuItemOnClick);
            // 
            // _deleteFilterToolStripButton
            // 
            this._deleteFilterToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._deleteFilterToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Close16x16;
            this._deleteFilterToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._deleteFilterToolStripButton.Name = "_deleteFilterToolStripButton";
            this._deleteFilterToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._deleteFilterToolStripButton.Text = "Удалить";
            this._deleteFilterToolStripButton.Click += new System.EventHandler(this.DeleteFilterToolStripButtonOnClick);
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
            // _saveFiltersToolStripButton
            // 
            this._saveFiltersToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._saveFiltersToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Upload16x16;
            this._saveFiltersToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._saveFiltersToolStripButton.Name = "_saveFiltersToolStripButton";
            this._saveFiltersToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._saveFiltersToolStripButton.Text = "Сохранить фильтры";
            this._saveFiltersToolStripButton.Click += new System.EventHandler(this.SaveFiltersToolStripButtonOnClick);
            // 
            // _loadFiltersToolStripButton
            // 
            this._loadFiltersToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._loadFiltersToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Download16x16;
            this._loadFiltersToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._loadFiltersToolStripButton.Name = "_loadFiltersToolStripButton";
            this._loadFiltersToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._loadFiltersToolStripButton.Text = "Загрузить фильтры";
            this._loadFiltersToolStripButton.Click += new System.EventHandler(this.LoadFiltersToolStripButtonOnClick);
            // 
            // _motorFilterToolStripMenuItem
            // 
            this._motorFilterToolStripMenuItem.Name = "_motorFilterToolStripMenuItem";
            this._motorFilterToolStripMenuItem.Size = new System.Drawing.Size(211, 22);
            this._motorFilterToolStripMenuItem.Text = "Привода (Motor)";
            this._motorFilterToolStripMenuItem.Click += new System.EventHandler(this.MotorFilterToolStripButtonOnClick);
            // 
            // _tableLayoutPanelWithSeparator
            // 
            this._tableLayoutPanelWithSeparator.ColumnCount = 3;
            this._tableLayoutPanelWithSeparator.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._tableLayoutPanelWithSeparator.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this._tableLayoutPanelWithSeparator.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.00001F));
            this._tableLayoutPanelWithSeparator.Controls.Add(this._filterSettingsComponent, 2, 0);
            this._tableLayoutPanelWithSeparator.Controls.Add(this._intermediateTableLayoutPanel, 1, 0);
            this._tableLayoutPanelWithSeparator.Controls.Add(this._filterDataGridView, 0, 0);
            this._tableLayoutPanelWithSeparator.Dock = System.Windows.Forms.DockStyle.Fill;
            this._tableLayoutPanelWithSeparator.FirstColumnMinWidth = 30F;
            this._tableLayoutPanelWithSeparator.Location = new System.Drawing.Point(0, 25);
            this._tableLayoutPanelWithSeparator.Name = "_tableLayoutPanelWithSeparator";
            this._tableLayoutPanelWithSeparator.RowCount = 1;
            this._tableLayoutPanelWithSeparator.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tableLayoutPanelWithSeparator.SecondColumnMinWidth = 10F;
            this._tableLayoutPanelWithSeparator.SeparatorPanel = this._intermediateTableLayoutPanel;
            this._tableLayoutPanelWithSeparator.Size = new System.Drawing.Size(1008, 408);
            this._tableLayoutPanelWithSeparator.TabIndex = 5;
            // 
            // _filterSettingsComponent
            // 
            this._filterSettingsComponent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._filterSettingsComponent.Dock = System.Windows.Forms.DockStyle.Fill;
            this._filterSettingsComponent.Filter = null;
            this._filterSettingsComponent.Location = new System.Drawing.Point(516, 3);
            this._filterSettingsComponent.Name = "_filterSettingsComponent";
            this._filterSettingsComponent.Size = new System.Drawing.Size(489, 402);
            this._filterSettingsComponent.TabIndex = 6;
            // 
            // _intermediateTableLayoutPanel
            // 
            this._intermediateTableLayoutPanel.AllowDrop = true;
            this._intermediateTableLayoutPanel.AutoSize = true;
            this._intermediateTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._intermediateTableLayoutPanel.ColumnCount = 1;
            this._intermediateTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._intermediateTableLayoutPanel.Controls.Add(this._dropFilterButton, 0, 4);
            this._intermediateTableLayoutPanel.Controls.Add(this._riseTopFilterButton, 0, 2);
            this._intermediateTableLayoutPanel.Controls.Add(this._riseFilterButton, 0, 3);
            this._intermediateTableLayoutPanel.Controls.Add(this._dropDownFilterButton, 0, 5);
            this._intermediateTableLayoutPanel.Controls.Add(this._autoHideSettingsPanelButton, 0, 0);
            this._intermediateTableLayoutPanel.Cursor = System.Windows.Forms.Cursors.SizeWE;
            this._intermediateTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._intermediateTableLayoutPanel.Location = new System.Drawing.Point(493, 0);
            this._intermediateTableLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
            this._intermediateTableLayoutPanel.Name = "_intermediateTableLayoutPanel";
            this._intermediateTableLayoutPanel.RowCount = 7;
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._intermediateTableLayoutPanel.Size = new System.Drawing.Size(20, 408);
            this._intermediateTableLayoutPanel.TabIndex = 5;
            // 
            // _dropFilterButton
            // 
            this._dropFilterButton.AutoSize = true;
            this._dropFilterButton.BackColor = System.Drawing.Color.Transparent;
            this._dropFilterButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.DownArrow16x16;
            this._dropFilterButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this._dropFilterButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this._dropFilterButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._dropFilterButton.Enabled = false;
            this._dropFilterButton.Location = new System.Drawing.Point(0, 213);
            this._dropFilterButton.Margin = new System.Windows.Forms.Padding(0);
            this._dropFilterButton.Name = "_dropFilterButton";
            this._dropFilterButton.Size = new System.Drawing.Size(20, 18);
            this._dropFilterButton.TabIndex = 0;
            this._dropFilterButton.UseVisualStyleBackColor = false;
            this._dropFilterButton.Click += new System.EventHandler(this.DropFilterButtonOnClick);
            // 
            // _riseTopFilterButton
            // 
            this._riseTopFilterButton.AutoSize = true;
            this._riseTopFilterButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._riseTopFilterButton.BackColor = System.Drawing.Color.Transparent;
            this._riseTopFilterButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.TwoUpArrow16x16;
            this._riseTopFilterButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this._riseTopFilterButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this._riseTopFilterButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._riseTopFilterButton.Enabled = false;
            this._riseTopFilterButton.Location = new System.Drawing.Point(0, 177);
            this._riseTopFilterButton.Margin = new System.Windows.Forms.Padding(0);
            this._riseTopFilterButton.Name = "_riseTopFilterButton";
            this._riseTopFilterButton.Size = new System.Drawing.Size(20, 18);
            this._riseTopFilterButton.TabIndex = 1;
            this._riseTopFilterButton.UseVisualStyleBackColor = false;
            this._riseTopFilterButton.Click += new System.EventHandler(this.RiseTopFilterButtonOnClick);
            // 
            // _riseFilterButton
            // 
            this._riseFilterButton.AutoSize = true;
            this._riseFilterButton.BackColor = System.Drawing.Color.Transparent;
            this._riseFilterButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.UpArrow16x16;
            this._riseFilterButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this._riseFilterButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this._riseFilterButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._riseFilterButton.Enabled = false;
            this._riseFilterButton.Location = new System.Drawing.Point(0, 195);
            this._riseFilterButton.Margin = new System.Windows.Forms.Padding(0);
            this._riseFilterButton.Name = "_riseFilterButton";
            this._riseFilterButton.Size = new System.Drawing.Size(20, 18);
            this._riseFilterButton.TabIndex = 2;
            this._riseFilterButton.UseVisualStyleBackColor = false;
            this._riseFilterButton.Click += new System.EventHandler(this.RiseFilterButtonOnClick);
            // 
            // _dropDownFilterButton
            // 
            this._dropDownFilterButton.AutoSize = true;
            this._dropDownFilterButton.BackColor = System.Drawing.Color.Transparent;
            this._dropDownFilterButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.TwoDownArrow16x16;
            this._dropDownFilterButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this._dropDownFilterButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this._dropDownFilterButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._dropDownFilterButton.Enabled = false;
            this._dropDownFilterButton.Location = new System.Drawing.Point(0, 231);
            this._dropDownFilterButton.Margin = new System.Windows.Forms.Padding(0);
            this._dropDownFilterButton.Name = "_dropDownFilterButton";
            this._dropDownFilterButton.Size = new System.Drawing.Size(20, 18);
            this._dropDownFilterButton.TabIndex = 3;
            this._dropDownFilterButton.UseVisualStyleBackColor = false;
            this._dropDownFilterButton.Click += new System.EventHandler(this.DropDownFilterButtonOnClick);
            // 
            // _autoHideSettingsPanelButton
            // 
            this._autoHideSettingsPanelButton.BackColor = System.Drawing.Color.Transparent;
            this._autoHideSettingsPanelButton.BackgroundImage = global::SyraVik.Workshop.Properties.Resources.PushPin16x16;
            this._autoHideSettingsPanelButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this._autoHideSettingsPanelButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this._autoHideSettingsPanelButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this._autoHideSettingsPanelButton.Location = new System.Drawing.Point(0, 0);
            this._autoHideSettingsPanelButton.Margin = new System.Windows.Forms.Padding(0);
            this._autoHideSettingsPanelButton.Name = "_autoHideSettingsPanelButton";
            this._autoHideSettingsPanelButton.Size = new System.Drawing.Size(20, 18);
            this._autoHideSettingsPanelButton.TabIndex = 4;
            this._autoHideSettingsPanelButton.UseVisualStyleBackColor = false;
            this._autoHideSettingsPanelButton.Click += new System.EventHandler(this.AutoHideSettingsPanelButtonOnClick);
            // 
            // _filterDataGridView
            // 
            this._filterDataGridView.AllowUserToAddRows = false;
            this._filterDataGridView.AllowUserToDeleteRows = false;
            this._filterDataGridView.AllowUserToOrderColumns = true;
            this._filterDataGridView.AllowUserToResizeRows = false;
            this._filterDataGridView.BackgroundColor = System.Drawing.Color.White;
            this._filterDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this._filterDataGridView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Consolas", 10F);
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this._filterDataGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this._filterDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._filterDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.NumberColumn,
            this.EnabledProtocolSyravikColumn,
            this.TypeColumn,
            this.LabelColumn});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Consolas", 10F);
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.DeepSkyBlue;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this._filterDataGridView.DefaultCellStyle = dataGridViewCellStyle2;
            this._filterDataGridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this._filterDataGridView.EnableHeadersVisualStyles = false;
            this._filterDataGridView.Font = new System.Drawing.Font("Consolas", 10F);
            this._filterDataGridView.GridColor = System.Drawing.Color.FromArgb(((int)(((byte)(244)))), ((int)(((byte)(244)))), ((int)(((byte)(244)))));
            this._filterDataGridView.Location = new System.Drawing.Point(3, 3);
            this._filterDataGridView.Name = "_filterDataGridView";
            this._filterDataGridView.ReadOnly = true;
            this._filterDataGridView.RowHeadersVisible = false;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this._filterDataGridView.RowsDefaultCellStyle = dataGridViewCellStyle3;
            this._filterDataGridView.RowSelectedIndex = 0;
            this._filterDataGridView.RowTemplate.Height = 18;
            this._filterDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._filterDataGridView.Size = new System.Drawing.Size(487, 402);
            this._filterDataGridView.TabIndex = 7;
            // 
            // NumberColumn
            // 
            this.NumberColumn.HeaderText = "#";
            this.NumberColumn.Name = "NumberColumn";
            this.NumberColumn.ReadOnly = true;
            this.NumberColumn.Width = 50;
            // 
            // EnabledProtocolSyravikColumn
            // 
            this.EnabledProtocolSyravikColumn.HeaderText = "Статус";
            this.EnabledProtocolSyravikColumn.Name = "EnabledProtocolSyravikColumn";
            this.EnabledProtocolSyravikColumn.ReadOnly = true;
            this.EnabledProtocolSyravikColumn.Width = 75;
            // 
            // TypeColumn
            // 
            this.TypeColumn.HeaderText = "Тип";
            this.TypeColumn.Name = "TypeColumn";
            this.TypeColumn.ReadOnly = true;
            this.TypeColumn.Width = 75;
            // 
            // LabelColumn
            // 
            this.LabelColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.LabelColumn.HeaderText = "Наименование";
            this.LabelColumn.Name = "LabelColumn";
            this.LabelColumn.ReadOnly = true;
            // 
            // FilterViewTest
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._tableLayoutPanelWithSeparator);
            this.Controls.Add(this.ControlToolStrip);
            this.Name = "FilterViewTest";
            this.Size = new System.Drawing.Size(1008, 433);
            this.ControlToolStrip.ResumeLayout(false);
            this.ControlToolStrip.PerformLayout();
            this._tableLayoutPanelWithSeparator.ResumeLayout(false);
            this._tableLayoutPanelWithSeparator.PerformLayout();
            this._intermediateTableLayoutPanel.ResumeLayout(false);
            this._intermediateTableLayoutPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._filterDataGridView)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}

		#endregion

		private System.Windows.Forms.ToolStrip                          ControlToolStrip;
		private System.Windows.Forms.ToolStripButton                    _enableFiltersToolStripButton;
		private System.Windows.Forms.ToolStripDropDownButton            _addFilterDropDownButton;
		private System.Windows.Forms.ToolStripMenuItem                  _generalFilterToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem                  _systemFilterToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem                  _applicationFilterToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem                  _bootFilterToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem                  _objectFilterToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem                  _infoFilterToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem                  _fileFilterToolStripMenuItem;
		private System.Windows.Forms.ToolStripButton                    _deleteFilterToolStripButton;
		private System.Windows.Forms.ToolStripButton                    _updateToolStripButton;
		private System.Windows.Forms.ToolStripSeparator                 toolStripSeparator1;
		private System.Windows.Forms.ToolStripButton                    _saveFiltersToolStripButton;
		private System.Windows.Forms.ToolStripButton                    _loadFiltersToolStripButton;
        private TableLayoutPanelWithSeparator                           _tableLayoutPanelWithSeparator;
        private System.Windows.Forms.TableLayoutPanel            _intermediateTableLayoutPanel;
        private System.Windows.Forms.Button                      _dropFilterButton;
        private System.Windows.Forms.Button                      _riseTopFilterButton;
        private System.Windows.Forms.Button                      _riseFilterButton;
        private System.Windows.Forms.Button                      _dropDownFilterButton;
        private System.Windows.Forms.Button                      _autoHideSettingsPanelButton;
        private FilterSettingsComponent                    _filterSettingsComponent;
		private FilterDataGridView                         _filterDataGridView;
	    private DataGridViewTextBoxColumn                  NumberColumn;
	    private DataGridViewCheckBoxColumn                 EnabledProtocolSyravikColumn;
	    private DataGridViewTextBoxColumn                  TypeColumn;
	    private DataGridViewTextBoxColumn                  LabelColumn;
	    private ToolStripMenuItem                          _motorFilterToolStripMenuItem;
	}
}
