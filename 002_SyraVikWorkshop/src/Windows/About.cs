using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Properties;

namespace SyraVik.Workshop.Windows
{
    /// <summary>
    /// Help window: the logo and the licence text that the resources hold.
    /// </summary>
    public class About : Form
    {
        public About()
        {
            var logo = new PictureBox { Dock = DockStyle.Top, Height = 96, Image = Resources.Logo, SizeMode = PictureBoxSizeMode.Zoom };
            var eula = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical, Text = Resources.eula };
            var okButton = new Button { DialogResult = DialogResult.OK, Dock = DockStyle.Bottom, Text = "OK" };

            Controls.Add(eula);
            Controls.Add(logo);
            Controls.Add(okButton);

            AcceptButton = okButton;
            ClientSize = new Size(400, 300);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "О программе SyraVik WorkShop";
        }
    }
}
