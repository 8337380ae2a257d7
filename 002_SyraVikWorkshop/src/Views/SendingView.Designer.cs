using System.ComponentModel;
using System.Windows.Forms;

namespace SyraVik.Workshop.Views
{
    partial class SendingView
    {
        private IContainer components = null;

        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            this.ControlToolStrip = new System.Windows.Forms.ToolStrip();
            this._enableToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this._addToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._deleteToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this._saveToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._loadToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._tableLayoutPanelWithSeparator = new Components.TableLayoutPanelWithSeparator();
            this._intermediateTableLayoutPanel = new TableLayoutPanel();
            this._autoHideSettingsPanelButton = new Button();
            this._sendingMessageComponent = new Components.SendingMessages.SendingMessageComponent();
            this._sendMessagesDataGridView = new Components.SendMessagesDataGridView();
            this.NumberColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.EnabledColumn = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.GatewayColumn = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.IdentifierColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.NumberCanColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.CountColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.PeriodColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DateTimeSendColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ControlToolStrip.SuspendLayout();
            this._tableLayoutPanelWithSeparator.SuspendLayout();
            this._intermediateTableLayoutPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._sendMessagesDataGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // ControlToolStrip
            // 
            this.ControlToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._enableToolStripButton,
            this.toolStripSeparator1,
            this._addToolStripButton,
            this._deleteToolStripButton,
            this.toolStripSeparator2,
            this._saveToolStripButton,
            this._loadToolStripButton});
            this.ControlToolStrip.Location = new System.Drawing.Point(0, 0);
            this.ControlToolStrip.Name = "ControlToolStrip";
            this.ControlToolStrip.Size = new System.Drawing.Size(1322, 25);
            this.ControlToolStrip.TabIndex = 0;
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
            this._enableToolStripButton.Text = "Включить/Выключить все";
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // _addToolStripButton
            // 
            this._addToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._addToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Plus16x16;
            this._addToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._addToolStripButton.Name = "_addToolStripButton";
            this._addToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._addToolStripButton.Text = "Добавить новое сообщение";
            this._addToolStripButton.Click += new System.EventHandler(this.AddToolStripButtonOnClick);
            // 
            // _deleteToolStripButton
            // 
            this._deleteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._deleteToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Close16x16;
            this._deleteToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._deleteToolStripButton.Name = "_deleteToolStripButton";
            this._deleteToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._deleteToolStripButton.Text = "Удалить выбранное";
            this._deleteToolStripButton.Click += new System.EventHandler(this.DeleteToolStripButtonOnClick);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 25);
            // 
            // _saveToolStripButton
            // 
            this._saveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._saveToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Upload16x16;
            this._saveToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._saveToolStripButton.Name = "_saveToolStripButton";
            this._saveToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._saveToolStripButton.Text = "Сохранить все";
            // 
            // _loadToolStripButton
            // 
            this._loadToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this._loadToolStripButton.Image = global::SyraVik.Workshop.Properties.Resources.Download16x16;
            this._loadToolStripButton.ImageTransparentColor = System.Drawing.Color.Transparent;
            this._loadToolStripButton.Name = "_loadToolStripButton";
            this._loadToolStripButton.Size = new System.Drawing.Size(23, 22);
            this._loadToolStripButton.Text = "Загрузить и заменить";
            // 
            // _tableLayoutPanelWithSeparator
            // 
            this._tableLayoutPanelWithSeparator.ColumnCount = 3;
            this._tableLayoutPanelWithSeparator.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._tableLayoutPanelWithSeparator.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this._tableLayoutPanelWithSeparator.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this._tableLayoutPanelWithSeparator.Controls.Add(this._intermediateTableLayoutPanel, 1, 0);
            this._tableLayoutPanelWithSeparator.Controls.Add(this._sendingMessageComponent, 2, 0);
            this._tableLayoutPanelWithSeparator.Controls.Add(this._sendMessagesDataGridView, 0, 0);
            this._tableLayoutPanelWithSeparator.Dock = System.Windows.Forms.DockStyle.Fill;
            this._tableLayoutPanelWithSeparator.FirstColumnMinWidth = 0F;
            this._tableLayoutPanelWithSeparator.Location = new System.Drawing.Point(0, 25);
            this._tableLayoutPanelWithSeparator.Name = "_tableLayoutPanelWithSeparator";
            this._tableLayoutPanelWithSeparator.RowCount = 1;
            this._tableLayoutPanelWithSeparator.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tableLayoutPanelWithSeparator.SecondColumnMinWidth = 0F;
            this._tableLayoutPanelWithSeparator.SeparatorPanel = this._intermediateTableLayoutPanel;
            this._tableLayoutPanelWithSeparator.Size = new System.Drawing.Size(1322, 500);
            this._tableLayoutPanelWithSeparator.TabIndex = 1;
            // 
            // _intermediateTableLayoutPanel
            // 
            this._intermediateTableLayoutPanel.AllowDrop = true;
            this._intermediateTableLayoutPanel.AutoSize = true;
            this._intermediateTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._intermediateTableLayoutPanel.ColumnCount = 1;
            this._intermediateTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._intermediateTableLayoutPanel.Controls.Add(this._autoHideSettingsPanelButton, 0, 0);
            this._intermediateTableLayoutPanel.Cursor = System.Windows.Forms.Cursors.SizeWE;
            this._intermediateTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._intermediateTableLayoutPanel.Location = new System.Drawing.Point(651, 0);
            this._intermediateTableLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
            this._intermediateTableLayoutPanel.Name = "_intermediateTableLayoutPanel";
            this._intermediateTableLayoutPanel.RowCount = 2;
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this._intermediateTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this._intermediateTableLayoutPanel.Size = new System.Drawing.Size(20, 500);
            this._intermediateTableLayoutPanel.TabIndex = 6;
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
            // _sendingMessageComponent
            // 
            this._sendingMessageComponent.AutoSize = true;
            this._sendingMessageComponent.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._sendingMessageComponent.Dock = System.Windows.Forms.DockStyle.Fill;
            this._sendingMessageComponent.Location = new System.Drawing.Point(674, 3);
            this._sendingMessageComponent.Name = "_sendingMessageComponent";
            this._sendingMessageComponent.Size = new System.Drawing.Size(645, 494);
            this._sendingMessageComponent.TabIndex = 0;
            // 
            // _sendMessagesDataGridView
            // 
            this._sendMessagesDataGridView.AllowUserToAddRows = false;
            this._sendMessagesDataGridView.AllowUserToDeleteRows = false;
            this._sendMessagesDataGridView.AllowUserToResizeRows = false;
            this._sendMessagesDataGridView.BackgroundColor = System.Drawing.Color.White;
            this._sendMessagesDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Consolas", 9F);
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            this._sendMessagesDataGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this._sendMessagesDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.NumberColumn,
            this.EnabledColumn,
            this.GatewayColumn,
            this.IdentifierColumn,
            this.NumberCanColumn,
            this.DataColumn,
            this.CountColumn,
            this.PeriodColumn,
            this.DateTimeSendColumn});
            this._sendMessagesDataGridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this._sendMessagesDataGridView.EnableHeadersVisualStyles = false;
            this._sendMessagesDataGridView.Font = new System.Drawing.Font("Consolas", 9F);
            this._sendMessagesDataGridView.GridColor = System.Drawing.Color.FromArgb(((int)(((byte)(244)))), ((int)(((byte)(244)))), ((int)(((byte)(244)))));
            this._sendMessagesDataGridView.Location = new System.Drawing.Point(3, 3);
            this._sendMessagesDataGridView.Name = "_sendMessagesDataGridView";
            this._sendMessagesDataGridView.ReadOnly = true;
            this._sendMessagesDataGridView.RowHeadersVisible = false;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this._sendMessagesDataGridView.RowsDefaultCellStyle = dataGridViewCellStyle2;
            this._sendMessagesDataGridView.RowSelectedIndex = 0;
            this._sendMessagesDataGridView.RowTemplate.Height = 18;
            this._sendMessagesDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._sendMessagesDataGridView.Size = new System.Drawing.Size(645, 494);
            this._sendMessagesDataGridView.TabIndex = 1;
            // 
            // NumberColumn
            // 
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.NumberColumn.DefaultCellStyle = dataGridViewCellStyle3;
            this.NumberColumn.HeaderText = "#";
            this.NumberColumn.Name = "NumberColumn";
            this.NumberColumn.ReadOnly = true;
            this.NumberColumn.Width = 40;
            // 
            // EnabledColumn
            // 
            this.EnabledColumn.HeaderText = "Статус";
            this.EnabledColumn.Name = "EnabledColumn";
            this.EnabledColumn.ReadOnly = true;
            this.EnabledColumn.Width = 75;
            // 
            // GatewayColumn
            // 
            this.GatewayColumn.HeaderText = "Gateway";
            this.GatewayColumn.Name = "GatewayColumn";
            this.GatewayColumn.ReadOnly = true;
            this.GatewayColumn.Width = 75;
            // 
            // IdentifierColumn
            // 
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight;
            this.IdentifierColumn.DefaultCellStyle = dataGridViewCellStyle4;
            this.IdentifierColumn.HeaderText = "Id";
            this.IdentifierColumn.Name = "IdentifierColumn";
            this.IdentifierColumn.ReadOnly = true;
            this.IdentifierColumn.ToolTipText = "Идентификатор";
            this.IdentifierColumn.Width = 90;
            // 
            // NumberCanColumn
            // 
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            this.NumberCanColumn.DefaultCellStyle = dataGridViewCellStyle5;
            this.NumberCanColumn.HeaderText = "№ CAN";
            this.NumberCanColumn.Name = "NumberCanColumn";
            this.NumberCanColumn.ReadOnly = true;
            this.NumberCanColumn.Width = 50;
            // 
            // DataColumn
            // 
            this.DataColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.DataColumn.DefaultCellStyle = dataGridViewCellStyle6;
            this.DataColumn.HeaderText = "0 1 2 3 4 5 6 7 8";
            this.DataColumn.Name = "DataColumn";
            this.DataColumn.ReadOnly = true;
            this.DataColumn.Width = 151;
            // 
            // CountColumn
            // 
            this.CountColumn.HeaderText = "Кол-во";
            this.CountColumn.Name = "CountColumn";
            this.CountColumn.ReadOnly = true;
            // 
            // PeriodColumn
            // 
            this.PeriodColumn.HeaderText = "Интервал";
            this.PeriodColumn.Name = "PeriodColumn";
            this.PeriodColumn.ReadOnly = true;
            // 
            // DateTimeSendColumn
            // 
            this.DateTimeSendColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.DateTimeSendColumn.HeaderText = "Дата и время отправки";
            this.DateTimeSendColumn.Name = "DateTimeSendColumn";
            this.DateTimeSendColumn.ReadOnly = true;
            // 
            // SendingView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._tableLayoutPanelWithSeparator);
            this.Controls.Add(this.ControlToolStrip);
            this.Name = "SendingView";
            this.Size = new System.Drawing.Size(1322, 525);
            this.ControlToolStrip.ResumeLayout(false);
            this.ControlToolStrip.PerformLayout();
            this._tableLayoutPanelWithSeparator.ResumeLayout(false);
            this._tableLayoutPanelWithSeparator.PerformLayout();
            this._intermediateTableLayoutPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._sendMessagesDataGridView)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private ToolStrip ControlToolStrip;
        private ToolStripButton _enableToolStripButton;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripButton _addToolStripButton;
        private ToolStripButton _deleteToolStripButton;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripButton _saveToolStripButton;
        private ToolStripButton _loadToolStripButton;
        private Components.TableLayoutPanelWithSeparator _tableLayoutPanelWithSeparator;
        private Components.SendingMessages.SendingMessageComponent _sendingMessageComponent;
        private Components.SendMessagesDataGridView _sendMessagesDataGridView;
        private TableLayoutPanel _intermediateTableLayoutPanel;
        private Button _autoHideSettingsPanelButton;
        private DataGridViewTextBoxColumn NumberColumn;
        private DataGridViewCheckBoxColumn EnabledColumn;
        private DataGridViewCheckBoxColumn GatewayColumn;
        private DataGridViewTextBoxColumn IdentifierColumn;
        private DataGridViewTextBoxColumn NumberCanColumn;
        private DataGridViewTextBoxColumn DataColumn;
        private DataGridViewTextBoxColumn CountColumn;
        private DataGridViewTextBoxColumn PeriodColumn;
        private DataGridViewTextBoxColumn DateTimeSendColumn;
    }
}
