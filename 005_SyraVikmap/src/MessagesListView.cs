using SyraVik.map.protocols.PS;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SyraVik.map
{
    /// <summary>
    /// List view of track messages; rows are filled from the owning map's track layer buffer by
    /// index.
    /// </summary>
    public class MessagesListView : ListView
    {
       private TrackViewMap m_trackmap;

        public MessagesListView(TrackViewMap trackmap)
        {
            this.m_trackmap = trackmap;
            this.SuspendLayout();

            this.DoubleBuffered = true;
            this.View = View.Details;
            this.FullRowSelect = true;
            this.MultiSelect = false;
            this.VirtualMode = false;
            this.VirtualListSize = 0;

            this.Font = new Font("Consolas", 9F, FontStyle.Regular, GraphicsUnit.Point, 204);

            this.OnBuildColumns();

            this.ResumeLayout(false);
        }

        ~MessagesListView()
        {
            this.Dispose(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (this.m_trackmap != null)
            {
                this.m_trackmap = null;
            }
            base.Dispose(disposing);
        }

        protected override unsafe void OnRetrieveVirtualItem(RetrieveVirtualItemEventArgs e)
        {
            // Runs only when VirtualMode is on; the constructor turns it off, so a subclass must
            // enable it and set VirtualListSize for rows to come from the buffer.
            GPRS_PACKET* pak = this.m_trackmap.TrackLayer.mesages.Item(e.ItemIndex);
            DateTime utc = UnsafeMessageTableData.GetUTC(pak);
            this.OnFillListViewItem(e.Item, *pak, utc);

            base.OnRetrieveVirtualItem(e);
        }
        public TrackViewMap TrackViewMap { get => this.m_trackmap; }

        protected virtual void OnBuildColumns()
        {
        }

        protected virtual void OnFillListViewItem(ListViewItem lvi, GPRS_PACKET data, DateTime utc)
        {
            // The item name carries the message time converted from UTC to local time, to the
            // second.
            lvi.Name = utc.ToLocalTime().ToString("dd.MM.yyyy HH.mm.ss");
        }
    }
}
