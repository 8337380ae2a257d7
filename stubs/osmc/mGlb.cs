// Stand-in for the osmc map control library (no package serves it): the tile arithmetic that
// SyraVik.map calls. Web-Mercator with 256-pixel tiles, as the OpenStreetMap tile servers use.
using System;
using System.Drawing;

namespace osmc
{
    public static class mGlb
    {
        /// <summary>
        /// Tile that holds the point at the zoom; aPixelInTile gets the point's pixel within that tile.
        /// </summary>
        public static Point CalcTileXY(double lat, double lon, int zoom, ref Point aPixelInTile)
        {
            double n = Math.Pow(2, zoom);
            double rad = lat * Math.PI / 180;
            double x = (lon + 180) / 360 * n;
            double y = (1 - Math.Log(Math.Tan(rad) + 1 / Math.Cos(rad)) / Math.PI) / 2 * n;
            Point tile = new Point((int)Math.Floor(x), (int)Math.Floor(y));
            aPixelInTile = new Point((int)((x - tile.X) * 256), (int)((y - tile.Y) * 256));
            return tile;
        }
    }
}
