/*
 * A time-range control that puts a start and an end time picker side by side in a two-column
 * table. The constructor only builds the layout. Initialize sets the outer bounds once and then
 * wires the pickers so that each change narrows the other's limit, which keeps start no later than
 * end. Until Initialize runs, through the two-argument constructor or a direct call, the pickers
 * are neither bounded nor linked.
 */
using System;
using System.Windows.Forms;

namespace SyraVik.Workshop.Components
{
    public class DateTimeRange : TableLayoutPanel
    {
        /// <summary>
        /// Set at the end of Initialize; any later call returns early, so the bounds can be set
        /// only once.
        /// </summary>
        private bool _isInitialized;
        private DateTimePicker _startDateTimePicker;
        private DateTimePicker _endDateTimePicker;

        public DateTime EndDateTime => _endDateTimePicker.Value;
        public DateTime MinDateTime { get; private set; }
        public DateTime MaxDateTime { get; private set; }
        public DateTime StartDateTime => _startDateTimePicker.Value;

        public DateTimeRange() => InitializeComponent();

        public DateTimeRange(DateTime min, DateTime max) : this() => Initialize(min, max);


        public void Initialize(DateTime min, DateTime max)
        {
            if(_isInitialized)
            {
               return;
            }
            // Equal min and max are accepted and give a zero-length range.
            if (min > max)
                throw new ArgumentException("Минимумальное дата и время не может быть больше максимальной даты и времени");

            MinDateTime = min;
            MaxDateTime = max;
            
            InitializeUI();

            // Events are wired after the UI values are set, so the setup assignments don't push
            // limits onto the other picker.
            InitializeEvents();

            _isInitialized = true;
        }

        private void InitializeEvents()
        {
            _startDateTimePicker.ValueChanged += StartDateTimePickerOnValueChanged;
            _endDateTimePicker.ValueChanged += EndDateTimePickerOnValueChanged;
        }

        private void InitializeUI()
        {
            // The chained assignment sets MinDate before Value, so Value is never below the
            // picker's minimum.
            _startDateTimePicker.Value 
                = _startDateTimePicker.MinDate
                = MinDateTime;
            _startDateTimePicker.MaxDate = MaxDateTime;

            _endDateTimePicker.Value
                = _endDateTimePicker.MaxDate
                = MaxDateTime;
            _endDateTimePicker.MinDate = MinDateTime;
        }

        /// <summary>
        /// When end moves, start's maximum follows it, so start cannot pass end.
        /// </summary>
        private void EndDateTimePickerOnValueChanged(object sender, EventArgs e) => _startDateTimePicker.MaxDate = _endDateTimePicker.Value;
        /// <summary>
        /// This mirrors the end handler: end's minimum tracks start, for example start 10:00 stops
        /// end from going below 10:00.
        /// </summary>
        private void StartDateTimePickerOnValueChanged(object sender, EventArgs e) => _endDateTimePicker.MinDate = _startDateTimePicker.Value;

        private void InitializeComponent()
        {
            this.SuspendLayout();

            _startDateTimePicker = new DateTimePicker();
            _endDateTimePicker = new DateTimePicker();

            _startDateTimePicker.Dock = DockStyle.Fill;
            _startDateTimePicker.Format = DateTimePickerFormat.Time;
            _startDateTimePicker.Name = "_startDateTimePicker";
            _startDateTimePicker.ShowUpDown = true;

            _endDateTimePicker.Dock = DockStyle.Fill;
            _endDateTimePicker.Format = DateTimePickerFormat.Time;
            _endDateTimePicker.Name = "_endDateTimePicker";
            _endDateTimePicker.ShowUpDown = true;

            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            ColumnCount = 2;
            DoubleBuffered = true;
            Name = "_dateTimeRange";
            RowCount = 1;

            ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50));
            ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50));

            Controls.Add(_startDateTimePicker, 0, 0);
            Controls.Add(_endDateTimePicker, 1, 0);

            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
