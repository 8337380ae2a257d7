using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Components;
using SyraVik.Workshop.Components.SendingMessages;
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Units;
using SyraVik.Workshop.Views;
using SyraVik.Workshop.Windows;
using Xunit;
using static SyraVik.Workshop.Tests.Workshop.Bench;
using ProjectManager = SyraVik.Workshop.Projects.ProjectManager;
using ProjectSettings = SyraVik.Workshop.Settings.ProjectSettings;

namespace SyraVik.Workshop.Tests.Workshop
{
    public class JobsTests
    {
        private static readonly DateTime Start = new DateTime(2021, 3, 14, 15, 9, 26);

        /// <summary>
        /// Ten records: time messages at 1 and 6, the others standard ids 0x100 + position on CAN 1.
        /// </summary>
        private static string TenRecords() => WriteLog(Enumerable.Range(0, 10).Select(i =>
            i == 1 ? TimeFrame(Start) : i == 6 ? TimeFrame(Start.AddSeconds(5)) : Frame(0, (uint) (0x100 + i), (byte) i)).ToArray());

        private static (Main, Project, ProjectView) Loaded(string mode, int start = 0, int end = 0)
        {
            var (main, project, view) = NewProject();
            AnswerFileWindow(mode, start, end);
            project.FileManager.Load(TenRecords());
            Pump(() => !Field<LoadingView>(view, "_loadingView").Visible && project.LogTest.Count > 0);
            return (main, project, view);
        }

        [Fact]
        public void ProjectIsSavedOpenedAndClosed()
        {
            var (main, project, _) = NewProject();
            var path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            ProjectManager.SaveSettings(path, new ProjectSettings(project.Settings) {Port = 10020, CanInterfaces = new[] {new CanInterface {Number = 0}, new CanInterface {Number = 3}}});

            typeof(Main).GetMethod("OpenProject", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic, null, new[] {typeof(string)}, null).Invoke(main, new object[] {path});
            var tabs = Field<System.Windows.Forms.TabControl>(main, "ProjectsTabControl");
            var opened = ProjectManager.GetProject(Path.GetFileNameWithoutExtension(path));

            Assert.Equal(10020, opened.Settings.Port);
            Assert.Equal(2, All(tabs.TabPages[opened.Name]).OfType<UniqueMessagesCanInterfaceView>().Count());
            var userSettings = typeof(Main).Assembly.GetType("SyraVik.Workshop.Properties.Settings").GetProperty("Default").GetValue(null);
            Assert.Contains(path, ((System.Collections.Specialized.StringCollection) userSettings.GetType().GetProperty("LastProjects").GetValue(userSettings)).Cast<string>());

            tabs.SelectedTab = tabs.TabPages[opened.Name];
            Click(main, "CloseMenuToolStripMenuItem_Click");
            Assert.Null(tabs.TabPages[opened.Name]);
            Assert.Null(ProjectManager.GetProject(opened.Name));
            main.Dispose();
        }

        [Fact]
        public void SettingsDialogReplacesPortAndInterfaces()
        {
            var (main, project, view) = NewProject();
            WhenShown<ProjectSettingsDialogWindow>(dialog =>
            {
                WhenShown<InterfacesSettingsWindow>(window =>
                {
                    Click(window, "AddButtonOnClick");
                    Click(window, "AddButtonOnClick");
                    Click(window, "AddButtonOnClick");
                    Field<InterfaceDataGridViewComponent>(window, "_interfaceDataGridViewComponent").SelectLast();
                    Click(window, "RemoveButtonOnClick");
                    Field<Button>(window, "_applySettingsButton").PerformClick();
                });
                Field<Button>(dialog, "_canInterfacesSettingsButton").PerformClick();
                Field<TextBox>(dialog, "_portTextBox").Text = "10013";
                Field<Button>(dialog, "_applyButton").PerformClick();
            });

            Click(view, "ProjectSettingsToolStripButtonOnClick");

            Assert.Equal(10013, project.Settings.Port);
            Assert.Equal(new byte[] {0, 1}, project.CanInterfaceManager.Repository.Get().Select(x => x.Number));
            Assert.Equal(2, All(view).OfType<UniqueMessagesCanInterfaceView>().Count());
            main.Dispose();
        }

