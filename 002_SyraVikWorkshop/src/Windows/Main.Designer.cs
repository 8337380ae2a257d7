namespace SyraVik.Workshop.Windows
{
    partial class Main
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Main));
            this.MainMenuStrip = new System.Windows.Forms.MenuStrip();
            this.FileMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CreateMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CreateProjectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CreateLogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.OpenMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.OpenProjectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.OpenLogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.SaveMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.SaveProjectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.SaveLogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.SaveAsMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.CloseMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.LastMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.LastProjectsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.LastLogsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.LastFiltersToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.ExitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.EditMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ViewMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.сеткаToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.GridLogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.GridInterfaceStatsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.перевернутьЛогToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ProjectsMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.SettingsMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.HelpMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ProjectsTabControl = new System.Windows.Forms.TabControl();
            this.ProjectTabControlContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.CloseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.MainMenuStrip.SuspendLayout();
            this.ProjectTabControlContextMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // MainMenuStrip
            // 
            this.MainMenuStrip.BackColor = System.Drawing.Color.Transparent;
            this.MainMenuStrip.Font = new System.Drawing.Font("Tahoma", 7.8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.MainMenuStrip.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.MainMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FileMenuToolStripMenuItem,
            this.EditMenuToolStripMenuItem,
            this.ViewMenuToolStripMenuItem,
            this.ProjectsMenuToolStripMenuItem,
            this.SettingsMenuToolStripMenuItem,
            this.HelpMenuToolStripMenuItem});
            this.MainMenuStrip.Location = new System.Drawing.Point(0, 0);
            this.MainMenuStrip.Name = "MainMenuStrip";
            this.MainMenuStrip.Padding = new System.Windows.Forms.Padding(5, 2, 0, 2);
            this.MainMenuStrip.Size = new System.Drawing.Size(640, 24);
            this.MainMenuStrip.TabIndex = 0;
            this.MainMenuStrip.Text = "menuStrip1";
            // 
            // FileMenuToolStripMenuItem
            // 
            this.FileMenuToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.CreateMenuToolStripMenuItem,
            this.OpenMenuToolStripMenuItem,
            this.toolStripSeparator4,
            this.SaveMenuToolStripMenuItem,
            this.SaveAsMenuToolStripMenuItem,
            this.toolStripSeparator1,
            this.CloseMenuToolStripMenuItem,
            this.toolStripSeparator2,
            this.LastMenuToolStripMenuItem,
            this.toolStripSeparator3,
            this.ExitToolStripMenuItem});
            this.FileMenuToolStripMenuItem.Name = "FileMenuToolStripMenuItem";
            this.FileMenuToolStripMenuItem.Size = new System.Drawing.Size(45, 20);
            this.FileMenuToolStripMenuItem.Text = "Файл";
            // 
            // CreateMenuToolStripMenuItem
            // 
            this.CreateMenuToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.CreateProjectToolStripMenuItem,
            this.CreateLogToolStripMenuItem});
            this.CreateMenuToolStripMenuItem.Name = "CreateMenuToolStripMenuItem";
            this.CreateMenuToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.CreateMenuToolStripMenuItem.Text = "Создать";
            // 
            // CreateProjectToolStripMenuItem
            // 
            this.CreateProjectToolStripMenuItem.Image = global::SyraVik.Workshop.Properties.Resources.FileCWP;
            this.CreateProjectToolStripMenuItem.Name = "CreateProjectToolStripMenuItem";
            this.CreateProjectToolStripMenuItem.Size = new System.Drawing.Size(115, 26);
            this.CreateProjectToolStripMenuItem.Text = "Проект";
            this.CreateProjectToolStripMenuItem.Click += new System.EventHandler(this.CreateProjectToolStripMenuItem_Click);
            // 
            // CreateLogToolStripMenuItem
            // 
            this.CreateLogToolStripMenuItem.Image = global::SyraVik.Workshop.Properties.Resources.FileCAN16x16;
            this.CreateLogToolStripMenuItem.Name = "CreateLogToolStripMenuItem";
            this.CreateLogToolStripMenuItem.Size = new System.Drawing.Size(115, 26);
            this.CreateLogToolStripMenuItem.Text = "Лог";
            this.CreateLogToolStripMenuItem.Visible = false;
            this.CreateLogToolStripMenuItem.Click += new System.EventHandler(this.CreateLogToolStripMenuItem_Click);
            // 
            // OpenMenuToolStripMenuItem
            // 
            this.OpenMenuToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.OpenProjectToolStripMenuItem,
            this.OpenLogToolStripMenuItem});
            this.OpenMenuToolStripMenuItem.Name = "OpenMenuToolStripMenuItem";
            this.OpenMenuToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.OpenMenuToolStripMenuItem.Text = "Открыть";
            // 
            // OpenProjectToolStripMenuItem
            // 
            this.OpenProjectToolStripMenuItem.Image = global::SyraVik.Workshop.Properties.Resources.FileCWP;
            this.OpenProjectToolStripMenuItem.Name = "OpenProjectToolStripMenuItem";
            this.OpenProjectToolStripMenuItem.Size = new System.Drawing.Size(115, 26);
            this.OpenProjectToolStripMenuItem.Text = "Проект";
            this.OpenProjectToolStripMenuItem.Click += new System.EventHandler(this.OpenProjectToolStripMenuItem_Click);
            // 
            // OpenLogToolStripMenuItem
            // 
            this.OpenLogToolStripMenuItem.Image = global::SyraVik.Workshop.Properties.Resources.FileCAN16x16;
            this.OpenLogToolStripMenuItem.Name = "OpenLogToolStripMenuItem";
            this.OpenLogToolStripMenuItem.Size = new System.Drawing.Size(115, 26);
            this.OpenLogToolStripMenuItem.Text = "Лог";
            this.OpenLogToolStripMenuItem.Click += new System.EventHandler(this.OpenLogToolStripMenuItem_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(163, 6);
            // 
            // SaveMenuToolStripMenuItem
            // 
            this.SaveMenuToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.SaveProjectToolStripMenuItem,
            this.SaveLogToolStripMenuItem});
            this.SaveMenuToolStripMenuItem.Name = "SaveMenuToolStripMenuItem";
            this.SaveMenuToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.SaveMenuToolStripMenuItem.Text = "Сохранить";
            this.SaveMenuToolStripMenuItem.Visible = false;
            // 
            // SaveProjectToolStripMenuItem
            // 
            this.SaveProjectToolStripMenuItem.Name = "SaveProjectToolStripMenuItem";
            this.SaveProjectToolStripMenuItem.Size = new System.Drawing.Size(111, 22);
            this.SaveProjectToolStripMenuItem.Text = "Проект";
            this.SaveProjectToolStripMenuItem.Click += new System.EventHandler(this.SaveProjectToolStripMenuItem_Click);
            // 
            // SaveLogToolStripMenuItem
            // 
            this.SaveLogToolStripMenuItem.Name = "SaveLogToolStripMenuItem";
            this.SaveLogToolStripMenuItem.Size = new System.Drawing.Size(111, 22);
            this.SaveLogToolStripMenuItem.Text = "Лог";
            this.SaveLogToolStripMenuItem.Click += new System.EventHandler(this.SaveLogToolStripMenuItem_Click);
            // 
            // SaveAsMenuToolStripMenuItem
            // 
            this.SaveAsMenuToolStripMenuItem.Name = "SaveAsMenuToolStripMenuItem";
            this.SaveAsMenuToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.SaveAsMenuToolStripMenuItem.Text = "Сохранить как";
            this.SaveAsMenuToolStripMenuItem.Click += new System.EventHandler(this.SaveAsMenuToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(163, 6);
            // 
            // CloseMenuToolStripMenuItem
            // 
            this.CloseMenuToolStripMenuItem.Name = "CloseMenuToolStripMenuItem";
            this.CloseMenuToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.CloseMenuToolStripMenuItem.Text = "Закрыть";
            this.CloseMenuToolStripMenuItem.Click += new System.EventHandler(this.CloseMenuToolStripMenuItem_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(163, 6);
            // 
            // LastMenuToolStripMenuItem
            // 
            this.LastMenuToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.LastProjectsToolStripMenuItem,
            this.LastLogsToolStripMenuItem,
            this.LastFiltersToolStripMenuItem});
            this.LastMenuToolStripMenuItem.Name = "LastMenuToolStripMenuItem";
            this.LastMenuToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.LastMenuToolStripMenuItem.Text = "Последние файлы";
            // 
            // LastProjectsToolStripMenuItem
            // 
            this.LastProjectsToolStripMenuItem.Name = "LastProjectsToolStripMenuItem";
            this.LastProjectsToolStripMenuItem.Size = new System.Drawing.Size(129, 22);
            this.LastProjectsToolStripMenuItem.Text = "Проекты";
            this.LastProjectsToolStripMenuItem.Visible = false;
            // 
            // LastLogsToolStripMenuItem
            // 
            this.LastLogsToolStripMenuItem.Name = "LastLogsToolStripMenuItem";
            this.LastLogsToolStripMenuItem.Size = new System.Drawing.Size(129, 22);
            this.LastLogsToolStripMenuItem.Text = "Лог файлы";
            this.LastLogsToolStripMenuItem.Visible = false;
            // 
            // LastFiltersToolStripMenuItem
            // 
            this.LastFiltersToolStripMenuItem.Name = "LastFiltersToolStripMenuItem";
            this.LastFiltersToolStripMenuItem.Size = new System.Drawing.Size(129, 22);
            this.LastFiltersToolStripMenuItem.Text = "Фильтры";
            this.LastFiltersToolStripMenuItem.Visible = false;
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(163, 6);
            // 
            // ExitToolStripMenuItem
            // 
            this.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem";
            this.ExitToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.ExitToolStripMenuItem.Text = "Выход";
            this.ExitToolStripMenuItem.Click += new System.EventHandler(this.ExitToolStripMenuItem_Click);
            // 
            // EditMenuToolStripMenuItem
            // 
            this.EditMenuToolStripMenuItem.Name = "EditMenuToolStripMenuItem";
            this.EditMenuToolStripMenuItem.Size = new System.Drawing.Size(56, 20);
            this.EditMenuToolStripMenuItem.Text = "Правка";
            this.EditMenuToolStripMenuItem.Visible = false;
            // 
            // ViewMenuToolStripMenuItem
            // 
            this.ViewMenuToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.сеткаToolStripMenuItem,
            this.перевернутьЛогToolStripMenuItem});
            this.ViewMenuToolStripMenuItem.Name = "ViewMenuToolStripMenuItem";
            this.ViewMenuToolStripMenuItem.Size = new System.Drawing.Size(38, 20);
            this.ViewMenuToolStripMenuItem.Text = "Вид";
            // 
            // сеткаToolStripMenuItem
            // 
            this.сеткаToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.GridLogToolStripMenuItem,
            this.GridInterfaceStatsToolStripMenuItem});
            this.сеткаToolStripMenuItem.Name = "сеткаToolStripMenuItem";
            this.сеткаToolStripMenuItem.Size = new System.Drawing.Size(161, 22);
            this.сеткаToolStripMenuItem.Text = "Сетка";
            // 
            // GridLogToolStripMenuItem
            // 
            this.GridLogToolStripMenuItem.CheckOnClick = true;
            this.GridLogToolStripMenuItem.Name = "GridLogToolStripMenuItem";
            this.GridLogToolStripMenuItem.Size = new System.Drawing.Size(134, 22);
            this.GridLogToolStripMenuItem.Text = "Лог";
            this.GridLogToolStripMenuItem.Click += new System.EventHandler(this.GridLogToolStripMenuItem_Click);
            // 
            // GridInterfaceStatsToolStripMenuItem
            // 
            this.GridInterfaceStatsToolStripMenuItem.CheckOnClick = true;
            this.GridInterfaceStatsToolStripMenuItem.Name = "GridInterfaceStatsToolStripMenuItem";
            this.GridInterfaceStatsToolStripMenuItem.Size = new System.Drawing.Size(134, 22);
            this.GridInterfaceStatsToolStripMenuItem.Text = "Статистика";
            this.GridInterfaceStatsToolStripMenuItem.Click += new System.EventHandler(this.GridInterfaceStatsToolStripMenuItem_Click);
            // 
            // перевернутьЛогToolStripMenuItem
            // 
            this.перевернутьЛогToolStripMenuItem.Name = "перевернутьЛогToolStripMenuItem";
            this.перевернутьЛогToolStripMenuItem.Size = new System.Drawing.Size(161, 22);
            this.перевернутьЛогToolStripMenuItem.Text = "Перевернуть лог";
            // 
            // ProjectsMenuToolStripMenuItem
            // 
            this.ProjectsMenuToolStripMenuItem.Name = "ProjectsMenuToolStripMenuItem";
            this.ProjectsMenuToolStripMenuItem.Size = new System.Drawing.Size(64, 20);
            this.ProjectsMenuToolStripMenuItem.Text = "Проекты";
            // 
            // SettingsMenuToolStripMenuItem
            // 
            this.SettingsMenuToolStripMenuItem.Name = "SettingsMenuToolStripMenuItem";
            this.SettingsMenuToolStripMenuItem.Size = new System.Drawing.Size(73, 20);
            this.SettingsMenuToolStripMenuItem.Text = "Настройки";
            this.SettingsMenuToolStripMenuItem.Click += new System.EventHandler(this.SettingsMenuToolStripMenuItem_Click);
            // 
            // HelpMenuToolStripMenuItem
            // 
            this.HelpMenuToolStripMenuItem.Name = "HelpMenuToolStripMenuItem";
            this.HelpMenuToolStripMenuItem.Size = new System.Drawing.Size(62, 20);
            this.HelpMenuToolStripMenuItem.Text = "Справка";
            this.HelpMenuToolStripMenuItem.Click += new System.EventHandler(this.HelpMenuToolStripMenuItem_Click);
            // 
            // ProjectsTabControl
            // 
            this.ProjectsTabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProjectsTabControl.Location = new System.Drawing.Point(0, 24);
            this.ProjectsTabControl.Margin = new System.Windows.Forms.Padding(2);
            this.ProjectsTabControl.Name = "ProjectsTabControl";
            this.ProjectsTabControl.SelectedIndex = 0;
            this.ProjectsTabControl.Size = new System.Drawing.Size(640, 336);
            this.ProjectsTabControl.TabIndex = 1;
            this.ProjectsTabControl.MouseClick += new System.Windows.Forms.MouseEventHandler(this.ProjectsTabControl_MouseClick);
            // 
            // ProjectTabControlContextMenuStrip
            // 
            this.ProjectTabControlContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.CloseToolStripMenuItem});
            this.ProjectTabControlContextMenuStrip.Name = "ProjectTabControlContextMenuStrip";
            this.ProjectTabControlContextMenuStrip.Size = new System.Drawing.Size(117, 26);
            // 
            // CloseToolStripMenuItem
            // 
            this.CloseToolStripMenuItem.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.CloseToolStripMenuItem.Image = global::SyraVik.Workshop.Properties.Resources.Close16x16;
            this.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem";
            this.CloseToolStripMenuItem.Size = new System.Drawing.Size(116, 22);
            this.CloseToolStripMenuItem.Text = "Закрыть";
            this.CloseToolStripMenuItem.Click += new System.EventHandler(this.CloseToolStripMenuItemClick);
            // 
            // Main
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(640, 360);
            this.Controls.Add(this.ProjectsTabControl);
            this.Controls.Add(this.MainMenuStrip);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(2);
            this.Name = "Main";
            this.Text = "SyraVik WorkShop";
            this.MainMenuStrip.ResumeLayout(false);
            this.MainMenuStrip.PerformLayout();
            this.ProjectTabControlContextMenuStrip.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.MenuStrip MainMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem FileMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem EditMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ViewMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ProjectsMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem SettingsMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem HelpMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem CreateMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem CreateProjectToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem CreateLogToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem OpenMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem OpenLogToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem OpenProjectToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripMenuItem SaveMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem SaveAsMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem CloseMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem LastMenuToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem ExitToolStripMenuItem;
        private System.Windows.Forms.TabControl ProjectsTabControl;
        private System.Windows.Forms.ToolStripMenuItem SaveProjectToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem SaveLogToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem сеткаToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem GridLogToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem GridInterfaceStatsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem перевернутьЛогToolStripMenuItem;
        private System.Windows.Forms.ContextMenuStrip ProjectTabControlContextMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem CloseToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem LastProjectsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem LastLogsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem LastFiltersToolStripMenuItem;
    }
}
