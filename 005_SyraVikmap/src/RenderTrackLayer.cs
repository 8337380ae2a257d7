/*
 * Draws a vehicle track on the map from packets held in a fixed-size buffer that this layer owns
 * and that callers fill through the mesages property. Render walks the buffer in stored order and
 * hands each packet to DrawSegment. DrawSegment turns the packet into screen pixels and joins it
 * to the previous point, whose position and visibility travel between calls as ref arguments. A
 * packet that cannot be placed resets that state, so the line breaks instead of bridging the gap.
 * Markers that depend on zoom, and an optional centre image, are drawn on top.
 */
using SyraVik.map.protocols.PS;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SyraVik.map
{
    using my = Properties.Resources;
    using osmc;

    public class RenderTrackLayer : CLayer
    {
        /// <summary>
        /// Sized once in the constructor from TrackLayerSize and read by Render, by the message
        /// list and by the double-click lookup.
        /// </summary>
        private UnsafeMessageTableData m_mesages;

        public bool ShowCenterPointer = true;
        private Bitmap CenterImage;

        private Pen penTrack;
        private Pen penTrackShadow;
        private Pen penTrackAlt;
        private Pen penTrackShadowAlt;

        public Pen penQ = null;
        public Pen penT = null;
        public Pen penA = null;
        public Pen penR = null;

        private Bitmap ImageLastWaypoint;
        private Bitmap Arrow5;
        private Font fontLabel;
        private Brush brushLabel;
        private Brush brushLabelBacground;
        private Brush brushLabelShadow;
        private StringFormat sfLabel;


        private Bitmap ImageStopWaypoint;
        private Bitmap ImageMarkerWaypoint;
        private Bitmap ImageArrowWaypoint;
        private Bitmap ImageArrowWaypoint16;

        private Font fontTable;
        private Font fontTableAlt;
        private Brush brushTable;
        private Brush brushTableBacground;
        private StringFormat sfTable;

        private int previos_dsts = 0;

        public UnsafeMessageTableData mesages { get => m_mesages; }
        public int AlternativePeriod { get; set; }
        public bool AllowAlternative { get; set; }
        public bool AlternativeOnly { get; set; }
        public DateTime AlternativeDateTime { get; set; }

        /// <summary>
        /// Adds itself to the map's DatabaseLayers as a side effect, which is how the map comes to
        /// render it; Dispose removes it again.
        /// </summary>
        public RenderTrackLayer(string Name, OSMMapControl aMapForm, int TrackLayerSize) : base("", aMapForm)
        {
            this.MapForm = aMapForm;
            this.m_mesages = new UnsafeMessageTableData(TrackLayerSize);

            this.MapForm.DatabaseLayers.Add(this);

            // start stop picture
            ImageStopWaypoint = my.mmRed12x20c24;
            // Magenta is the key colour for the waypoint and centre bitmaps, while the arrow
            // bitmaps below take the colour of their own top-left pixel as transparent.
            ImageStopWaypoint.MakeTransparent(Color.Magenta);
            SetImg(ref ImageLastWaypoint, my.mmLast12x20c24);
            penQ = new Pen(ImageLastWaypoint.GetPixel(2, 2), 2);
            SetImg(ref ImageMarkerWaypoint, my.mmTGreen16c24);
            ImageArrowWaypoint16 = my.arrow_16;
            ImageArrowWaypoint16.MakeTransparent(ImageArrowWaypoint16.GetPixel(0, 0));
            ImageArrowWaypoint = my.arrow_24;
            ImageArrowWaypoint.MakeTransparent(ImageArrowWaypoint.GetPixel(0, 0));
            Arrow5 = my.ArrowBlue;
            Arrow5.MakeTransparent(Arrow5.GetPixel(0, 0));


            // start stop picture
            CenterImage = my.CenterPointer;
            CenterImage.MakeTransparent(Color.Magenta);

            // The visible track line is 1 pixel wide in the full colour, and a 4-pixel, partly
            // transparent pen of the same colour is drawn beneath it as a halo.
            this.SetPenTrack(Color.Red, 4);
            this.SetPenTrackAlt(Color.DarkGreen, 4);

            fontLabel = new Font("Arial", 8, FontStyle.Regular);
            brushLabel = new SolidBrush(Color.Black);
            brushLabelShadow = new SolidBrush(Color.FromArgb(
                99, Color.White.R,
                Color.White.G, Color.White.B));
            brushLabelBacground = new SolidBrush(Color.FromArgb(120, Color.WhiteSmoke));
            sfLabel = new StringFormat(StringFormatFlags.NoWrap);
            sfLabel.LineAlignment = StringAlignment.Center;
            sfLabel.Alignment = StringAlignment.Near;
            sfLabel.Trimming = StringTrimming.None;

            fontTable = new Font("Arial", 8, FontStyle.Bold);
            fontTableAlt = new Font("Arial", 8, FontStyle.Regular);
            brushTable = new SolidBrush(Color.Black);
            brushTableBacground = new SolidBrush(Color.FromArgb(220, Color.SkyBlue));
            sfTable = new StringFormat(StringFormatFlags.NoWrap);
            sfTable.LineAlignment = StringAlignment.Center;
            sfTable.Alignment = StringAlignment.Near;
            sfTable.Trimming = StringTrimming.EllipsisCharacter;

        }


        ~RenderTrackLayer()
        {
            Dispose(false);
        }

        #region Destructor
        /// <summary>
        /// All release steps share one try block whose exceptions are ignored, so a failure there
        /// still lets the layer leave MapForm.DatabaseLayers and reach base.Dispose, though it
        /// skips the rest of the block. Pens, fonts, string formats and the last-waypoint bitmap
        /// are disposed, and each handled field is set to null.
        /// </summary>
        public override void Dispose()
        {
            try
            {
                penQ = null;
                penT = null;
                penA = null;
                penR = null;

                if (penTrack != null)
                {
                    penTrack.Dispose();
                    penTrack = null;
                }
                if (penTrackShadow != null)
                {
                    penTrackShadow.Dispose();
                    penTrackShadow = null;
                }

                if (fontTable != null)
                {
                    fontTable.Dispose();
                    fontTable = null;
                }
                if (fontTableAlt != null)
                {
                    fontTableAlt.Dispose();
                    fontTableAlt = null;
                }
                if (brushTable != null)
                {
                    brushTable = null;
                }
                if (sfTable != null)
                {
                    sfTable.Dispose();
                    sfTable = null;
                }

                if (fontLabel != null)
                {
                    fontLabel.Dispose();
                    fontLabel = null;
                }
                if (brushLabel != null)
                {
                    brushLabel = null;
                }
                if (brushLabelShadow != null)
                {
                    brushLabelShadow = null;
                }
                if (sfLabel != null)
                {
                    sfLabel.Dispose();
                    sfLabel = null;
                }
                if (ImageLastWaypoint != null)
                {
                    ImageLastWaypoint.Dispose();
                    ImageLastWaypoint = null;
                }

            }
            catch (Exception) { }

            if (this.MapForm != null)
            {
                try { this.MapForm.DatabaseLayers.Remove(this); } catch (Exception) { }
                this.MapForm = null;
            }
            base.Dispose();
        }
        #endregion

        #region Method
        /// <summary>
        /// Points the given field at the resource bitmap and makes magenta transparent in that same
        /// bitmap object.
        /// </summary>
        private void SetImg(ref Bitmap img, Image resource)
        {
            img = (Bitmap)resource;
            img.MakeTransparent(Color.Magenta);
        }

        /// <summary>
        /// The shadow pen keeps the colour's RGB with alpha 98 of 255 and takes the given width.
        /// For example, Color.Red with width 4 gives a 4-pixel pen of (98, 255, 0, 0) and a 1-pixel
        /// solid red pen.
        /// </summary>
        private void SetPenTrack(Color PenColor, int Width)
        {
            penTrack = new Pen(PenColor, 1);
            Color c = PenColor;
            penTrackShadow = new Pen(Color.FromArgb(98, c.R, c.G, c.B), Width);
        }
        private void SetPenTrackAlt(Color PenColor, int Width)
        {
            penTrackAlt = new Pen(PenColor, 1);
            Color c = PenColor;
            penTrackShadowAlt = new Pen(Color.FromArgb(98, c.R, c.G, c.B), Width);
        }


        /// <summary>
        /// MakeTransparent changes the passed bitmap in place, and an Image that is not a Bitmap
        /// makes the cast throw.
        /// </summary>
        public void SetCenterImage(Image image, Color transparentColor)
        {
            this.CenterImage = (Bitmap)image;
            this.CenterImage.MakeTransparent(transparentColor);
        }

        #endregion

        #region StandartMethod
        public override void Clear()
        {
            base.Clear();
        }

        // потоковая отрисовка может преолучить управление и испортить буфер сообщений в очистке
        public override unsafe void Render(Graphics g, Point aTopLeftTile, Point aOffsetToCenter)
        {
            // An exception while drawing is reported in a message box instead of being rethrown,
            // and the rest of this layer's frame is skipped.
            try
            {
                if (Visible)
                {
                    // draw point
                    bool isFromPointInView = false;
                    // A start of -1,-1 means there is no previous point yet, so the first valid
                    // packet only sets the start and draws nothing.
                    int fromX = -1;
                    int fromY = -1;
                    for (int i = 0; i < this.m_mesages.count(); i++)
                    {
                        GPRS_PACKET* pMsg = this.m_mesages.Item(i);
                        bool res = this.DrawSegment(g,
                            pMsg,
                            aTopLeftTile,
                            aOffsetToCenter,
                            ref fromX,
                            ref fromY,
                            ref isFromPointInView);
                        // DrawSegment returns false for a null packet or a zero longitude.
                        // Clearing the start point then keeps the next valid packet from being
                        // joined to a point before the gap.
                        if (!res)
                        {
                            fromX = -1;
                            fromY = -1;
                        }
                    }

                    // The image is centred on the client area: with a width of 800 and a 32-pixel
                    // image, X is 400 - 16 = 384, plus ClientRectangle.X.
                    if (this.ShowCenterPointer)
                    {
                        // draw center pointer
                        g.DrawImageUnscaled(this.CenterImage, new Point(MapForm.ClientRectangle.X + MapForm.ClientRectangle.Width / 2 - CenterImage.Width / 2, MapForm.ClientRectangle.Y + MapForm.ClientRectangle.Height / 2 - CenterImage.Height / 2));
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show((IWin32Window)null, ex.Message, "Exception '" + ex.GetType().Name + "' in '" + this.GetType().Name + ".Draw'");
            }
        }
        #endregion

        #region Draw
        /// <summary>
        /// Projects one packet to screen pixels and, when there is a previous point, draws the line
        /// to it and maybe a marker. Whether or not anything is drawn, the ref arguments move on to
        /// this packet. Only the early false return leaves them untouched.
        /// </summary>
        private unsafe bool DrawSegment(
            Graphics g,
            GPRS_PACKET* amsg,
            Point aTopLeftTile,
            Point aOffsetToCenter,
            ref int aFromX,
            ref int aFromY,
            ref bool aFromInView)
        {
            if (amsg == null || (*amsg).Longitude == 0f || (*amsg).Longitude == 0) { return false; }

            bool thisInView = this.MapForm.LatLonInView((*amsg).Latitude, (*amsg).Longitude);
            Point thisTileXY;
            thisTileXY = default(Point);
            Point offsetTileValue;
            offsetTileValue = default(Point);

            thisTileXY = osmc.mGlb.CalcTileXY(
                (*amsg).Latitude, (*amsg).Longitude,
                this.MapForm.Zoom,
                ref offsetTileValue);

            // Each tile of difference from the top-left tile adds 256, then the centring offset
            // and the offset from CalcTileXY are added. For example, tile X 1001 against top-left
            // 1000, with aOffsetToCenter.X 40 and offset 100, gives 256 + 40 + 100 = 396.
            int thisX = (thisTileXY.X - aTopLeftTile.X) * 256 + aOffsetToCenter.X + offsetTileValue.X;
            int thisY = (thisTileXY.Y - aTopLeftTile.Y) * 256 + aOffsetToCenter.Y + offsetTileValue.Y;
            // A line is drawn only when the new point has positive screen coordinates and at least
            // one end is inside the map view. Segments wholly outside the view are skipped, while
            // ones crossing its edge are kept.
            if ((thisX > 0) && (thisY > 0) && (thisInView || aFromInView))
            {
                if ((aFromX != -1) || (aFromY != -1))
                {
                    g.DrawLine(this.penTrackShadow, aFromX, aFromY, thisX, thisY);
                    g.DrawLine(this.penTrack, aFromX, aFromY, thisX, thisY);

                    // Markers go only on points that end a drawn segment. Above zoom 15, a point
                    // with Speed over 5 gets the blue arrow rotated by Vector, taken as degrees.
                    // Otherwise, above zoom 14, circles with radius equal to each pen's width (4
                    // and 1) are filled; at lower zoom there is no marker.
                    if ((MapForm.Zoom > 15) && ((*amsg).Speed > 5))
                    {
                        using (var img = rotateImage(Arrow5, (*amsg).Vector)) g.DrawImage(img, thisX - img.Width / 2, thisY - img.Height / 2);
                    }
                    else if (MapForm.Zoom > 14)
                    {
                        g.FillEllipse(penTrackShadow.Brush, thisX - penTrackShadow.Width, thisY - penTrackShadow.Width, 2 * penTrackShadow.Width, 2 * penTrackShadow.Width);
                        g.FillEllipse(penTrack.Brush, thisX - penTrack.Width, thisY - penTrack.Width, 2 * penTrack.Width, 2 * penTrack.Width);
                    }
                }
            }
            // The previous point moves on even when nothing was drawn, so an off-screen point
            // still starts the next segment.
            aFromX = thisX;
            aFromY = thisY;
            aFromInView = thisInView;
            return true;
        }

        /// <summary>
        /// Returns a new bitmap of the same size with b rotated about its centre, so corners that
        /// turn past the canvas are clipped. The caller owns the result and must dispose it, as
        /// DrawSegment does with using.
        /// </summary>
        private Bitmap rotateImage(Bitmap b, float angle)
        {
            Bitmap returnBitmap = new Bitmap(b.Width, b.Height);
            using (Graphics g = Graphics.FromImage(returnBitmap))
            {
                g.TranslateTransform((float)b.Width / 2, (float)b.Height / 2);
                g.RotateTransform(angle);
                g.TranslateTransform(-(float)b.Width / 2, -(float)b.Height / 2);
                g.DrawImage(b, new Point(0, 0));
            }
            return returnBitmap;
        }
        #endregion
    }
}