        [Fact]
        public void CaptureWritesGatewayFramesFillsTheTablesAndSendsEnabledRows()
        {
            var (main, project, view) = NewProject();
            project.Settings = new ProjectSettings(project.Settings) {Port = FreePort(), CanInterfaces = new[] {new CanInterface {Number = 0}}};
            var folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName;
            Environment.CurrentDirectory = folder;

            Click(view, "StartServerToolStripButtonOnClick");
            var gateway = new TcpClient();
            Pump(() => { try { gateway.Connect("127.0.0.1", project.Settings.Port); } catch (SocketException) { } return gateway.Connected; });
            using (gateway)
            {
                var frames = new[] {TimeFrame(Start), Frame(0, 0x123, 1, 2), Frame(0, 0x123, 3, 4)};
                gateway.GetStream().Write(frames.SelectMany(x => x).ToArray(), 0, 48);
                Pump(() => project.LogTest.Count == 3);

                project.SendMessageManager.Repository.Add(new SendMessage {Id = 0x7FF, Data = 0xAABB, Count = 1, Period = 10, Enabled = true});
                var answer = new byte[16];
                gateway.ReceiveTimeout = 10000;
                var read = 0;
                while (read < 16)
                {
                    Pump(() => gateway.Available > 0, 5000);
                    read += gateway.GetStream().Read(answer, read, 16 - read);
                }

                Assert.Equal(3, project.LogTest.Count);
                Assert.Equal(48, new FileInfo(Directory.GetFiles(folder, "*.CAN").Single()).Length);
                Assert.Equal(Start.Ticks, project.MessageManager.PositionDateTimeMessages[0]);
                Assert.Equal(2, project.MessageManager.Repositories[0].GetByKey(0x123).Count);
                var table = All(view).OfType<UniqueMessagesCanInterfaceView>().Single();
                Pump(() => table.RowCount == 2);
                Assert.Equal(2, table.RowCount);
                Assert.Equal(0x7FF, BitConverter.ToInt32(answer, 4));
                Assert.Equal(0xAA, answer[14]);
            }

            Click(view, "StopServerToolStripButtonOnClick");
            Assert.Equal(Enums.EServerState.Stopped, project.Server.State);
            main.Dispose();
        }

        [Fact]
        public void LoadWithIndexRangeFillsLogAndTables()
        {
            var (main, project, view) = Loaded("_rangeIndexRadioButton", 2, 5);

            Assert.Equal(new[] {2, 3, 4, 5}, Enumerable.Range(0, project.LogTest.Count).Select(i => project.LogTest[i]));
            Assert.Equal(4, Field<LogListView>(view, "_logListView").VirtualListSize);
            Assert.Equal(4, project.MessageManager.Repositories[0].Get().Count());
            main.Dispose();
        }

        [Fact]
        public void LoadWithTimeRangeTakesTheRecordsBetweenTimeMessages()
        {
            var (main, project, _) = Loaded("_rangeTimeRadioButton");

            Assert.Equal(new[] {1, 2, 3, 4, 5, 6}, Enumerable.Range(0, project.LogTest.Count).Select(i => project.LogTest[i]));
            Assert.Equal(Start.AddSeconds(5).Ticks, project.MessageManager.PositionDateTimeMessages[6]);
            main.Dispose();
        }

        [Theory]
        [InlineData("CAN")]
        [InlineData("csv")]
        [InlineData("xlsx")]
        public void SavedLogReadsBack(string extension)
        {
            var (main, project, _) = Loaded("_allRadioButton");
            var path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + "." + extension);

            AnswerFileWindow("_allRadioButton");
            project.FileManager.Save(path);

            if (extension == "CAN")
                Assert.Equal(File.ReadAllBytes(project.FileManager.Repository.Stream is FileStream stream ? stream.Name : null), File.ReadAllBytes(path));
            else if (extension == "csv")
            {
                var lines = File.ReadAllLines(path);
                Assert.Equal(11, lines.Length);
                Assert.StartsWith("#;Id;CAN;", lines[0]);
                Assert.StartsWith("2;00000102;1;", lines[3]);
            }
            else
            {
                var folder = path + ".unzipped";
                System.IO.Compression.ZipFile.ExtractToDirectory(path, folder);
                var strings = File.ReadAllText(Path.Combine(folder, "xl", "sharedStrings.xml"));
                var sheet = File.ReadAllText(Path.Combine(folder, "xl", "worksheets", "sheet1.xml"));
                Assert.Contains("<x:t>FF 31 09 15 00 14 03 21</x:t>", strings);
                Assert.Contains("<x:t>00000102</x:t>", strings);
                Assert.Contains("<x:row r=\"11\"", sheet);
                Assert.Equal(Regex.Matches(sheet, "<x:c ").Count, Regex.Matches(sheet, "<x:c [^>]*t=\"s\"").Count);
            }
            main.Dispose();
        }

