/*
 * A map control that owns one track layer and turns a double-click near a stored packet into a
 * MessageClick event carrying that packet's UTC time. The constructor creates the layer, which
 * registers itself with this control, and Dispose releases the layer before the base control.
 * Static registry helpers read and write the tile cache folder under the current user's key,
 * falling back to a folder next to the executable. Period selection only records whether a valid
 * range was set.
 */
namespace SyraVik.map
{
    using System;
    using System.Drawing;
    using System.IO;
    using System.Windows.Forms;
    using Microsoft.Win32;
    using osmc;
    using SyraVik.map.protocols.PS;

    public class TrackViewMap : OSMMapControl
    {
        private const string csFullDTformat = "dd.MM.yy HH:mm:ss";
        private readonly ProfessionalColorTable _pct;

        #region fields
        /// <summary>
        /// Слой отображения и обработки сообщений
        /// </summary>
        private RenderTrackLayer _mTrackLayer;
        #endregion

        #region Constructors
        /// <summary>
        /// If ToolStripManager.Renderer is not a ToolStripProfessionalRenderer the cast throws. The
        /// catch shows the message and rethrows, so construction fails.
        /// </summary>
        public TrackViewMap(string cachePath, int TrackLayerSize) : base(cachePath, true)
        {
            try
            {
                this.DoubleBuffered = true;

                this._mTrackLayer = new RenderTrackLayer("MainDL", this, TrackLayerSize);

                _pct = ((ToolStripProfessionalRenderer)ToolStripManager.Renderer).ColorTable;
                this.BackColor = _pct.MenuStripGradientEnd;


                //
                // TrackViewMap
                //
                this.Name = "OSM1";
                this.TabStop = true;
                this.Focus();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, @"Exception '" + ex.GetType().Name + @"' in '" + this.GetType().Name + @": " + ex.Message);
                throw;
            }
        }

        ~TrackViewMap()
        {
            this.Dispose(true);
        }
        #endregion

        #region Destructor
        protected override void Dispose(bool disposing)
        {
            // The track layer is disposed only on an explicit dispose of a control that is not yet
            // disposed. Its exceptions are shown in a message box, and those from base.Dispose are
            // ignored.
            if (!this.IsDisposed & disposing)
            {
                try
                {
                    if (this._mTrackLayer != null)
                    {
                        this._mTrackLayer.Dispose();
                        this._mTrackLayer = null;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Exception '" + ex.GetType().Name + "' in '" + this.GetType().Name + ": " + ex.Message);
                }
            }
            try
            {
                base.Dispose(disposing);
            }
            catch (Exception)
            {
                // do nothing
            }
        }
        #endregion

        #region EventShowMessageInfo
        public delegate void MessageClickEventHandler(DateTime _dt);
        /// <summary>
        /// Raised from OnDoubleClick with the UTC time of the first packet found inside the hit
        /// area.
        /// </summary>
        public event MessageClickEventHandler MessageClick
        {
            add { this.MessageClickEvent += value; }
            remove { this.MessageClickEvent -= value; }
        }
        private MessageClickEventHandler MessageClickEvent;
        #endregion

        #region Registry
        private const string csRegistryKey = @"SOFTWARE\SyraVik\map\TrackViewMap";
        private const string csRegistryParameter = @"FileCache";

        /// <summary>
        /// A folder named "(FileCache)" beside the executable, returned when the registry holds no
        /// value.
        /// </summary>
        private static string FileCacheDefault
        {
            get
            {
                FileInfo fi = new FileInfo(Application.ExecutablePath);
                return fi.DirectoryName + Path.DirectorySeparatorChar + "(FileCache)";
            }
        }

        /// <summary>
        /// Both accessors open the key under HKEY_CURRENT_USER for writing and create it when it is
        /// missing, so even a read can create the key. A read always returns the value converted to
        /// a string.
        /// </summary>
        public static string FileCacheRegistry
        {
            get
            {
                string cacheDirectory = "";
                RegistryKey key = Registry.CurrentUser.OpenSubKey(csRegistryKey, true);
                if (key == null)
                {
                    key = Registry.CurrentUser.CreateSubKey(csRegistryKey);
                }
                using (key)
                {
                    cacheDirectory = key.GetValue(csRegistryParameter, FileCacheDefault).ToString();
                }
                return cacheDirectory;
            }
            set
            {
                RegistryKey key = Registry.CurrentUser.OpenSubKey(csRegistryKey, true);
                if (key == null)
                {
                    key = Registry.CurrentUser.CreateSubKey(csRegistryKey);
                }
                using (key)
                {
                    key.SetValue(csRegistryParameter, value);
                }
            }

        }
        #endregion

        #region Property
        public ProfessionalColorTable CurrentColorTable { get { return _pct; } }
        public RenderTrackLayer TrackLayer { get { return this._mTrackLayer; } }
        #endregion

        #region Events
        private struct stMousePS
        {
            public double CenterLat;
            public double LatHeight;
            public double CenterLon;
            public double LonWidth;
        };

        /// <summary>
        /// Searches the buffer in stored order, raises MessageClick for the first packet with
        /// nonzero coordinates inside the hit area, and then stops. The base handler runs
        /// afterwards in every case.
        /// </summary>
        protected override void OnDoubleClick(EventArgs e)
        {
            //
            // Активация сообщения при double-click
            //
            if (_mTrackLayer != null && _mTrackLayer.mesages != null)
            {
                stMousePS mps;
                mps.CenterLat = this.GetCursorLocation.lat;
                mps.CenterLon = this.GetCursorLocation.lon;
                mps.LatHeight = 10 * this.GetCursorLocation.dlat;
                mps.LonWidth = 10 * this.GetCursorLocation.dlon;
                // Latitude is on X and longitude on Y, to match the PointF built below. The area
                // starts at the cursor and extends ten times dlat and ten times dlon from it, so
                // it is not centred: a cursor at lat 50.0 with dlat 0.0001 covers 50.0 to 50.001.
                RectangleF rect = new RectangleF(
                    (float)this.GetCursorLocation.lat,
                    (float)this.GetCursorLocation.lon,
                    (float)(10 * this.GetCursorLocation.dlat),
                    (float)(10 * this.GetCursorLocation.dlon));

                for (int n = 0; n < this._mTrackLayer.mesages.count(); n++)
                {
                    unsafe
                    {
                        GPRS_PACKET* pMsg = this._mTrackLayer.mesages.Item(n);
                        if ((*pMsg).Latitude != 0f && (*pMsg).Longitude != 0f && rect.Contains(new PointF((*pMsg).Latitude, (*pMsg).Longitude)))
                        {
                            try
                            {
                                // Date fields are BCD, read by GetUTC as in the message list;
                                // invalid values throw and are swallowed.
                                DateTime _dt = UnsafeMessageTableData.GetUTC(pMsg);
                                this.MessageClickEvent(_dt);
                            }
                            catch (Exception) { }
                            break;
                        }
                    }
                }
            }
            base.OnDoubleClick(e);
        }
        #endregion

        #region Visualise measures to Period
        public bool VisiblePeriod {get;private set;}
        private int _begin = 0;
        private int _end = 0;

        public void SetPeriod()
        {
            VisiblePeriod = false;
        }
        /// <summary>
        /// Only a begin earlier than end makes the period visible, and equal or reversed dates
        /// clear it.
        /// </summary>
        public void SetPeriod(DateTime begin, DateTime end)
        {
            this.VisiblePeriod = (begin < end);
            if (this.VisiblePeriod)
            {
                this._begin = 0;
                this._end = 0;
            }
        }
        #endregion
    }
}
