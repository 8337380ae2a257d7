/*
 * Extends the WinForms tab control so pages can be added by title and the selected page removed,
 * with a one-item context menu whose click closes the menu and then deletes the selected tab.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SyraVik.Workshop
{
    public class MyTabControl : TabControl
    {
        private ContextMenuStrip _contextMenuTabPage;

        public MyTabControl()
        {
        }

        public void AddTab(string projectName)
        {
            this.TabPages.Add(new TabPage(projectName));
        }

        public void DeleteTab()
        {
            // Acts on whichever page is selected at call time, so the menu's click removes the
            // current tab.
            this.TabPages.Remove(this.SelectedTab);
        }

        private void Init()
        {
        }

        private void InitUI()
        {
            _contextMenuTabPage = new ContextMenuStrip()
            {
                Items = { new ToolStripMenuItem()
                {
                    Image = Properties.Resources.Close16x16,
                    ImageTransparentColor = Color.Magenta,
                    Name = "CloseToolStripMenuItem",
                    Text = "Закрыть",
                }}
            };
        }

        private void InitEvents()
        {
            // Item 0 is the close item built in InitUI, so InitUI must run first or this field is
            // null.
            _contextMenuTabPage.Items[0].Click += (sender, args) =>
            {
                _contextMenuTabPage.Close();

                DeleteTab();
            };
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
        }


        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
        }
    }
}
