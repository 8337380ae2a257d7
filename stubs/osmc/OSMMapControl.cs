// Stand-in for the osmc map control library (no package serves it; the real one is a tile
// renderer). A plain UserControl: it paints the tiles it finds in its cache folder
// ({cache}/{zoom}/{x}/{y}.png), the background colour where there is none, then each visible
// layer. It never goes to the network.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace osmc
{
    /// <summary>
    /// Position under the cursor, and the positive change of latitude and longitude per pixel there.
    /// </summary>
    public struct CursorLocation
    {
        public double lat;
        public double lon;
        public double dlat;
        public double dlon;
    }

    public class OSMMapControl : UserControl
    {
        private readonly string m_cachePath;
        private int m_zoom = 10;
        private double m_lat;
        private double m_lon;
        private Point m_mouse;

        /// <summary>
        /// useCache is taken as given: the stand-in only ever reads the cache folder.
        /// </summary>
        public OSMMapControl(string cachePath, bool useCache)
        {
            this.m_cachePath = cachePath;
            this.ResizeRedraw = true;
        }

        public List<CLayer> DatabaseLayers { get; } = new List<CLayer>();

        /// <summary>
        /// Accepted for the host; the stand-in repaints at once on every resize.
        /// </summary>
        public bool TimerModeResize { get; set; }

        public int Zoom
        {
            get { return this.m_zoom; }
            set { this.m_zoom = value; this.Invalidate(); }
        }

        public double CenterLat
        {
            get { return this.m_lat; }
            set { this.m_lat = value; this.Invalidate(); }
        }

        public double CenterLon
        {
            get { return this.m_lon; }
            set { this.m_lon = value; this.Invalidate(); }
        }

        public CursorLocation GetCursorLocation
        {
            get
            {
                Point tl = this.TopLeftPixel();
                double n = 256 * Math.Pow(2, this.m_zoom);
                double y = tl.Y + this.m_mouse.Y;
                CursorLocation cl;
                cl.lon = (tl.X + this.m_mouse.X) / n * 360 - 180;
                cl.lat = PixelToLat(y, n);
                cl.dlon = 360 / n;
                cl.dlat = cl.lat - PixelToLat(y + 1, n);
                return cl;
            }
        }

        public bool LatLonInView(double lat, double lon)
        {
            Point p = this.ToScreen(lat, lon);
            return this.ClientRectangle.Contains(p);
        }

        /// <summary>
        /// Tiles are read from the cache folder at every paint, so a repaint reloads them.
        /// </summary>
        public void ReloadMap()
        {
            this.Invalidate();
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            this.m_mouse = e.Location;
            base.OnMouseMove(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            this.m_mouse = e.Location;
            base.OnMouseDown(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Point tl = this.TopLeftPixel();
            Point topLeftTile = new Point(FloorDiv(tl.X), FloorDiv(tl.Y));
            Point offset = new Point(topLeftTile.X * 256 - tl.X, topLeftTile.Y * 256 - tl.Y);
            for (int x = offset.X, tx = topLeftTile.X; x < this.ClientSize.Width; x += 256, tx++)
            {
                for (int y = offset.Y, ty = topLeftTile.Y; y < this.ClientSize.Height; y += 256, ty++)
                {
                    string file = Path.Combine(this.m_cachePath, this.m_zoom.ToString(), tx.ToString(), ty + ".png");
                    if (File.Exists(file))
                    {
                        using (Image tile = Image.FromFile(file)) e.Graphics.DrawImage(tile, x, y, 256, 256);
                    }
                }
            }
            foreach (CLayer layer in this.DatabaseLayers.ToArray())
            {
                if (layer.Visible) layer.Render(e.Graphics, topLeftTile, offset);
            }
        }

        private Point ToScreen(double lat, double lon)
        {
            Point tl = this.TopLeftPixel();
            Point inTile = default(Point);
            Point tile = mGlb.CalcTileXY(lat, lon, this.m_zoom, ref inTile);
            return new Point(tile.X * 256 + inTile.X - tl.X, tile.Y * 256 + inTile.Y - tl.Y);
        }

        /// <summary>
        /// Global pixel (tile * 256 + pixel in tile) at the control's top left corner.
        /// </summary>
        private Point TopLeftPixel()
        {
            Point inTile = default(Point);
            Point tile = mGlb.CalcTileXY(this.m_lat, this.m_lon, this.m_zoom, ref inTile);
            return new Point(tile.X * 256 + inTile.X - this.ClientSize.Width / 2, tile.Y * 256 + inTile.Y - this.ClientSize.Height / 2);
        }

        private static int FloorDiv(int pixel)
        {
            return (int)Math.Floor(pixel / 256.0);
        }

        private static double PixelToLat(double y, double n)
        {
            return Math.Atan(Math.Sinh(Math.PI * (1 - 2 * y / n))) * 180 / Math.PI;
        }
    }
}
