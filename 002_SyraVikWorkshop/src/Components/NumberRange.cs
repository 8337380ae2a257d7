using System;
using System.Windows.Forms;

namespace SyraVik.Workshop.Components
{
    /// <summary>
    /// Two number boxes whose bounds follow each other, so the start can never pass the end; the
    /// index counterpart of DateTimeRange.
    /// </summary>
    public class NumberRange : TableLayoutPanel
    {
        private bool _isInitialized;
        private NumericUpDown _startNumericUpDown;
        private NumericUpDown _endNumericUpDown;

        public int EndNumber => (int) _endNumericUpDown.Value;
        public int MinNumber { get; private set; }
        public int MaxNumber { get; private set; }
        public int StartNumber => (int) _startNumericUpDown.Value;

        public NumberRange() => InitializeComponent();

        public NumberRange(int min, int max) : this() => Initialize(min, max);

        /// <summary>
        /// Runs only once; later calls are ignored. Throws if min is above max.
        /// </summary>
        public void Initialize(int min, int max)
        {
            if (_isInitialized) return;
            if (min > max)
                throw new ArgumentException("Минимальное значение не может быть больше максимального");

            MinNumber = min;
            MaxNumber = max;

            _startNumericUpDown.Minimum = _endNumericUpDown.Minimum = min;
            _startNumericUpDown.Maximum = _endNumericUpDown.Maximum = max;
            _startNumericUpDown.Value = min;
            _endNumericUpDown.Value = max;

            _startNumericUpDown.ValueChanged += StartNumericUpDownOnValueChanged;
            _endNumericUpDown.ValueChanged += EndNumericUpDownOnValueChanged;

            _isInitialized = true;
        }

        private void EndNumericUpDownOnValueChanged(object sender, EventArgs e) => _startNumericUpDown.Maximum = _endNumericUpDown.Value;
        private void StartNumericUpDownOnValueChanged(object sender, EventArgs e) => _endNumericUpDown.Minimum = _startNumericUpDown.Value;

        private void InitializeComponent()
        {
            SuspendLayout();

            _startNumericUpDown = new NumericUpDown { Dock = DockStyle.Fill, Name = "_startNumericUpDown", Maximum = int.MaxValue };
            _endNumericUpDown = new NumericUpDown { Dock = DockStyle.Fill, Name = "_endNumericUpDown", Maximum = int.MaxValue };

            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            ColumnCount = 2;
            DoubleBuffered = true;
            Name = "_numberRange";
            RowCount = 1;

            ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50));
            ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50));

            Controls.Add(_startNumericUpDown, 0, 0);
            Controls.Add(_endNumericUpDown, 1, 0);

            ResumeLayout(false);
            PerformLayout();
        }
    }
}
