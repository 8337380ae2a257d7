/*
 * Displays the log as a virtual-mode list view whose rows are built on demand from Log.IndexList.
 * UpdateUI has the log refill that list and sets the virtual size. It runs on each timer tick, on
 * Log.Update (marshalled to the UI thread) and after a settings change. While the log's timer
 * runs, the newest entry comes first. Once stopped, the order reverts to oldest-first and the list
 * is redrawn.
 */
using SyraVik.Workshop.Logs;
using SyraVik.Workshop.Settings;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SyraVik.Workshop.Components
{
    public class LogListViewComponent : ListView
    {
        #region VARIABLES

        private Timer _timer;
        /// <summary>
        /// True while live updates run. It selects newest-first ordering and is passed on to
        /// GetMessageString.
        /// </summary>
        private bool _timerWork;
        private Log _log;

        #endregion

        #region METHODS

        #region PUBLIC

        public LogListViewComponent(Log log)
        {
            _log = log;
            Init();
            InitUI();
            InitEvents();
        }

        /// <summary>
        /// Применение настроек 
        /// </summary>
        public void ApplySettings()
        {
            Font = new Font("Consolas", _log.Settings.FontSize, FontStyle.Regular, GraphicsUnit.Point,
                Convert.ToByte(204));
            GridLines = _log.Settings.Grid;
            _timer.Interval = (int) _log.Settings.RefreshPeriod;
        }

        public void UpdateUI()
        {
            BeginUpdate();
            _log.FillIndexList();
            VirtualListSize = _log.IndexList.Count;
            EndUpdate();
        }

        #endregion

        #region PRIVATE

        /// <summary>
        /// Each IndexList entry packs the message index in its low 32 bits and an ARGB colour in
        /// its high 32 bits, where zero means black. For example, a low part of 10 with a high part
        /// of 0xFFFF0000 shows message 10 in opaque red.
        /// </summary>
        private void FillListViewItem(ListViewItem item, long index)
        {
            string[] itemString = _log.GetMessageString((int) (index & uint.MaxValue), _timerWork);
            for (int i = 0; i < item.SubItems.Count; i++)
            {
                item.SubItems[i].Text = itemString[i];
            }

            item.ForeColor = index >> 32 == 0 ? Color.Black : Color.FromArgb((int) (index >> 32));
        }

        private void Init()
        {
            _timer = new Timer {Interval = (int) _log.Settings.RefreshPeriod};
        }

        private void InitUI()
        {
            AllowColumnReorder = true;
            DoubleBuffered = true;
            Font = new Font("Consolas", _log.Settings.FontSize, FontStyle.Regular, GraphicsUnit.Point,
                Convert.ToByte(204));
            FullRowSelect = true;
            GridLines = _log.Settings.Grid;
            HideSelection = true;
            MultiSelect = false;
            View = View.Details;
            VirtualMode = true;
            foreach (ColumnSettings col in _log.Settings.Columns)
            {
                Columns.Add(col.Name, col.Header, col.Width, col.HorizontalAlignment, 0);
            }
        }

        private void InitEvents()
        {
            _log.ChangedSettings += LogOnChangedSettings;
            _log.Update += LogOnUpdate;
            _log.StartTimer += LogOnStartTimer;
            _log.StopTimer += LogOnStopTimer;
            _timer.Tick += TimerOnTick;
        }

        private void LogOnChangedSettings()
        {
            ApplySettings();
            UpdateUI();
        }

        private void LogOnUpdate()
        {
            // Invoke runs UpdateUI on the control's thread, so the log can raise Update from a
            // worker thread.
            Invoke((Action) UpdateUI);
        }

        /// <summary>
        /// Заполнение строки таблицы значениями
        /// </summary>
        /// <param name="e"></param>
        protected override void OnRetrieveVirtualItem(RetrieveVirtualItemEventArgs e)
        {
            var item = new ListViewItem();
            // Pads the sub-items to the column count so that FillListViewItem can write one string
            // per column.
            while (item.SubItems.Count < Columns.Count)
            {
                item.SubItems.Add("");
            }

            if (_timerWork)
            {
                // In newest-first order, row 0 maps to the last entry. In both branches the row
                // stays blank when its index lies past the end of IndexList.
                if (_log.IndexList.Count - e.ItemIndex - 1 >= 0)
                    FillListViewItem(item, _log.IndexList[_log.IndexList.Count - e.ItemIndex - 1]);
            }
            else if (_log.IndexList.Count - e.ItemIndex > 0)
                FillListViewItem(item, _log.IndexList[e.ItemIndex]);

            e.Item = item;
            base.OnRetrieveVirtualItem(e);
        }

        private void LogOnStopTimer()
        {
            _timer.Stop();
            _timerWork = false;
            UpdateUI();
            // Redraws the rows already on screen in the new oldest-first order.
            Refresh();
        }

        private void LogOnStartTimer()
        {
            _timer.Start();
            _timerWork = true;
        }

        private void TimerOnTick(object sender, EventArgs e)
        {
            UpdateUI();
        }

        #endregion

        #endregion
    }
}
