using System;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Settings;

namespace SyraVik.Workshop.Windows
{
    /// <summary>
    /// Settings window: edits a copy of the application settings (log and interface tables); OK
    /// replaces them, which saves them.
    /// </summary>
    public class Test : Form
    {
        private readonly ApplicationSettings _settings = (ApplicationSettings) SettingsManager.Settings.Clone();

        public Test()
        {
            var propertyGrid = new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = _settings };
            var okButton = new Button { DialogResult = DialogResult.OK, Dock = DockStyle.Bottom, Text = "OK" };

            okButton.Click += OkButtonOnClick;

            Controls.Add(propertyGrid);
            Controls.Add(okButton);

            AcceptButton = okButton;
            ClientSize = new Size(420, 480);
            StartPosition = FormStartPosition.CenterParent;
            Text = "Настройки";
        }

        private void OkButtonOnClick(object sender, EventArgs e) => SettingsManager.Settings = _settings;
    }
}
