using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Windows.Forms;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Views;
using SyraVik.Workshop.Windows;

namespace SyraVik.Workshop.Tests.Workshop
{
    /// <summary>
    /// Test helpers: frames as the gateway sends them, a shown main window with one project, modal
    /// dialogs answered from a timer, and a wait that keeps the UI thread pumping.
    /// </summary>
    internal static class Bench
    {
        public const uint Extended = 0x40000000;

        public static T Field<T>(object owner, string name) => MainWindowTests.Field<T>(owner, name);

        public static void Click(object owner, string handler) => MainWindowTests.Click(owner, handler);

        public static byte[] Frame(int port, uint id, params byte[] data)
        {
            var frame = new byte[16];
            frame[2] = (byte) port;
            frame[3] = (byte) (data.Length << 4);
            BitConverter.GetBytes(id).CopyTo(frame, 4);
            data.CopyTo(frame, 8);
            return frame;
        }

        private static byte Bcd(int value) => (byte) (value / 10 << 4 | value % 10);

        /// <summary>
        /// The time message of SyraVik's "set time": from node 252 (the default time controller).
        /// </summary>
        public static byte[] TimeFrame(DateTime time, byte node = 252) =>
            Frame(0, Extended | 0x4000u | (uint) node << 5 | 30, 0xFF, Bcd(time.Second), Bcd(time.Minute), Bcd(time.Hour),
                Bcd((int) time.DayOfWeek), Bcd(time.Day), Bcd(time.Month), Bcd(time.Year - 2000));

        public static string WriteLog(params byte[][] frames)
        {
            var path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".CAN");
            File.WriteAllBytes(path, frames.SelectMany(x => x).ToArray());
            return path;
        }

        public static (Main main, Project project, ProjectView view) NewProject()
        {
            var main = new Main { Size = new System.Drawing.Size(1000, 800) };
            main.Show();
            Click(main, "CreateProjectToolStripMenuItem_Click");
            var tabs = Field<System.Windows.Forms.TabControl>(main, "ProjectsTabControl");
            var page = tabs.TabPages[tabs.TabCount - 1];
            tabs.SelectedTab = page;
            Pump(() => true);
            var view = page.Controls.OfType<ProjectView>().Single();
            return (main, Field<Project>(view, "_project"), view);
        }

        /// <summary>
        /// Runs action on the first shown form of type T, once it is shown (a modal dialog
        /// included).
        /// </summary>
        public static void WhenShown<T>(Action<T> action) where T : Form
        {
            var timer = new Timer {Interval = 50};
            timer.Tick += (sender, e) =>
            {
                var form = Application.OpenForms.OfType<T>().FirstOrDefault(x => x.Visible);
                if (form == null) return;
                timer.Stop();
                timer.Dispose();
                action(form);
            };
            timer.Start();
        }

        /// <summary>
        /// Answers the next FileWindow: all (no range), an index range, or a time range (the
        /// window's own bounds).
        /// </summary>
        public static void AnswerFileWindow(string mode, int start = 0, int end = 0) => WhenShown<FileWindow>(window =>
        {
            Field<RadioButton>(window, mode).Checked = true;
            if (mode == "_rangeIndexRadioButton")
            {
                var range = Field<Components.NumberRange>(window, "_numericRange");
                Field<NumericUpDown>(range, "_endNumericUpDown").Value = end;
                Field<NumericUpDown>(range, "_startNumericUpDown").Value = start;
            }
            Field<Button>(window, "_applyButton").PerformClick();
        });

        public static void Pump(Func<bool> condition, int milliseconds = 10000)
        {
            var watch = Stopwatch.StartNew();
            do Application.DoEvents();
            while (!condition() && watch.ElapsedMilliseconds < milliseconds && Sleep());
        }

        private static bool Sleep()
        {
            System.Threading.Thread.Sleep(20);
            return true;
        }

        public static ushort FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint) listener.LocalEndpoint).Port;
            listener.Stop();
            return (ushort) port;
        }
    }
}
