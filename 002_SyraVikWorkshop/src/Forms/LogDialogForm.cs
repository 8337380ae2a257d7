/*
 * Shows a dialog where the user picks which part of a log to save or load: the whole log, a time
 * range or an index range. The constructor runs InitializeComponent first. Init then builds two
 * result objects and reads the time and index bounds, from the analyzer's log in save mode or from
 * the given stream otherwise. InitUI applies these bounds to the pickers and numeric boxes. Change
 * handlers switch Current, stop start and end from crossing, and write index choices into the
 * index-mode result. OK raises Okay with Current; Cancel raises Cancel and closes the stream.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.LogDialogResults;
using SyraVik.Workshop.Analyzers;
using SyraVik.Workshop.Files;
using SyraVik.Workshop.Interfaces;

namespace SyraVik.Workshop.Forms
{
    /// <summary>
    /// Класс-форма диалога выбора параметров загрузки/сохранения лога
    /// </summary>
    public class LogDialogForm : Form
    {
        /// <summary>
        /// поток записи лога
        /// </summary>
        private FileStream _stream;
        /// <summary>
        /// Менеджер работы с файлом
        /// </summary>
        private readonly FileManager _fileManager;
        /// <summary>
        /// Анализатор времени
        /// </summary>
        private readonly DateTimeAnalyzer _analyzer;
        /// <summary>
        ///  Режим диалога
        /// </summary>
        private EDialogMode _mode;
        /// <summary>
        /// Экземпляры диалогов результирования 
        /// </summary>
        private ILogDialogResult[] _instances;
        /// <summary>
        /// Время публикации начала
        /// </summary>
        private DateTime _startDateTime;
        /// <summary>
        /// Время публикации конца
        /// </summary>
        private DateTime _endDateTime;

        /// <summary>
        /// Index range bounds: the start is always 0 and the end is the stream length shifted right
        /// by 4; both become the limits of the two numeric boxes.
        /// </summary>
        private int _startIndex;
        private int _endIndex;
        /// <summary>
        /// текущий режим
        /// </summary>
        public ILogDialogResult Current { get; private set; }
        /// <summary>
        /// Событие нажания на кнопку "ОК"
        /// </summary>
        public event Action<ILogDialogResult> Okay;
        /// <summary>
        /// Событие нажания на кнопку "Отмена"
        /// </summary>
        public event Action Cancel;

        #region Constructors
        
        /// <summary>
        /// инициализация компонентов
        /// </summary>
        protected LogDialogForm()
        {
            // Every other constructor chains here, so the controls exist before Init and InitUI
            // touch them.
            InitializeComponent();
        }
        /// <summary>
        /// конструктор
        /// </summary>
        /// <param name="fileManager">менеджер работы с файлом</param>
        /// <param name="analyzer">анализатор времени</param>
        /// <param name="stream">поток записи лога</param>
        /// <param name="mode">режим диалога</param>
        public LogDialogForm(FileManager fileManager, DateTimeAnalyzer analyzer, FileStream stream, EDialogMode mode): this()
        {
            _fileManager = fileManager;
            _analyzer = analyzer;
            // The stream is checked before Init because Init reads its Length and, outside save
            // mode, also searches it for times.
            if (stream != null)
                _stream = stream;
            else
                throw new ArgumentNullException(nameof(stream), @"Поток (stream) записи не определен - возможно не выбран файл");
            _mode = mode;
            Init();
            InitUI();

        }
        #endregion

        #region LogicalMethods

        /// <summary>
        /// инициализация режимов
        /// </summary>
        private void Init()
        {
            // Save mode gives the result objects the file manager and takes its time bounds from
            // the analyzer's log. Any other mode builds them without it and searches the stream
            // itself. Current starts at the first instance, which matches AllModeRadioButton being
            // checked by the designer.
            if (_mode == EDialogMode.Save)
            {
                _instances = new ILogDialogResult[]
                {
                    new AllModeLogDialogResult(_fileManager),
                    new IndexModeLogDialogResult(_fileManager)
                };
                Current = _instances[0];
                _startDateTime = _analyzer.SearchFirstDateTimeLog();
                _endDateTime = _analyzer.SearchLastDateTimeLog();
                _startIndex = 0;
                // A shift by 4 is integer division by 16, so a 160-byte stream gives an end index
                // of 10 and a 15-byte stream gives 0.
                _endIndex = (int)(_stream.Length >> 4);
                // Replaces the title set by the designer.
                Text = @"Сохранение лога";
            }
            else
            {
                _instances = new ILogDialogResult[]
                {
                    new AllModeLogDialogResult(),
                    new IndexModeLogDialogResult()
                };
                Current = _instances[0];
                _startDateTime = _analyzer.SearchFirstDateTimeFile(_stream);
                _endDateTime = _analyzer.SearchLastDateTimeFile(_stream);
                _startIndex = 0;
                _endIndex = (int)(_stream.Length >> 4);
                Text = @"Загрузка лога";

            }
        }
        /// <summary>
        /// инициализация интерфейса
        /// </summary>
        private void InitUI()
        {
            SuspendLayout();
            // The custom format overrides the designer's Time format; only hours, minutes and
            // seconds are shown, though MinDate and MaxDate keep the full date.
            StartDateTimePicker.Format = DateTimePickerFormat.Custom;
            StartDateTimePicker.CustomFormat = "HH:mm:ss";
            EndDateTimePicker.Format = DateTimePickerFormat.Custom;
            EndDateTimePicker.CustomFormat = "HH:mm:ss";
            // A default DateTime from either search counts as no time found: the time mode and
            // both pickers are disabled. If times exist but the start is not before the end, only
            // the radio button is disabled.
            if (_startDateTime != default(DateTime) && _endDateTime != default(DateTime))
            {
                if (_startDateTime < _endDateTime)
                {
                    // Min and max are set before the values, because a DateTimePicker rejects a
                    // Value outside its range. Setting the values fires
                    // DateTimePickerValueChanged, which narrows each picker against the other.
                    StartDateTimePicker.MinDate = EndDateTimePicker.MinDate = _startDateTime;
                    StartDateTimePicker.MaxDate = EndDateTimePicker.MaxDate = _endDateTime;
                    StartDateTimePicker.Value = _startDateTime;
                    EndDateTimePicker.Value = _endDateTime;
                }
                else
                {
                    TimeModeRadioButton.Enabled = false;
                }
            }
            else
            {
                TimeModeRadioButton.Enabled = false;
                StartDateTimePicker.Enabled = false;
                EndDateTimePicker.Enabled = false;
            }

            // Both boxes share the full index range until the handlers narrow it.
            StartNumericUpDown.Minimum = EndNumericUpDown.Minimum = _startIndex;
            StartNumericUpDown.Maximum = EndNumericUpDown.Maximum = _endIndex;
            // Setting the end to the maximum fires NumericUpDownValueChanged. That stores EndIndex
            // in the index-mode result and caps the start box at this value.
            EndNumericUpDown.Value = StartNumericUpDown.Maximum;
            ResumeLayout();
        }
        
        /// <summary>
        /// Событие изменения режима диалога
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void ChangedMode(object sender, EventArgs e)
        {
            // Only the sender's Name is used, not its Checked state, so the handler runs for the
            // button being cleared as well as the one being set. Any name other than the two index
            // and time buttons falls to the whole-log branch.
            switch (((RadioButton)sender).Name)
            {
                case nameof(IndexModeRadioButton):
                    IndexModeTableLayoutPanel.Visible = true;
                    TimeModeTableLayoutPanel.Visible = false;
                    Current = _instances[1];
                    break;
                case nameof(TimeModeRadioButton):
                    TimeModeTableLayoutPanel.Visible = true;
                    IndexModeTableLayoutPanel.Visible = false;
                    Current = _instances[2];
                    break;
                default:
                    TimeModeTableLayoutPanel.Visible = false;
                    IndexModeTableLayoutPanel.Visible = false;
                    Current = _instances[0];
                    break;
            }
        }

        /// <summary>
        /// событие изменения вверх-вниз значения диалогового окна
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void NumericUpDownValueChanged(object sender, EventArgs e)
        {
            var numeric = sender as NumericUpDown;
            if (numeric != null && numeric.Equals(StartNumericUpDown))
            {
                // Single requires exactly one instance with the Index mode; the cast yields null
                // for any other type, and then nothing is stored.
                var instance = this._instances.Single(x => x.Mode == EDialogActionTypeMode.Index) as IndexModeLogDialogResult;
                if (instance != null) instance.StartIndex = (int)(numeric.Value);
                // Keeps end not below start. For example, start 5 makes 5 the end box's minimum.
                // If the end was 3, NumericUpDown raises its value to 5, which fires this handler
                // again for the end box.
                this.EndNumericUpDown.Minimum = this.StartNumericUpDown.Value;
            }

            if (numeric != null && numeric.Equals(EndNumericUpDown))
            {
                var instance = this._instances.Single(x => x.Mode == EDialogActionTypeMode.Index) as IndexModeLogDialogResult;
                if (instance != null) instance.EndIndex = (int)(numeric.Value);
                // Mirror rule: the start can never exceed the current end.
                this.StartNumericUpDown.Maximum = this.EndNumericUpDown.Value;
            }
        }
        /// <summary>
        /// Событие нажания на кнопку "Отмена"
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void CancelButton_Click(object sender, EventArgs e)
        {
            // Subscribers run before the stream is closed and the field cleared, so they can still
            // reach it through their own reference.
            Cancel?.Invoke();
            DialogResult = DialogResult.Cancel;
            _stream.Close();
            _stream = null;
            Close();
        }

        /// <summary>
        /// Событие нажания на кнопку "ОК"
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void OkButton_Click(object sender, EventArgs e)
        {
            // Subscribers receive the result object for the selected mode. This path leaves the
            // stream open.
            Okay?.Invoke(Current);
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// событие изменения значения начального и конечного выбора времени
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void DateTimePickerValueChanged(object sender, EventArgs e)
        {
            var dtp = sender as DateTimePicker;
            if (dtp != null && dtp.Equals(StartDateTimePicker))
            {
                // Same crossing rule as the index boxes: the end time cannot be set earlier than
                // the start time, and vice versa below.
                EndDateTimePicker.MinDate = dtp.Value;
            }

            if (dtp != null && dtp.Equals(EndDateTimePicker))
            {
                StartDateTimePicker.MaxDate = dtp.Value;
            }
        }
        #endregion


        #region Designs

        private TableLayoutPanel ModeTableLayoutPanel;
        private RadioButton AllModeRadioButton;
        private RadioButton TimeModeRadioButton;
        private System.Windows.Forms.DateTimePicker StartDateTimePicker;
        private System.Windows.Forms.DateTimePicker EndDateTimePicker;
        private TableLayoutPanel TimeModeTableLayoutPanel;
        private System.Windows.Forms.Button CancelButton;
        private System.Windows.Forms.Button OkButton;
        private TableLayoutPanel tableLayoutPanel2;
        private RadioButton IndexModeRadioButton;
        private TableLayoutPanel IndexModeTableLayoutPanel;
        private NumericUpDown EndNumericUpDown;
        private NumericUpDown StartNumericUpDown;
        /// <summary>
        /// Container for non-control designer components; it stays null unless the designer adds
        /// some.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Используемые ресурсы.
        /// </summary>
        /// <param name="disposing">истинно, если управляемый ресурс должен быть удален; иначе ложно.</param>
        protected override void Dispose(bool disposing)
        {
            // The components container is disposed only on an explicit dispose. Child controls are
            // disposed by the base Form.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Требуемый метод для поддержки конструктора — не изменяйте 
        /// содержимое этого метода с помощью редактора кода.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(LogDialogForm));
            this.ModeTableLayoutPanel = new TableLayoutPanel();
            this.AllModeRadioButton = new RadioButton();
            this.TimeModeRadioButton = new RadioButton();
            this.IndexModeRadioButton = new RadioButton();
            this.StartDateTimePicker = new System.Windows.Forms.DateTimePicker();
            this.EndDateTimePicker = new System.Windows.Forms.DateTimePicker();
            this.TimeModeTableLayoutPanel = new TableLayoutPanel();
            this.CancelButton = new System.Windows.Forms.Button();
            this.OkButton = new System.Windows.Forms.Button();
            this.tableLayoutPanel2 = new TableLayoutPanel();
            this.IndexModeTableLayoutPanel = new TableLayoutPanel();
            this.EndNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.StartNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.ModeTableLayoutPanel.SuspendLayout();
            this.TimeModeTableLayoutPanel.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.IndexModeTableLayoutPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.EndNumericUpDown)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartNumericUpDown)).BeginInit();
            SuspendLayout();
            // 
            // ModeTableLayoutPanel
            // 
            this.ModeTableLayoutPanel.AutoSize = true;
            this.ModeTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.ModeTableLayoutPanel.ColumnCount = 3;
            this.ModeTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.ModeTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.ModeTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.ModeTableLayoutPanel.Controls.Add(this.AllModeRadioButton, 0, 0);
            this.ModeTableLayoutPanel.Controls.Add(this.TimeModeRadioButton, 1, 0);
            this.ModeTableLayoutPanel.Controls.Add(this.IndexModeRadioButton, 2, 0);
            this.ModeTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.ModeTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.ModeTableLayoutPanel.Margin = new System.Windows.Forms.Padding(4);
            this.ModeTableLayoutPanel.Name = "ModeTableLayoutPanel";
            this.ModeTableLayoutPanel.RowCount = 1;
            this.ModeTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.ModeTableLayoutPanel.Size = new System.Drawing.Size(526, 29);
            this.ModeTableLayoutPanel.TabIndex = 2;
            // 
            // AllModeRadioButton
            // 
            this.AllModeRadioButton.AutoSize = true;
            this.AllModeRadioButton.Checked = true;
            this.AllModeRadioButton.Location = new System.Drawing.Point(4, 4);
            this.AllModeRadioButton.Margin = new System.Windows.Forms.Padding(4);
            this.AllModeRadioButton.Name = "AllModeRadioButton";
            this.AllModeRadioButton.Size = new System.Drawing.Size(85, 21);
            this.AllModeRadioButton.TabIndex = 0;
            this.AllModeRadioButton.TabStop = true;
            this.AllModeRadioButton.Text = "Весь лог";
            this.AllModeRadioButton.UseVisualStyleBackColor = true;
            this.AllModeRadioButton.CheckedChanged += this.ChangedMode;
            // 
            // TimeModeRadioButton
            // 
            this.TimeModeRadioButton.AutoSize = true;
            this.TimeModeRadioButton.Location = new System.Drawing.Point(179, 4);
            this.TimeModeRadioButton.Margin = new System.Windows.Forms.Padding(4);
            this.TimeModeRadioButton.Name = "TimeModeRadioButton";
            this.TimeModeRadioButton.Size = new System.Drawing.Size(107, 21);
            this.TimeModeRadioButton.TabIndex = 1;
            this.TimeModeRadioButton.Text = "По времени";
            this.TimeModeRadioButton.UseVisualStyleBackColor = true;
            this.TimeModeRadioButton.CheckedChanged += this.ChangedMode;
            // 
            // IndexModeRadioButton
            // 
            this.IndexModeRadioButton.AutoSize = true;
            this.IndexModeRadioButton.Location = new System.Drawing.Point(353, 3);
            this.IndexModeRadioButton.Name = "IndexModeRadioButton";
            this.IndexModeRadioButton.Size = new System.Drawing.Size(104, 21);
            this.IndexModeRadioButton.TabIndex = 2;
            this.IndexModeRadioButton.Text = "По индексу";
            this.IndexModeRadioButton.UseVisualStyleBackColor = true;
            this.IndexModeRadioButton.CheckedChanged += this.ChangedMode;
            // 
            // StartDateTimePicker
            // 
            this.StartDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.StartDateTimePicker.Location = new System.Drawing.Point(4, 4);
            this.StartDateTimePicker.Margin = new System.Windows.Forms.Padding(4);
            this.StartDateTimePicker.Name = "StartDateTimePicker";
            this.StartDateTimePicker.Size = new System.Drawing.Size(255, 22);
            this.StartDateTimePicker.TabIndex = 1;
            this.StartDateTimePicker.ValueChanged += this.DateTimePickerValueChanged;
            // 
            // EndDateTimePicker
            // 
            this.EndDateTimePicker.CustomFormat = "";
            this.EndDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.EndDateTimePicker.Location = new System.Drawing.Point(267, 4);
            this.EndDateTimePicker.Margin = new System.Windows.Forms.Padding(4);
            this.EndDateTimePicker.Name = "EndDateTimePicker";
            this.EndDateTimePicker.Size = new System.Drawing.Size(255, 22);
            this.EndDateTimePicker.TabIndex = 0;
            this.EndDateTimePicker.ValueChanged += this.DateTimePickerValueChanged;
            // 
            // TimeModeTableLayoutPanel
            // 
            this.TimeModeTableLayoutPanel.AutoSize = true;
            this.TimeModeTableLayoutPanel.ColumnCount = 2;
            this.TimeModeTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.TimeModeTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.TimeModeTableLayoutPanel.Controls.Add(this.EndDateTimePicker, 1, 0);
            this.TimeModeTableLayoutPanel.Controls.Add(this.StartDateTimePicker, 0, 0);
            this.TimeModeTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TimeModeTableLayoutPanel.Location = new System.Drawing.Point(0, 29);
            this.TimeModeTableLayoutPanel.Margin = new System.Windows.Forms.Padding(4);
            this.TimeModeTableLayoutPanel.Name = "TimeModeTableLayoutPanel";
            this.TimeModeTableLayoutPanel.RowCount = 1;
            this.TimeModeTableLayoutPanel.RowStyles.Add(new RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.TimeModeTableLayoutPanel.Size = new System.Drawing.Size(526, 97);
            this.TimeModeTableLayoutPanel.TabIndex = 3;
            this.TimeModeTableLayoutPanel.Visible = false;
            // 
            // CancelButton
            // 
            this.CancelButton.AutoSize = true;
            this.CancelButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.CancelButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.CancelButton.Location = new System.Drawing.Point(4, 4);
            this.CancelButton.Margin = new System.Windows.Forms.Padding(4);
            this.CancelButton.Name = "CancelButton";
            this.CancelButton.Size = new System.Drawing.Size(255, 27);
            this.CancelButton.TabIndex = 1;
            this.CancelButton.Text = "Cancel";
            this.CancelButton.UseVisualStyleBackColor = true;
            this.CancelButton.Click += new System.EventHandler(this.CancelButton_Click);
            // 
            // OkButton
            // 
            this.OkButton.AutoSize = true;
            this.OkButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.OkButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.OkButton.Location = new System.Drawing.Point(267, 4);
            this.OkButton.Margin = new System.Windows.Forms.Padding(4);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(255, 27);
            this.OkButton.TabIndex = 0;
            this.OkButton.Text = "Ok";
            this.OkButton.UseVisualStyleBackColor = true;
            this.OkButton.Click += new System.EventHandler(this.OkButton_Click);
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.AutoSize = true;
            this.tableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel2.ColumnCount = 2;
            this.tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel2.Controls.Add(this.OkButton, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.CancelButton, 0, 0);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(0, 91);
            this.tableLayoutPanel2.Margin = new System.Windows.Forms.Padding(4);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 1;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(526, 35);
            this.tableLayoutPanel2.TabIndex = 4;
            // 
            // IndexModeTableLayoutPanel
            // 
            this.IndexModeTableLayoutPanel.ColumnCount = 2;
            this.IndexModeTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.IndexModeTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.IndexModeTableLayoutPanel.Controls.Add(this.EndNumericUpDown, 1, 0);
            this.IndexModeTableLayoutPanel.Controls.Add(this.StartNumericUpDown, 0, 0);
            this.IndexModeTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.IndexModeTableLayoutPanel.Location = new System.Drawing.Point(0, 29);
            this.IndexModeTableLayoutPanel.Name = "IndexModeTableLayoutPanel";
            this.IndexModeTableLayoutPanel.RowCount = 1;
            this.IndexModeTableLayoutPanel.RowStyles.Add(new RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.IndexModeTableLayoutPanel.Size = new System.Drawing.Size(526, 62);
            this.IndexModeTableLayoutPanel.TabIndex = 5;
            this.IndexModeTableLayoutPanel.Visible = false;
            // 
            // EndNumericUpDown
            // 
            this.EndNumericUpDown.Location = new System.Drawing.Point(266, 3);
            this.EndNumericUpDown.Name = "EndNumericUpDown";
            this.EndNumericUpDown.Size = new System.Drawing.Size(257, 22);
            this.EndNumericUpDown.TabIndex = 1;
            this.EndNumericUpDown.ValueChanged += this.NumericUpDownValueChanged;
            // 
            // StartNumericUpDown
            // 
            this.StartNumericUpDown.Location = new System.Drawing.Point(3, 3);
            this.StartNumericUpDown.Name = "StartNumericUpDown";
            this.StartNumericUpDown.Size = new System.Drawing.Size(257, 22);
            this.StartNumericUpDown.TabIndex = 0;
            this.StartNumericUpDown.ValueChanged += this.NumericUpDownValueChanged;
            // 
            // LogDialogForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.ClientSize = new System.Drawing.Size(526, 126);
            this.Controls.Add(this.IndexModeTableLayoutPanel);
            this.Controls.Add(this.tableLayoutPanel2);
            this.Controls.Add(this.TimeModeTableLayoutPanel);
            this.Controls.Add(this.ModeTableLayoutPanel);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LogDialogForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Окно сохранения лога";
            this.TopMost = true;
            this.ModeTableLayoutPanel.ResumeLayout(false);
            this.ModeTableLayoutPanel.PerformLayout();
            this.TimeModeTableLayoutPanel.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.IndexModeTableLayoutPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.EndNumericUpDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartNumericUpDown)).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
        #endregion
    }
}
