/*
 * Shows one grid row per unique CAN message and keeps the grid and its settings in step. Fill
 * updates the row whose Identifier cell matches each message, or adds a new one. It runs on each
 * tick of a WinForms timer that InterfaceStats starts and stops, and on its Update event. Font,
 * borders and refresh period come from the settings and are re-applied on any settings change.
 * Column widths, swapped column positions and Ctrl+wheel font sizes are written back into the
 * settings.
 */
using SyraVik.Workshop.InterfaceStats;
using SyraVik.Workshop.Settings;
using SyraVik.Workshop.Units;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SyraVik.Workshop.Components
{
    public class CANStatsDataGridViewComponent : DataGridView
    {
        #region VARIABLES

        /// <summary>
        /// Holds the first column index of a pending swap, where -1 means the slot is empty.
        /// </summary>
        private int _firstIndexReorder = -1;
        private int _secondIndexReorder = -1;
        private Timer _timer;
        private InterfaceStats.InterfaceStats _interfaceStats;
        private IContainer components = null;

        #endregion
        public CANStatsDataGridViewComponent(InterfaceStats.InterfaceStats interfaceStats)
        {
            InitializeComponent();
            _interfaceStats = interfaceStats;
            Init();
            InitUI();
            InitEvents();
        }
        #region METHODS

        #region PUBLIC
       

        public void UpdateUI()
        {
            Fill();
            Update();
        }

        #endregion

        #region PRIVATE

        /// <summary>
        /// Runs again on every settings change, so font, border and refresh period follow the
        /// settings while the grid is shown.
        /// </summary>
        private void ApplySettings()
        {
            CellBorderStyle = _interfaceStats.Settings.Grid ? DataGridViewCellBorderStyle.Single : DataGridViewCellBorderStyle.None;
            Font = new Font("Consolas", _interfaceStats.Settings.FontSize, FontStyle.Regular, GraphicsUnit.Point,
                Convert.ToByte(204));
            _timer.Interval = (int) _interfaceStats.Settings.RefreshPeriod;
        }

        /// <summary>
        /// Заполнение контрола
        /// </summary>
        private void Fill()
        {
            // Called before reading ListMessages, which Fill then walks in full. Rows are only
            // added or updated here and are never removed.
            _interfaceStats.GetListMessages();

            foreach (var value in _interfaceStats.ListMessages.Values)
            {
                FillRow(value);
            }
        }

        /// <summary>
        /// Отображение строки
        /// </summary>
        /// <param name="message"></param>
        private void FillRow(UniqueMessage message)
        {
            // The first string is the identifier matched against the Identifier column. The
            // strings are written by position, so their order must match the column order.
            string[] row = _interfaceStats.GetMessageString(message);
            int idx = -1;
            // A linear search over all rows, so each refresh costs rows times messages
            // comparisons.
            for (int i = 0; i < Rows.Count; i++)
            {
                if (this[_interfaceStats.Settings.ColumnsNamesPairIndexes["Identifier"], i].Value.ToString() != row[0])
                    continue;
                idx = i;
                break;
            }

            // An unseen identifier gets a new empty row, which the loop below fills.
            if (idx == -1) idx = Rows.Add();

            for (int j = 0; j < row.Length; j++)
            {
                this[j, idx].Value = row[j];
            }

            SetBackgroundRow(idx, message.Interval);
        }

        /// <summary>
        /// Инициализация
        /// </summary>
        private void Init()
        {
            // Created before InitUI runs, because ApplySettings writes _timer.Interval.
            _timer = new Timer {Interval = (int) _interfaceStats.Settings.RefreshPeriod};
        }

        /// <summary>
        /// Инициализация интерфейса
        /// </summary>
        private void InitUI()
        {
            SuspendLayout();
            DoubleBuffered = true;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToOrderColumns = true;
            Dock = DockStyle.Fill;
            GridColor = Color.FromArgb(255, 244, 244, 244);
            ReadOnly = true;
            RowHeadersVisible = false;
            ApplySettings();
            // Columns are rebuilt from the settings list in its order, so grid column i matches
            // Settings.Columns[i]. The width and reorder handlers rely on this.
            if (Columns.Count > 0) Columns.Clear();
            foreach (ColumnSettings col in _interfaceStats.Settings.Columns)
            {
                Columns.Add(new DataGridViewTextBoxColumn()
                {
                    Name = col.Name,
                    Width = col.Width,
                    HeaderText = col.Header
                });
                
            }
            ResumeLayout();
        }

        /// <summary>
        /// Инициализация подписчиков событий
        /// </summary>
        private void InitEvents()
        {
            _timer.Tick += TimerOnTick;
            _interfaceStats.Settings.PropertyChanged += SettingsOnPropertyChanged;
            _interfaceStats.Update += UpdateUI;
            _interfaceStats.StartTimer += InterfaceStatsOnStartTimer;
            _interfaceStats.StopTimer += InterfaceStatsOnStopTimer;
        }

        /// <summary>
        /// Перестановка колонок в настройках
        /// </summary>
        /// <param name="index"></param>
        private void Reorder(int index)
        {
            // Collects two reported column indexes, then swaps those two entries in
            // Settings.Columns. For example, reports of 1 then 3 swap settings columns 1 and 3 and
            // clear both slots. Only the settings list changes; the grid's columns are left as
            // they are.
            if (_firstIndexReorder == -1)
                _firstIndexReorder = index;
            else
                _secondIndexReorder = index;
            // Both indexes begin at -1, so the first call after construction fills the first slot.
            if (_firstIndexReorder != -1 && _secondIndexReorder != -1)
            {
                var temp = _interfaceStats.Settings.Columns[_firstIndexReorder];
                _interfaceStats.Settings.Columns[_firstIndexReorder] =
                    _interfaceStats.Settings.Columns[_secondIndexReorder];
                _interfaceStats.Settings.Columns[_secondIndexReorder] = temp;
                _firstIndexReorder = -1;
                _secondIndexReorder = -1;
            }
        }

        /// <summary>
        /// Установка цвета текста строки
        /// </summary>
        /// <param name="rowIndex"></param>
        /// <param name="period">Интервал; если он больше порога, строка отображается серым</param>
        private void SetBackgroundRow(int rowIndex, long period)
        {
            // Despite its name, this sets the text colour. An interval of 6000 shows light grey,
            // while an interval of 5000 or less shows black.
            Rows[rowIndex].DefaultCellStyle.ForeColor = period > 5000L ? Color.LightGray : Color.Black;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new Container();
        }

        #endregion

        #region EVENT_HANDLERS

        private void InterfaceStatsOnStopTimer()
        {
            _timer.Stop();
        }

        private void InterfaceStatsOnStartTimer()
        {
            _timer.Start();
        }

        /// <summary>
        /// Изменение местоположения колонки
        /// </summary>
        /// <param name="e"></param>
        protected override void OnColumnDisplayIndexChanged(DataGridViewColumnEventArgs e)
        {
            Reorder(e.Column.Index);
            base.OnColumnDisplayIndexChanged(e);
        }

        /// <summary>
        /// Изменение ширины колонки
        /// </summary>
        /// <param name="e"></param>
        protected override void OnColumnWidthChanged(DataGridViewColumnEventArgs e)
        {
            // Writes the new width into the settings entry at the same index.
            _interfaceStats.Settings.Columns[e.Column.Index].Width = e.Column.Width;
            base.OnColumnWidthChanged(e);
        }

        /// <summary>
        /// При прокручивании колеса мыши 
        /// </summary>
        /// <param name="e"></param>
        protected override void OnMouseWheel(MouseEventArgs e)
        {
            // Zoom needs the Control key alone. With no modifier, or with other modifiers held,
            // the method returns here.
            if (ModifierKeys != Keys.Control) return;
            SuspendLayout();
            // The font size moves in steps of 1 point between 8 and 32. Growth stops once the size
            // reaches 32 and shrinking stops once it reaches 8. Each new size is stored in the
            // settings.
            if (e.Delta > 0 && Font.Size < 32)
            {
                Font = new Font(Font.FontFamily, Font.Size + 1, Font.Style);
                _interfaceStats.Settings.FontSize = (int) Font.Size;
            }

            if (e.Delta < 0 && Font.Size > 8)
            {
                Font = new Font(Font.FontFamily, Font.Size - 1, Font.Style);
                _interfaceStats.Settings.FontSize = (int)Font.Size;
            }

            ResumeLayout();
        }

        private void SettingsOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            ApplySettings();
        }

        /// <summary>
        /// Таймер по обновлению таблицы
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TimerOnTick(object sender, EventArgs e)
        {
            UpdateUI();
        }

        #endregion
        #endregion
    }
}
