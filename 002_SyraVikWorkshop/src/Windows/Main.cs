/*
 * Runs the main window, which shows one tab per open project and drives project and log files from
 * its menus. Each project's name is the key that ties its tab, its entry in the Projects menu and
 * its lookup in ProjectManager together, so these three stay in step only while names are unique.
 * The constructor applies look-and-feel settings, makes sure the recent-file lists exist, fills
 * the recent-files menus and then subscribes to settings and project events. Open and save actions
 * go through file dialogs taken from the dialog managers by extension. They store the chosen
 * folder and a most-recent-first path list in the application settings, and save those settings at
 * once.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using SyraVik.Workshop.Converters;
using SyraVik.Workshop.FileDialogs;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Views;

namespace SyraVik.Workshop.Windows
{
    public partial class Main : Form
    {
        private FileInfo _fileInfo;
        /// <summary>
        /// Resolves the project from the selected tab's text. This works because CreateTab uses the
        /// project name as both the tab key and the tab text. Null when no tab is open.
        /// </summary>
        public Project CurrentProject => ProjectsTabControl.SelectedTab == null ? null : ProjectManager.GetProject(ProjectsTabControl.SelectedTab.Text);
        private Workshop.Settings.Settings _settingsView;

        public Main()
        {
            // Must run before ApplySettings, which sets properties on ProjectsTabControl. Init
            // must run before InitUI, which reads Count on the recent-file collections that Init
            // makes sure are not null.
            InitializeComponent();
            ApplySettings();
            Init();
            InitUI();
            InitEvents();
        }

        private void ApplySettings()
        {
            Font = FontConverter.ToFont(Workshop.Settings.Manager.Settings.ControlCustomizationUI.FontSettings);
            // The stored colour values are cast to int and read by Color.FromArgb as packed ARGB
            // values.
            ForeColor = System.Drawing.Color.FromArgb((int) Workshop.Settings.Manager.Settings.ControlCustomizationUI.ForegroundColor);
            BackColor = System.Drawing.Color.FromArgb((int) Workshop.Settings.Manager.Settings.ControlCustomizationUI.BackgroundColor);

            // The tab control gets the same font and colours explicitly, so it matches the form
            // after every settings change.
            ProjectsTabControl.Font = Font;
            ProjectsTabControl.ForeColor = ForeColor;
            ProjectsTabControl.BackColor = BackColor;
        }

        private void Init()
        {
            // The persisted collections can be null, for example on first start. Replacing them
            // with empty ones lets later code call Count, Insert and Contains without null checks.
            if (Properties.Settings.Default.LastProjects == null)
                Properties.Settings.Default.LastProjects =
                    new System.Collections.Specialized.StringCollection();
            if (Properties.Settings.Default.LastLogs == null)
                Properties.Settings.Default.LastLogs =
                    new System.Collections.Specialized.StringCollection();
            if (Properties.Settings.Default.LastFilters == null)
                Properties.Settings.Default.LastFilters =
                    new System.Collections.Specialized.StringCollection();
        }

        private void InitUI()
        {
            _settingsView = new Workshop.Settings.Settings();

            if (Properties.Settings.Default.LastProjects.Count > 0)
            {
                LastProjectsToolStripMenuItem.Visible = true;
                // Each menu item's text is the full file path, and LastProjectsDropDownItemClick
                // passes that text straight to OpenProject. Only project entries get a click
                // handler here; log and filter entries are only listed.
                foreach (var item in Properties.Settings.Default.LastProjects)
                {
                    LastProjectsToolStripMenuItem.DropDownItems.Add(item).Click += LastProjectsDropDownItemClick;
                }
            }

            if (Properties.Settings.Default.LastLogs.Count > 0)
            {
                LastLogsToolStripMenuItem.Visible = true;
                foreach (var item in Properties.Settings.Default.LastLogs)
                {
                    LastLogsToolStripMenuItem.DropDownItems.Add(item);
                }
            }

            if (Properties.Settings.Default.LastFilters.Count > 0)
            {
                LastFiltersToolStripMenuItem.Visible = true;
                foreach (var item in Properties.Settings.Default.LastFilters)
                {
                    LastFiltersToolStripMenuItem.DropDownItems.Add(item);
                }
            }
        }

        #region Events

        private void InitEvents()
        {
            Workshop.Settings.Manager.SettingsChanged += ManagerOnSettingsChanged;

            ProjectManager.Added += CreateTab;
            ProjectManager.Removed += CloseTab;
        }

        /// <summary>
        /// Reapplies font and colours whenever the shared settings raise SettingsChanged.
        /// </summary>
        private void ManagerOnSettingsChanged()
        {
            ApplySettings();
        }

        private void CreateTab(Project project)
        {
            // Passing the name as both key and text lets CloseTab remove the tab with RemoveByKey
            // and lets CurrentProject find the project by text.
            ProjectsTabControl.TabPages.Add(project.Name, project.Name);
            ProjectsTabControl.TabPages[project.Name].Controls.Add(new ProjectView(project) {Dock = DockStyle.Fill});
        }

        private void CloseSelectedTab()
        {
            // Removes whichever tab is selected, so callers must select the intended tab first.
            ProjectsTabControl.TabPages.Remove(ProjectsTabControl.SelectedTab);
        }

        private void CloseTab(Project project)
        {
            ProjectsTabControl.TabPages.RemoveByKey(project.Name);
        }

        private void AddProjectDropDownItem(string name)
        {
            // Name is set as well as Text so that RemoveProjectDropDownItem can find the item
            // through the name indexer.
            var toolStripMenuItem = new ToolStripMenuItem
            {
                Name = name,
                Text = name,
            };
            toolStripMenuItem.Click += ProjectDropDownItemClick;
            ProjectsMenuToolStripMenuItem.DropDownItems.Add(toolStripMenuItem);
        }

        private void RemoveProjectDropDownItem(string name)
        {
            var item = ProjectsMenuToolStripMenuItem.DropDownItems[name];
            // The handler is detached before the item is removed from the menu.
            item.Click -= ProjectDropDownItemClick;
            ProjectsMenuToolStripMenuItem.DropDownItems.Remove(item);
        }


        #endregion

        #region CoreFunctions

        /// <summary>
        /// Registers the project, then builds its tab and its Projects-menu entry. All three are
        /// keyed by project.Name.
        /// </summary>
        private void AddProject(Project project)
        {
            ProjectManager.AddProject(project);
            CreateTab(project);
            AddProjectDropDownItem(project.Name);
        }

        private Project CreateProject()
        {
            // The default name starts from the current tab count, e.g. with 2 tabs open the new
            // project is "Project 3", and skips names already in use.
            var number = ProjectsTabControl.TabPages.Count + 1;
            while (ProjectsTabControl.TabPages.ContainsKey("Project " + number)) number++;
            // For example, with tabs "Project 1" and "Project 3" open, the count gives 3, which is
            // taken, so the loop moves to "Project 4".
            var project = new Project("Project " + number);
            AddProject(project);
            return project;
        }

        private void OpenProject(string path)
        {
            // The path is passed as the exception's FileName, and LastProjectsDropDownItemClick
            // uses it to drop the stale entry from the recent list.
            if (!File.Exists(path)) throw new FileNotFoundException("Файл проекта не найден по указанному пути", path);
            // The project name is the file name without its extension, so opening "a/x.ext" and
            // "b/x.ext" gives two projects with the same name.
            var project = new Project(Path.GetFileNameWithoutExtension(path)) { Settings = ProjectManager.LoadSettings(path) };
            AddProject(project);
            Properties.Settings.Default.ProjectPath = new FileInfo(path).DirectoryName;
            // Only new paths are inserted, at the front; a path already in the list keeps its
            // place. The list is capped at 10: a new 11th entry pushes out the one at index 10.
            if (!Properties.Settings.Default.LastProjects.Contains(path))
            {
                Properties.Settings.Default.LastProjects.Insert(0, path);
                if (Properties.Settings.Default.LastProjects.Count > 10)
                    Properties.Settings.Default.LastProjects.RemoveAt(10);
            }

            Properties.Settings.Default.Save();
        }

        private void OpenProject()
        {
            // The dialog is looked up by the project extension resource and disposed when the
            // using block ends. Cancelling the dialog returns without opening anything.
            using (var ofd = OpenFileDialogManager.OpenFileDialogs[Properties.Resources.ExtensionProject])
            {
                ofd.InitialDirectory = Properties.Settings.Default.ProjectPath;
                if (ofd.ShowDialog() != DialogResult.OK) return;
                OpenProject(ofd.FileName);
            }
        }

        private void SaveProject()
        {
            if (CurrentProject == null) return;
            using (var sfd = SaveFileDialogManager.SaveFileDialogs[Properties.Resources.ExtensionProject])
            {
                sfd.InitialDirectory = Properties.Settings.Default.ProjectPath;
                if (sfd.ShowDialog() != DialogResult.OK) return;
                // Saves only the selected project's settings to the chosen file.
                ProjectManager.SaveSettings(sfd.FileName, ProjectManager.GetProject(ProjectsTabControl.SelectedTab.Text).Settings);

                Properties.Settings.Default.ProjectPath = new FileInfo(sfd.FileName).DirectoryName;
                // Unlike OpenProject, this inserts the path without checking whether it is already
                // listed, then applies the same cap of 10.
                Properties.Settings.Default.LastProjects.Insert(0, sfd.FileName);

                if (Properties.Settings.Default.LastProjects.Count > 10)
                    Properties.Settings.Default.LastProjects.RemoveAt(10);

                Properties.Settings.Default.Save();
            }
        }

        private void CloseProject()
        {
            var project = CurrentProject;
            if (project == null) return;
            // The menu entry and the tab are removed before the project is taken out of the
            // manager. CurrentProject is read once beforehand, because it resolves through the tab
            // that is about to go.
            RemoveProjectDropDownItem(project.Name);
            CloseSelectedTab();
            ProjectManager.RemoveProject(project);
        }

        private void CreateLog()
        {

        }

        private void OpenLog()
        {
            // A new project and tab are created before the dialog is shown, so they remain even if
            // the dialog is cancelled.
            var project = CreateProject();
            using (var ofd = OpenFileDialogManager.OpenFileDialogs[Properties.Resources.ExtensionCan])
            {
                ofd.InitialDirectory = Properties.Settings.Default.LogPath;
                if (ofd.ShowDialog() != DialogResult.OK) return;
                // The chosen log file is loaded into the new project.
                project.FileManager.Load(ofd.FileName);
                Properties.Settings.Default.LogPath = new FileInfo(ofd.FileName).DirectoryName;
                Properties.Settings.Default.LastLogs.Insert(0, ofd.FileName);

                if (Properties.Settings.Default.LastLogs.Count > 10)
                    Properties.Settings.Default.LastLogs.RemoveAt(10);

                Properties.Settings.Default.Save();
            }
        }

        private void SaveLog()
        {
            if (CurrentProject == null) return;
            using (var sfd = SaveFileDialogManager.SaveFileDialogs[Properties.Resources.ExtensionCan])
            {
                sfd.InitialDirectory = Properties.Settings.Default.LogPath;
                if (sfd.ShowDialog() != DialogResult.OK) return;
                // Writes the selected project's log data through its FileManager. The recent-logs
                // list is then updated the same way as in OpenLog, capped at 10.
                CurrentProject.FileManager.Save(sfd.FileName);
                Properties.Settings.Default.LogPath = new FileInfo(sfd.FileName).DirectoryName;
                Properties.Settings.Default.LastLogs.Insert(0, sfd.FileName);

                if (Properties.Settings.Default.LastLogs.Count > 10)
                    Properties.Settings.Default.LastLogs.RemoveAt(10);

                Properties.Settings.Default.Save();
            }
        }

        private void CloseLog()
        {
            
        }

        #endregion

        #region EVENTS

        private void CreateProjectToolStripMenuItem_Click(object sender, EventArgs e)
        {
             CreateProject();
        }

        private void CreateLogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            CreateLog();
        }

        private void OpenProjectToolStripMenuItem_Click(object sender, EventArgs e)
        {
            OpenProject();
        }

        private void OpenLogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            OpenLog();
        }

        private void SaveProjectToolStripMenuItem_Click(object sender, EventArgs e)
        {
            SaveProject();
        }

        private void SaveLogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            SaveLog();
        }

        private void CloseMenuToolStripMenuItem_Click(object sender, EventArgs e)
        {
            CloseProject();
        }

        private void ProjectDropDownItemClick(object sender, EventArgs e)
        {
            // The item's Name is the project name, which is also the tab key.
            ProjectsTabControl.SelectTab(((ToolStripMenuItem) sender).Name);
        }

        private void LastProjectsDropDownItemClick(object sender, EventArgs e)
        {
            try
            {
                // The item's text is the stored full path.
                OpenProject(((ToolStripMenuItem) sender).Text);
            }
            catch (FileNotFoundException ex)
            {
                MessageBox.Show(ex.Message + "\nДанный путь будет удален из меню последних файлов");
                Properties.Settings.Default.LastProjects.Remove(ex.FileName);
                Properties.Settings.Default.Save();
                // Removes the clicked item from the menu so it matches the settings list just
                // saved.
                LastProjectsToolStripMenuItem.DropDownItems.Remove((ToolStripMenuItem) sender);
            }
        }

        private void ExitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Ends the process immediately, so form closing events do not run.
            Process.GetCurrentProcess().Kill();
        }

        private void SaveAsMenuToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Runs the same dialog-based save as the Save Project item.
            SaveProject();
        }

        private void GridInterfaceStatsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // CheckOnClick is set in the designer, so Checked already holds the new state when
            // Click fires.
            SettingsManager.Settings.UniqueMessagesCanInterfacesSettings.ControlGridCustomization.EnabledGrid = GridInterfaceStatsToolStripMenuItem.Checked;
        }

        private void GridLogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            SettingsManager.Settings.LogSettings.ControlGridCustomization.EnabledGrid = GridLogToolStripMenuItem.Checked;
        }

        private void HelpMenuToolStripMenuItem_Click(object sender, EventArgs e)
        {
            new About().ShowDialog();
        }

        private void ProjectsTabControl_MouseClick(object sender, MouseEventArgs e)
        {
            // Hit-tests each tab header against the click point. The tab under the cursor is
            // selected before the context menu opens, so Close acts on that tab through
            // CurrentProject. Clicks outside every header show nothing.
            if (e.Button == MouseButtons.Right)
            {
                for (int i = 0; i < ProjectsTabControl.TabCount; i++)
                {
                    if (!ProjectsTabControl.GetTabRect(i).Contains(e.Location)) continue;
                    ProjectsTabControl.SelectTab(ProjectsTabControl.TabPages[i]);
                    ProjectTabControlContextMenuStrip.Show(ProjectsTabControl, e.Location);
                    return;
                }
            }
        }

        private void CloseToolStripMenuItemClick(object sender, EventArgs e)
        {
            // Closes the tab selected by the right-click handler.
            CloseProject();
        }

        private void SettingsMenuToolStripMenuItem_Click(object sender, EventArgs e)
        {
            new Test().ShowDialog();
        }

        #endregion
    }
}
