// Stand-in for the osmc map control library (no package serves it): a layer drawn over the map.
// The map calls Render of each visible layer in its DatabaseLayers after the tiles.
using System;
using System.Drawing;

namespace osmc
{
    public abstract class CLayer : IDisposable
    {
        public CLayer(string name, OSMMapControl map)
        {
            this.Name = name;
            this.MapForm = map;
        }

        public string Name { get; private set; }
        public OSMMapControl MapForm { get; set; }
        public bool Visible { get; set; } = true;

        /// <summary>
        /// Draws the layer. A point whose tile is T with pixel P in it lies on screen at
        /// (T - aTopLeftTile) * 256 + aOffsetToCenter + P.
        /// </summary>
        public abstract void Render(Graphics g, Point aTopLeftTile, Point aOffsetToCenter);

        public virtual void Clear()
        {
            if (this.MapForm != null) this.MapForm.Invalidate();
        }

        public virtual void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
        }
    }
}
