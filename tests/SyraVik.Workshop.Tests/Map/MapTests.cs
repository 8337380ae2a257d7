using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using osmc;
using SyraVik.map;
using SyraVik.map.protocols.PS;
using Xunit;

namespace SyraVik.Workshop.Tests.Map
{
    public class MapTests
    {
        // 15.03.24 12:mm:00 UTC in BCD bytes (day, month, year, hour, minute, second).
        private static void Add(UnsafeMessageTableData t, float lat, float lon, byte minute = 0x30)
        {
            t.AddItem(0, 0x15, 0x03, 0x24, 0x12, minute, 0x00, 0, lat, lon, 0, 0, 0, 0, 0, 0, 0, 0);
        }

        private class TestMap : TrackViewMap
        {
            public TestMap() : base(Path.GetTempPath(), 10)
            {
                this.Size = new Size(400, 300);
                this.Zoom = 12;
                this.CenterLat = 55.75;
                this.CenterLon = 37.62;
            }

            public void DoubleClickAt(int x, int y)
            {
                this.OnMouseMove(new MouseEventArgs(MouseButtons.None, 0, x, y, 0));
                this.OnDoubleClick(EventArgs.Empty);
            }
        }

        [Fact]
        public void RenderDrawsTheTrackLineWhereTheTilesPlaceIt()
        {
            using (var map = new TestMap())
            using (var bmp = new Bitmap(400, 300))
            using (var g = Graphics.FromImage(bmp))
            {
                Add(map.TrackLayer.mesages, 55.74f, 37.60f);
                Add(map.TrackLayer.mesages, 55.76f, 37.64f);
                Point pa = default(Point), pb = default(Point);
                Point ta = mGlb.CalcTileXY(55.74f, 37.60f, 12, ref pa);
                Point tb = mGlb.CalcTileXY(55.76f, 37.64f, 12, ref pb);
                var topLeft = new Point(ta.X, tb.Y);
                var offset = new Point(20, 30);
                int ax = offset.X + pa.X, ay = (ta.Y - tb.Y) * 256 + offset.Y + pa.Y;
                int bx = (tb.X - ta.X) * 256 + offset.X + pb.X, by = offset.Y + pb.Y;

                g.Clear(Color.White);
                map.TrackLayer.Render(g, topLeft, offset);

                bool red = false;
                for (int dx = -1; dx <= 1; dx++)
                    for (int dy = -1; dy <= 1; dy++)
                        red |= bmp.GetPixel((ax + bx) / 2 + dx, (ay + by) / 2 + dy).ToArgb() == Color.Red.ToArgb();
                Assert.True(red);
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(ax, by).ToArgb());
            }
        }

        [Fact]
        public unsafe void GetUtcReadsBcdBytesAndRejectsAnInvalidDate()
        {
            var p = new GPRS_PACKET { UTC0 = 0x15, UTC1 = 0x03, UTC2 = 0x24, UTC3 = 0x12, UTC4 = 0x30, UTC5 = 0x00 };
            Assert.Equal(new DateTime(2024, 3, 15, 12, 30, 0, DateTimeKind.Utc), UnsafeMessageTableData.GetUTC(&p));

            p.UTC1 = 0x13;
            Exception error = null;
            try { UnsafeMessageTableData.GetUTC(&p); } catch (Exception ex) { error = ex; }
            Assert.Contains("15 13 24 12 30 00", error.Message);
        }

        [Fact]
        public unsafe void AddItemPastCapacityIsDroppedAndItemPastItThrows()
        {
            using (var table = new UnsafeMessageTableData(2))
            {
                Add(table, 1f, 1f);
                Add(table, 2f, 2f);
                Add(table, 3f, 3f);
                Assert.Equal(2, table.count());
                Assert.Equal(2f, table.Item(1)->Latitude);
                Assert.Throws<IndexOutOfRangeException>(() => { table.Item(2); });
            }
        }

        [Fact]
        public void DoubleClickNearAPacketReportsItsTime()
        {
            using (var map = new TestMap())
            {
                Add(map.TrackLayer.mesages, 55.75f, 37.62f);
                DateTime? clicked = null;
                map.MessageClick += dt => clicked = dt;

                map.DoubleClickAt(300, 50);
                Assert.Null(clicked);
                map.DoubleClickAt(197, 153);
                Assert.Equal(new DateTime(2024, 3, 15, 12, 30, 0), clicked);
            }
        }

        [Fact]
        public void ListShowsOneRowAPacketWithItsTimeAndPosition()
        {
            using (var map = new TestMap())
            using (var list = new MessagesListView(map))
            {
                Add(map.TrackLayer.mesages, 55.75f, 37.62f);
                Add(map.TrackLayer.mesages, 55.76f, 37.63f, 0x31);
                list.VirtualListSize = map.TrackLayer.mesages.count();

                ListViewItem row = list.Items[1];
                Assert.Equal(new DateTime(2024, 3, 15, 12, 31, 0, DateTimeKind.Utc).ToLocalTime().ToString("dd.MM.yyyy HH.mm.ss"), row.Text);
                Assert.Equal(55.76f.ToString("F6"), row.SubItems[1].Text);
                Assert.Equal(37.63f.ToString("F6"), row.SubItems[2].Text);
                map.TrackLayer.mesages.AddItem(0, 0x15, 0x03, 0x24, 0x12, 0x32, 0x00, 0, 55.77f, 37.64f, 0, 0, 0, 0, 0, 0, 0x1234, 0xAABBCCDD);
                Assert.Equal(0x1234, map.TrackLayer.mesages.Message(2).idCash);
                Assert.Equal(0xAABBCCDDu, map.TrackLayer.mesages.Message(2).data);
            }
        }
    }
}
