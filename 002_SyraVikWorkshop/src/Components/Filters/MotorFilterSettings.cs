/*
 * Edits the source NND and command criteria of a MotorFilter through a two-row grid, where each
 * row has a caption, a two-character masked entry and a reset button. The constructor builds the
 * controls in InitializeComponent and then subscribes the handlers in InitializeEvents, which
 * needs those controls to exist. SetUI shows the filter's bytes as two hex digits or "XX" and
 * enables the row controls; ResetUI shows "XX" and disables them. Each TextChanged handler parses
 * its entry back into the shared filter field and turns the criterion off when the text is "XX",
 * empty or not a hex byte.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters
{
    /// <summary>
    /// Компонент для настройки фильтра двигателей
    /// </summary>
    public class MotorFilterSettings : FilterSettings
    {
        /// <summary>
        /// Источник NND
        /// </summary>
        private TextBox _sourceNndFilterLabelTextBox;
        /// <summary>
        /// Two-character entry parsed as a hex byte for the source NND criterion; the reset button
        /// beside it writes "XX".
        /// </summary>
        private MaskedTextBox _sourceNndFilterMaskedTextBox;
        private Button _resetSourceNndFilterButton;
        /// <summary>
        /// Команда
        /// </summary>
        private TextBox _commandFilterLabelTextBox;
        /// <summary>
        /// Command entry and its reset button follow the same rules as the source row.
        /// </summary>
        private MaskedTextBox _commandFilterMaskedTextBox;
        private Button _resetCommandFilterButton;

        /// <summary>
        /// Конструктор
        /// </summary>
        public MotorFilterSettings()
        {
            // Инициализируем компоненты
            InitializeComponent();
            // Инициализируем события
            InitializeEvents();
        }

        /// <summary>
        /// Сброс отображения элемента управления
        /// </summary>
        protected override void ResetUI()
        {
            // Выключаем обновление компонента
            SuspendLayout();
            // Layout is suspended before base.ResetUI, so the base changes and the text and
            // Enabled changes below share one layout pass.
            TableLayoutPanel.SuspendLayout();
            // Перезагружаем базовую информацию
            base.ResetUI();
            // Обнуление источника NND
            _sourceNndFilterMaskedTextBox.Text = @"XX";
            // Отображение команды
            _commandFilterMaskedTextBox.Text = @"XX";
            // Выключаем элементы управления фильтром
            _resetSourceNndFilterButton.Enabled = _sourceNndFilterMaskedTextBox.Enabled = false;
            // ResetUI leaves both entries and both reset buttons disabled; SetUI turns them back on.
            _resetCommandFilterButton.Enabled = _commandFilterMaskedTextBox.Enabled = false;
            // Возобновляем обновление компонента
            TableLayoutPanel.ResumeLayout(false);
            // Each level resumes with false and then forces PerformLayout, inner grid first and
            // this control last, so one layout runs after all changes.
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
        /// <summary>
        /// Установка данных на страницу
        /// </summary>
        protected override void SetUI()
        {
            // Выключаем обновление компонента
            SuspendLayout();
            // The casts below require filter to hold a MotorFilter. Writing the texts fires
            // TextChanged, which parses a value such as "1F" back to 31, so the filter ends up
            // unchanged.
            TableLayoutPanel.SuspendLayout();
            // Установка базовой информации
            base.SetUI();
            // Установка исходной информации
            _sourceNndFilterMaskedTextBox.Text = ((MotorFilter)filter).EnabledSourceNnd
                ? ((MotorFilter)filter).SourceNnd.ToString(@"X2")
                : @"XX";
            // Установка команды
            _commandFilterMaskedTextBox.Text = ((MotorFilter)filter).EnabledCommand
                ? ((MotorFilter)filter).Command.ToString(@"X2")
                : @"XX";
            // Включаем элементы управления фильтром
            _resetSourceNndFilterButton.Enabled = _sourceNndFilterMaskedTextBox.Enabled = true;
            _resetCommandFilterButton.Enabled = _commandFilterMaskedTextBox.Enabled = true;
            // Возобновляем обновление компонента
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
        /// <summary>
        /// Иницализация событий
        /// </summary>
        private void InitializeEvents()
        {
            // Контроль за вводом с клавиатуры
            _sourceNndFilterMaskedTextBox.KeyPress += (MaskedTextBoxKeyPress);
            // The handlers use fields created in InitializeComponent, which is why the constructor
            // calls this method second.
            _commandFilterMaskedTextBox.KeyPress += (MaskedTextBoxKeyPress);
            // Ввод исключительно в шестнадцатеричном виде
            _sourceNndFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
            _commandFilterMaskedTextBox.LostFocus += MaskedTextBoxLostFocus;
            // Изменение источника NND
            _sourceNndFilterMaskedTextBox.TextChanged += SourceNndFilterMaskedTextBoxOnTextChanged;
            // The reset buttons only write "XX"; the criterion is cleared by the TextChanged
            // handler that this write fires.
            _resetSourceNndFilterButton.Click += ResetSourceNndFilterButtonOnClick;
            // Изменение команды
            _commandFilterMaskedTextBox.TextChanged += CommandFilterMaskedTextBoxOnTextChanged;
            _resetCommandFilterButton.Click += ResetCommandFilterButtonOnClick;
        }
        /// <summary>
        /// Событие изменения команды
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CommandFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            // Если не инициализирован объект фильтрации, то ексайт
            if (filter == null) return;
            // Если значение не дефолтное, то меняем команду
            byte command;
            // "XX" is tested before the prompts are replaced, because otherwise it would become
            // "00" and enable a zero command. "X7" becomes "07", which sets Command to 7 with
            // EnabledCommand true.
            if (_commandFilterMaskedTextBox.Text != @"XX" && _commandFilterMaskedTextBox.Text != @"" &&
                byte.TryParse(_commandFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out command))
            {
                ((MotorFilter)filter).EnabledCommand = true;
                ((MotorFilter)filter).Command = command;
            }
            // Иначе отключаем фильтрацию по команде
            else
            {
                ((MotorFilter)filter).EnabledCommand = false;
            }
        }
        /// <summary>
        /// Сброс команды
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ResetCommandFilterButtonOnClick(object sender, EventArgs e)
        {
            // Перезагружаем элемент управления
            _commandFilterMaskedTextBox.Text = @"XX";
        }
        /// <summary>
        /// Сброс источника
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e)
        {
            // Перезагружаем элемент управления
            _sourceNndFilterMaskedTextBox.Text = @"XX";
        }
        /// <summary>
        /// Событие изменения источника NND
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            // Если не инициализирован объект фильтрации, то ексайт
            if (filter == null) return;
            // Если значение не дефолтное, то меняем источник
            byte sourceNnd;
            // Empty or unparsable text such as "Z1" only clears EnabledSourceNnd, and SourceNnd
            // keeps its last value. While filter is null, the early return above means text
            // changes have no effect.
            if (_sourceNndFilterMaskedTextBox.Text != @"XX" && _sourceNndFilterMaskedTextBox.Text != @"" &&
                byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd))
            {
                ((MotorFilter)filter).EnabledSourceNnd = true;
                ((MotorFilter)filter).SourceNnd = sourceNnd;
            }
            // Иначе отключаем фильтрацию по источнику
            else
            {
                ((MotorFilter)filter).EnabledSourceNnd = false;
            }
        }

        /// <summary>
        /// Компонент ввода фильтра
        /// </summary>
        private void InitializeComponent()
        {
            // Выключаем обновление компонента
            SuspendLayout();
            // Компонент
            TableLayoutPanel = new TableLayoutPanelWithSeparator();
            _sourceNndFilterLabelTextBox = new TextBox();
            _sourceNndFilterMaskedTextBox = new MaskedTextBox();
            _resetSourceNndFilterButton = new Button();
            _commandFilterLabelTextBox = new TextBox();
            _commandFilterMaskedTextBox = new MaskedTextBox();
            _resetCommandFilterButton = new Button();
            // 
            // TableLayoutPanel
            // 
            TableLayoutPanel.AutoSize = true;
            TableLayoutPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            TableLayoutPanel.ColumnCount = 4;
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 4F));
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            TableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.FirstColumnMinWidth = 10F;
            TableLayoutPanel.Margin = new Padding(0);
            TableLayoutPanel.MinimumSize = new System.Drawing.Size(50, 25);
            TableLayoutPanel.RowCount = 2;
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            TableLayoutPanel.SecondColumnMinWidth = 10F;
            TableLayoutPanel.SetSeparator(1);
            // 
            // _sourceNndFilterLabelTextBox
            // 
            _sourceNndFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _sourceNndFilterLabelTextBox.Dock = DockStyle.Fill;
            _sourceNndFilterLabelTextBox.Margin = new Padding(0);
            _sourceNndFilterLabelTextBox.Name = "SourceNndFilterLabelTextBox";
            _sourceNndFilterLabelTextBox.ReadOnly = true;
            _sourceNndFilterLabelTextBox.Text = @"Источник NND";
            // 
            // _sourceNndFilterMaskedTextBox
            // 
            _sourceNndFilterMaskedTextBox.AllowPromptAsInput = true;
            _sourceNndFilterMaskedTextBox.AsciiOnly = true;
            _sourceNndFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
            _sourceNndFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
            _sourceNndFilterMaskedTextBox.Dock = DockStyle.Fill;
            _sourceNndFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
            _sourceNndFilterMaskedTextBox.Margin = new Padding(0);
            _sourceNndFilterMaskedTextBox.Mask = new String('&', 2);
            _sourceNndFilterMaskedTextBox.Name = "SourceNndFilterMaskedTextBox";
            _sourceNndFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;
            // 
            // _resetSourceNndFilterButton
            // 
            _resetSourceNndFilterButton.Margin = new Padding(0);
            _resetSourceNndFilterButton.Name = "ResetSourceNndFilterButton";
            _resetSourceNndFilterButton.Padding = new Padding(0);
            _resetSourceNndFilterButton.Size = new System.Drawing.Size(20, 20);
            _resetSourceNndFilterButton.Text = @"x";
            _resetSourceNndFilterButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // _commandFilterLabelTextBox
            // 
            _commandFilterLabelTextBox.BorderStyle = BorderStyle.FixedSingle;
            _commandFilterLabelTextBox.Dock = DockStyle.Fill;
            _commandFilterLabelTextBox.Margin = new Padding(0);
            _commandFilterLabelTextBox.Name = "CommandFilterLabelTextBox";
            _commandFilterLabelTextBox.ReadOnly = true;
            _commandFilterLabelTextBox.Text = @"Комманда";
            // 
            // _commandFilterMaskedTextBox
            // 
            _commandFilterMaskedTextBox.AllowPromptAsInput = true;
            _commandFilterMaskedTextBox.AsciiOnly = true;
            _commandFilterMaskedTextBox.BorderStyle = BorderStyle.FixedSingle;
            _commandFilterMaskedTextBox.CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals;
            _commandFilterMaskedTextBox.Dock = DockStyle.Fill;
            _commandFilterMaskedTextBox.InsertKeyMode = InsertKeyMode.Overwrite;
            _commandFilterMaskedTextBox.Margin = new Padding(0);
            _commandFilterMaskedTextBox.Mask = new String('&', 2);
            _commandFilterMaskedTextBox.Name = "CommandFilterMaskedTextBox";
            _commandFilterMaskedTextBox.TextAlign = HorizontalAlignment.Center;
            // 
            // _resetCommandFilterButton
            // 
            _resetCommandFilterButton.Margin = new Padding(0);
            _resetCommandFilterButton.Name = "ResetCommandFilterButton";
            _resetCommandFilterButton.Padding = new Padding(0);
            _resetCommandFilterButton.Size = new System.Drawing.Size(20, 20);
            _resetCommandFilterButton.Text = @"x";
            _resetCommandFilterButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            TableLayoutPanel.SuspendLayout();
            TableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 0);
            TableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 0);
            TableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 0);
            TableLayoutPanel.Controls.Add(_commandFilterLabelTextBox, 0, 1);
            TableLayoutPanel.Controls.Add(_commandFilterMaskedTextBox, 2, 1);
            TableLayoutPanel.Controls.Add(_resetCommandFilterButton, 3, 1);
            TableLayoutPanel.Size = new System.Drawing.Size(200,  100);

            // 
            // MotorFilterSettings
            // 
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            Controls.Add(TableLayoutPanel);
            DoubleBuffered = true;
            Name = "MotorFilterSettings";

            // Включаем обновление компонента
            TableLayoutPanel.ResumeLayout(false);
            TableLayoutPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
