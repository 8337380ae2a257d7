using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using SyraVik.Workshop.Components;
using SyraVik.Workshop.Views;
using SyraVik.Workshop.Windows;
using Xunit;

namespace SyraVik.Workshop.Tests.Workshop
{
    public class MainWindowTests
    {
        internal static T Field<T>(object owner, string name) =>
            (T) owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);

        internal static void Click(object owner, string handler) =>
            owner.GetType().GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(owner, new object[] {owner, EventArgs.Empty});

        internal static IEnumerable<Control> All(Control control) =>
            control.Controls.Cast<Control>().SelectMany(x => new[] {x}.Concat(All(x)));

        [Fact]
        public void MainWindowHasItsMenus()
        {
            using (var main = new Main())
            {
                var menu = Field<MenuStrip>(main, "MainMenuStrip");

                Assert.Equal("SyraVik WorkShop", main.Text);
                Assert.Equal(new[] {"Файл", "Правка", "Вид", "Проекты", "Настройки", "Справка"},
                    menu.Items.Cast<ToolStripItem>().Select(x => x.Text));
            }
        }

        [Fact]
        public void CreateProjectAddsATabWithItsViews()
        {
            using (var main = new Main())
            {
                var tabs = Field<System.Windows.Forms.TabControl>(main, "ProjectsTabControl");
                var count = tabs.TabCount;

                Click(main, "CreateProjectToolStripMenuItem_Click");

                Assert.Equal(count + 1, tabs.TabCount);
                var view = Assert.Single(tabs.TabPages[count].Controls.OfType<ProjectView>());
                var controls = All(view).ToList();
                Assert.Single(controls.OfType<LogListView>());
                Assert.Single(controls.OfType<FilterViewTest>());
                Assert.Single(controls.OfType<SendingView>());
                Assert.Equal(Field<Projects.Project>(view, "_project").Settings.CanInterfaces.Length, controls.OfType<UniqueMessagesCanInterfaceView>().Count());
            }
        }

        [Fact]
        public void CloseWithNoProjectOpenDoesNothing()
        {
            using (var main = new Main())
            {
                main.Show();
                Click(main, "CloseMenuToolStripMenuItem_Click");

                Assert.Equal(0, Field<System.Windows.Forms.TabControl>(main, "ProjectsTabControl").TabCount);
            }
        }

        [Fact]
        public void CreateProjectAfterClosingTheFirstTakesAFreeName()
        {
            using (var main = new Main())
            {
                var tabs = Field<System.Windows.Forms.TabControl>(main, "ProjectsTabControl");
                Click(main, "CreateProjectToolStripMenuItem_Click");
                Click(main, "CreateProjectToolStripMenuItem_Click");
                tabs.SelectedIndex = 0;
                Click(main, "CloseMenuToolStripMenuItem_Click");

                Click(main, "CreateProjectToolStripMenuItem_Click");

                Assert.Equal(new[] {"Project 2", "Project 3"}, tabs.TabPages.Cast<TabPage>().Select(x => x.Text));
            }
        }
    }
}
