/*
 * Shows the track's stored packets as a virtual, details-mode list of rows with time, latitude and
 * longitude. Each row is built on demand from the packet buffer of the owning map's track layer,
 * so the list keeps no copies of its own. VirtualListSize must be kept in step with that buffer's
 * count by the code that hosts the list.
 */
using SyraVik.map.protocols.PS;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SyraVik.map
{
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
            this.VirtualMode = true;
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
            // Rows come from the buffer by index; the host sets VirtualListSize to the packet count.
            GPRS_PACKET* pak = this.m_trackmap.TrackLayer.mesages.Item(e.ItemIndex);
            // GetUTC throws when a time byte is not valid BCD or decodes to an impossible date,
            // and that exception is not caught here. The packet is then passed by value, so the
            // fill method gets a copy.
            DateTime utc = UnsafeMessageTableData.GetUTC(pak);
            e.Item = new ListViewItem();
            this.OnFillListViewItem(e.Item, *pak, utc);

            base.OnRetrieveVirtualItem(e);
        }
        public TrackViewMap TrackViewMap { get => this.m_trackmap; }

        protected virtual void OnBuildColumns()
        {
            this.Columns.Add("Time", 140);
            this.Columns.Add("Latitude", 90);
            this.Columns.Add("Longitude", 90);
        }

        /// <summary>
        /// Subitems are added in the same order as the columns from OnBuildColumns, so an override
        /// of one needs a matching override of the other.
        /// </summary>
        protected virtual void OnFillListViewItem(ListViewItem lvi, GPRS_PACKET data, DateTime utc)
        {
            // The row text and name carry the message time converted from UTC to local time, to the
            // second.
            lvi.Text = lvi.Name = utc.ToLocalTime().ToString("dd.MM.yyyy HH.mm.ss");
            // F6 always prints six decimals, so a latitude of 12.5 shows as 12.500000.
            lvi.SubItems.Add(data.Latitude.ToString("F6"));
            lvi.SubItems.Add(data.Longitude.ToString("F6"));
        }
    }
}