        [Fact]
        public void SavedFilteredLogHoldsTheShownRecordsOnce()
        {
            var (main, project, _) = Loaded("_allRadioButton");
            project.FilterManager.CreateFilter(EFilterType.System);
            project.FilterManager.Repository.Get().Single().Enabled = true;
            var path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".CAN");

            AnswerFileWindow("_allRadioButton");
            project.FileManager.Save(path);

            var log = File.ReadAllBytes(((FileStream) project.FileManager.Repository.Stream).Name);
            Assert.Equal(log.Skip(16).Take(16).Concat(log.Skip(96).Take(16)), File.ReadAllBytes(path));
            main.Dispose();
        }

        [Fact]
        public void ClearEmptiesTheFileTheTablesAndTheLogList()
        {
            var (main, project, view) = NewProject();
            project.Settings = new ProjectSettings(project.Settings) {CanInterfaces = new[] {new CanInterface {Number = 0}}};
            AnswerFileWindow("_allRadioButton");
            project.FileManager.Load(TenRecords());
            var table = All(view).OfType<UniqueMessagesCanInterfaceView>().Single();
            Pump(() => table.RowCount > 0);

            Click(view, "ClearToolStripButtonOnClick");

            Assert.Equal(0, project.FileManager.Repository.Stream.Length);
            Assert.Empty(project.MessageManager.Repositories[0].Get());
            Assert.Equal(0, table.RowCount);
            var log = Field<LogListView>(view, "_logListView");
            Assert.Equal(0, project.LogTest.Count);
            Assert.Equal(0, log.VirtualListSize);

            AnswerFileWindow("_allRadioButton");
            project.FileManager.Load(TenRecords());
            Pump(() => log.VirtualListSize == 10);
            Assert.Equal(10, project.LogTest.Count);
            main.Dispose();
        }

        [Fact]
        public void FiltersAreAddedSavedLoadedAndChangeTheLog()
        {
            var (main, project, view) = Loaded("_allRadioButton");
            var filters = Field<FilterViewTest>(view, "_filterView");
            foreach (var type in new[] {"General", "System", "Application", "Boot", "Object", "Info", "File"})
                Click(filters, type + "FilterToolStripMenuItemOnClick");
            Click(filters, "MotorFilterToolStripButtonOnClick");
            var grid = Field<FilterDataGridView>(filters, "_filterDataGridView");
            Assert.Equal(8, grid.RowCount);

            var path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".filter.xml");
            project.FilterManager.Save(path);
            project.FilterManager.Load(path, true);
            Assert.Equal(new[] {"General", "System", "Application", "Boot", "Object", "Info", "File", "Motor"},
                project.FilterManager.Repository.Get().Select(x => x.Type.ToString()));

            project.FilterManager.Repository.Get().OfType<SystemFilter>().Single().Enabled = true;
            Assert.Equal(new[] {1, 6}, Enumerable.Range(0, project.LogTest.Count).Select(i => project.LogTest[i]));
            main.Dispose();
        }

        [Fact]
        public void SelectingAnotherFilterReleasesTheOldSettingsAndKeepsTheirFilter()
        {
            var (main, project, view) = NewProject();
            var filters = Field<FilterViewTest>(view, "_filterView");
            Click(filters, "ObjectFilterToolStripMenuItemOnClick");
            Click(filters, "SystemFilterToolStripMenuItemOnClick");
            var objectFilter = project.FilterManager.Repository.Get().OfType<ObjectFilter>().Single();
            objectFilter.SourceNnd = 0x15;
            objectFilter.EnabledSourceNnd = true;
            var grid = Field<FilterDataGridView>(filters, "_filterDataGridView");
            var settings = Field<Components.Filters.FilterSettingsComponent>(filters, "_filterSettingsComponent");

            grid.SelectFirst();
            var objectSettings = Field<Components.Filters.FilterSettings>(settings, "_specialFilterSettings");
            grid.SelectLast();

            Assert.True(objectSettings.IsDisposed);
            Assert.DoesNotContain(typeof(Filter).GetField("PropertyChanged", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .GetValue(objectFilter) is Delegate handlers ? handlers.GetInvocationList() : new Delegate[0], x => x.Target == objectSettings);
            Assert.True(objectFilter.EnabledSourceNnd);
            Assert.Equal(0x15, objectFilter.SourceNnd);
            main.Dispose();
        }

        /// <summary>A new project with one filter added from the filter menu and shown in the settings panel.</summary>
        private static (Main, Project, Components.Filters.FilterSettings) NewFilterSettings(string menuItemHandler)
        {
            var (main, project, view) = NewProject();
            var filters = Field<FilterViewTest>(view, "_filterView");
            Click(filters, menuItemHandler);
            Field<FilterDataGridView>(filters, "_filterDataGridView").SelectFirst();
            return (main, project, Field<Components.Filters.FilterSettings>(Field<Components.Filters.FilterSettingsComponent>(filters, "_filterSettingsComponent"), "_specialFilterSettings"));
        }

        [Fact]
        public void GeneralFilterBoxesAreClearedAndRetyped()
        {
            var (main, project, settings) = NewFilterSettings("GeneralFilterToolStripMenuItemOnClick");
            var filter = project.FilterManager.Repository.Get().OfType<GeneralFilter>().Single();
            var address = Field<CheckBox>(settings, "_enabledAddressFilterCheckBox");

            Field<MaskedTextBox>(settings, "_addressTemplateFilterMaskedTextBox").Text = "";
            address.Checked = !address.Checked;
            address.Checked = !address.Checked;
            Field<MaskedTextBox>(settings, "_dataTemplateFilterMaskedTextBox").Text = "";
            Field<MaskedTextBox>(settings, "_dataTemplateFilterMaskedTextBox").Text = "F";

            Assert.Equal(0u, filter.TemplateAddress);
            Assert.Equal(0xF0ul, filter.TemplateData);
            main.Dispose();
        }

        [Fact]
        public void NonHexTextInAFilterBoxSwitchesTheCriterionOff()
        {
            var (main, project, settings) = NewFilterSettings("SystemFilterToolStripMenuItemOnClick");
            var filter = project.FilterManager.Repository.Get().OfType<SystemFilter>().Single();
            var box = Field<MaskedTextBox>(settings, "_messageTypeFilterMaskedTextBox");

            box.Text = "1F";
            box.Text = "G1";
            Control component = settings;
            while (!(component is Components.Filters.FilterSettingsComponent)) component = component.Parent;
            var number = Field<TextBox>(Field<Components.Filters.BaseFilterSettings>(component, "_baseFilterSettings"), "_numberCanFilterTextBox");
            number.Text = "2";
            number.Text = "A1";

            Assert.False(filter.EnabledMessageType);
            Assert.False(filter.EnabledCan);
            main.Dispose();
        }

        [Fact]
        public void SendRowsAreSavedAndLoaded()
        {
            var (main, project, view) = NewProject();
            Click(Field<SendingView>(view, "_sendingView"), "AddToolStripButtonOnClick");
            project.SendMessageManager.Repository.Get().Single().Id = 0x321;
            var path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".syravik_send_messages");

            project.SendMessageManager.Save(path);
            project.SendMessageManager.Load(path, false);

            Assert.Equal(new uint[] {0x321, 0x321}, project.SendMessageManager.Repository.Get().Select(x => x.Id));
            project.SendMessageManager.Load(path, true);
            Assert.Single(project.SendMessageManager.Repository.Get());
            main.Dispose();
        }

        [Fact]
        public void SendPanelStaysWhenThePinIsPushedBack()
        {
            var (main, _, view) = NewProject();
            var sending = Field<SendingView>(view, "_sendingView");

            Click(sending, "AutoHideSettingsPanelButtonOnClick");
            Click(sending, "AutoHideSettingsPanelButtonOnClick");

            Assert.NotEqual(0, Field<TableLayoutPanelWithSeparator>(sending, "_tableLayoutPanelWithSeparator").ColumnStyles[2].Width);
            main.Dispose();
        }

        [Fact]
        public void SendPanelComesBackAfterTheSelectionIsClearedTwice()
        {
            var (main, _, view) = NewProject();
            var sending = Field<SendingView>(view, "_sendingView");
            var grid = Field<SendMessagesDataGridView>(sending, "_sendMessagesDataGridView");
            Click(sending, "AddToolStripButtonOnClick");
            Click(sending, "AutoHideSettingsPanelButtonOnClick");

            grid.ResetSelection();
            grid.ResetSelection();
            grid.SelectFirst();

            Assert.NotEqual(0, Field<TableLayoutPanelWithSeparator>(sending, "_tableLayoutPanelWithSeparator").ColumnStyles[2].Width);
            main.Dispose();
        }

        [Fact]
        public void SendIdentifierKeepsItsValueWhileItsFieldIsCleared()
        {
            var (main, project, view) = NewProject();
            var sending = Field<SendingView>(view, "_sendingView");
            Click(sending, "AddToolStripButtonOnClick");
            Field<SendMessagesDataGridView>(sending, "_sendMessagesDataGridView").SelectFirst();
            var identifier = Field<MaskedTextBox>(Field<SendingMessageComponent>(sending, "_sendingMessageComponent"), "_identifierSendingMessageMaskedTextBox");

            identifier.Text = "00000321";
            identifier.Text = "";

            Assert.Equal(0x321u, project.SendMessageManager.Repository.Get().Single().Id);
            main.Dispose();
        }

        [Fact]
        public void SendRowClickedIsDeletedAndTheOthersStandUnderTheirHeaders()
        {
            var (main, project, view) = NewProject();
            var sending = Field<SendingView>(view, "_sendingView");
            var grid = Field<SendMessagesDataGridView>(sending, "_sendMessagesDataGridView");
            for (var i = 0; i < 3; i++) Click(sending, "AddToolStripButtonOnClick");
            var first = project.SendMessageManager.Repository.GetByKey(0);
            first.Id = 0x7AA; first.NumberCan = 1; first.Data = 0x0102030405060708; first.Count = 5; first.Period = 100;
            project.SendMessageManager.Repository.Edit(first);
            Field<System.Windows.Forms.TabControl>(view, "_controlsTabControl").SelectedTab = Field<TabPage>(view, "SendMessageTabPage");
            Pump(() => true);

            grid.CurrentCell = grid[0, 0];
            grid.CurrentCell = grid[0, 2];
            Assert.Equal(2, grid.RowSelectedIndex);
            Click(sending, "DeleteToolStripButtonOnClick");

            Assert.Equal(2, grid.RowCount);
            Assert.Equal(new object[] {"000007AA", 2, "0102030405060708", 5, 100}, Enumerable.Range(3, 5).Select(x => grid[x, 0].Value));
            main.Dispose();
        }

        [Fact]
        public void SendPanelSeparatorMovesByTheDraggedAmount()
        {
            var (main, _, view) = NewProject();
            var sending = Field<SendingView>(view, "_sendingView");
            Click(sending, "AddToolStripButtonOnClick");
            var table = Field<TableLayoutPanelWithSeparator>(Field<SendingMessageComponent>(sending, "_sendingMessageComponent"), "_tableLayoutPanel");
            var pixelsPerPercent = (table.Width - 4) / 100f;

            typeof(Control).GetMethod("OnMouseUp", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(table.SeparatorPanel, new object[] {new MouseEventArgs(MouseButtons.Left, 1, 2 + (int) (10 * pixelsPerPercent), 5, 0)});

            Assert.Equal(50 + (int) (10 * pixelsPerPercent) / pixelsPerPercent, table.ColumnStyles[0].Width, 3);
            main.Dispose();
        }

        [Fact]
        public void GridMenuTogglesTheLogGrid()
        {
            var (main, _, view) = NewProject();
            var item = Field<ToolStripMenuItem>(main, "GridLogToolStripMenuItem");

            item.PerformClick();
            var on = Field<LogListView>(view, "_logListView").GridLines;
            item.PerformClick();

            Assert.True(on);
            Assert.False(Field<LogListView>(view, "_logListView").GridLines);
            main.Dispose();
        }

        [Fact]
        public void HelpAndSettingsOpenTheirWindows()
        {
            var main = new Main();
            Form about = null, settings = null;
            WhenShown<About>(form => { about = form; form.Close(); });
            Click(main, "HelpMenuToolStripMenuItem_Click");
            WhenShown<Test>(form => { settings = form; form.Close(); });
            Click(main, "SettingsMenuToolStripMenuItem_Click");

            Assert.NotNull(about);
            Assert.NotNull(settings);
            main.Dispose();
        }

        private static System.Collections.Generic.IEnumerable<Control> All(Control control) => MainWindowTests.All(control);
    }
}
