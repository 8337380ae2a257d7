/*
 * Builds and drives a two-row editor for an ApplicationFilter: one row for the source NND byte and
 * one for the command byte, each with a read-only caption, a two-character masked entry and an "x"
 * reset button. InitUI builds the grid inside an Expander, InitEvents subscribes the handlers,
 * SetUI copies the filter's values into the entries and ResetUI sets them to "XX". Each text
 * change in an entry is parsed back as a hex byte and written into the shared Filter object, so
 * the entries and the filter stay in step. "XX", empty or unparsable text turns that criterion
 * off.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters
{
    /// <summary>
    /// Компонент для настройки фильтра прикладного уровня
    /// </summary>
    public sealed class ApplicationFilterSettingComponent : FilterSettingBaseComponent
    {
        /// <summary>
        /// Компоненты фильтра
        /// </summary>
        private Expander _applicationExpander;
        /// <summary>
        /// Grid layout: captions in column 0, the separator panel in column 1, entries in column 2
        /// and reset buttons in column 3, with one row per criterion.
        /// </summary>
        private TableLayoutPanelWithSeparator _tableLayoutPanel;
        /// <summary>
        /// Панель разделителя
        /// </summary>
        private Panel _separatorPanel;
        /// <summary>
        /// Источник NND
        /// </summary>
        private TextBox _sourceNndFilterLabelTextBox;
        /// <summary>
        /// Two-character entry whose text is parsed as a hex byte for the source NND criterion; the
        /// text "XX" means the criterion is off.
        /// </summary>
        private MaskedTextBox _sourceNndFilterMaskedTextBox;
        /// <summary>
        /// Writes "XX" into the source entry, which through TextChanged switches the source
        /// criterion off.
        /// </summary>
        private Button _resetSourceNndFilterButton;
        /// <summary>
        /// Команда
        /// </summary>
        private TextBox _commandFilterLabelTextBox;
        /// <summary>
        /// Command entry and its reset button follow the same format and rules as the source row.
        /// </summary>
        private MaskedTextBox _commandFilterMaskedTextBox;
        private Button _resetCommandFilterButton;
        /// <summary>
        /// Инициализация компонентов
        /// </summary>
        protected override void InitUI()
        {
            // Base set-up runs before the grid is built; the expander is later added at column 0,
            // row 1 of this control's own layout.
            base.InitUI();
            // Выключаем обновление компонента
            SuspendLayout();
            // Компонент фильтра
            _applicationExpander = new Expander{Dock = DockStyle.Fill,Header = @"Настройка файла фильтра"};
            // Компоненты групп
            _separatorPanel = new Panel{Dock = DockStyle.Fill, Cursor = Cursors.SizeWE, Margin = new Padding(1, 0, 1, 0) };
            // Two 50% columns share the free width between captions and entries, a fixed 4 px
            // column holds the separator, and a fixed 21 px column holds the 20x20 reset buttons;
            // both rows are 21 px high, so each row also fits a 20 px button.
            _tableLayoutPanel = new TableLayoutPanelWithSeparator
            {
                Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right,
                AutoSize = true,
                AutoSizeMode = AutoSizeMode.GrowAndShrink,
                ColumnCount = 4,
                ColumnStyles =
                {
                    new ColumnStyle(SizeType.Percent, 50F),
                    new ColumnStyle(SizeType.Absolute, 4F),
                    new ColumnStyle(SizeType.Percent, 50F),
                    new ColumnStyle(SizeType.Absolute, 21F)
                },
                FirstColumnMinWidth = 10F,
                RowCount = 2,
                RowStyles =
                {
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F)
                },
                SecondColumnMinWidth = 10F
            };
            // A read-only TextBox serves as the row caption, so the user cannot edit its text.
            _sourceNndFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill, Name = "SourceNndFilterLabelTextBox", Margin = new Padding(0),
                Padding = new Padding(0), ReadOnly = true, Text = @"Источник NND"
            };
            // Two '&' mask characters give exactly two required character positions, and AsciiOnly
            // limits them to ASCII. Overwrite mode makes typing replace the existing character,
            // and cut or copy drops prompt and literal characters.
            _sourceNndFilterMaskedTextBox = new MaskedTextBox
            {
                AllowPromptAsInput = true, AsciiOnly = true, CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill, InsertKeyMode = InsertKeyMode.Overwrite, Name = "SourceFilterMaskedTextBox",
                Margin = new Padding(0), Mask = new string('&', 2), Padding = new Padding(0), TextAlign = HorizontalAlignment.Center
            };
            // The 20x20 button fits inside the 21 px column and 21 px row of its cell.
            _resetSourceNndFilterButton = new Button
            {
                Margin = new Padding(0), Size = new Size(20, 20), Padding = new Padding(0),
                Text = @"x", TextAlign = ContentAlignment.MiddleCenter
            };
            _commandFilterLabelTextBox = new TextBox
            {
                Dock = DockStyle.Fill, Name = "CommandFilterLabelTextBox", Margin = new Padding(0),
                Padding = new Padding(0), ReadOnly = true, Text = @"Команда"
            };
            _commandFilterMaskedTextBox = new MaskedTextBox
            {
                AllowPromptAsInput = true, AsciiOnly = true, CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals,
                Dock = DockStyle.Fill, InsertKeyMode = InsertKeyMode.Overwrite, Name = "CommandFilterMaskedTextBox",
                Margin = new Padding(0), Mask = new string('&', 2), Padding = new Padding(0), TextAlign = HorizontalAlignment.Center
            };
            _resetCommandFilterButton = new Button
            {
                Margin = new Padding(0), Size = new Size(20, 20), Padding = new Padding(0),
                Text = @"x", TextAlign = ContentAlignment.MiddleCenter
            };
            // Включаем все компоненты в TableLayout
            _tableLayoutPanel.SuspendLayout();
            // The separator panel sits in column 1 and, through SetRowSpan below, spans both rows;
            // its SizeWE cursor shows a left-right resize arrow over it.
            _tableLayoutPanel.Controls.Add(_separatorPanel, 1, 0);
            _tableLayoutPanel.Controls.Add(_sourceNndFilterLabelTextBox, 0, 0);
            _tableLayoutPanel.Controls.Add(_commandFilterLabelTextBox, 0, 1);
            _tableLayoutPanel.Controls.Add(_sourceNndFilterMaskedTextBox, 2, 0);
            _tableLayoutPanel.Controls.Add(_resetSourceNndFilterButton, 3, 0);
            _tableLayoutPanel.Controls.Add(_commandFilterMaskedTextBox, 2, 1);
            _tableLayoutPanel.Controls.Add(_resetCommandFilterButton, 3, 1);
            _tableLayoutPanel.SetRowSpan(_separatorPanel, 2);
            // Layouy контроллера
            _applicationExpander.SuspendLayout();
            // The grid is placed in the expander's Content panel, whose width the resize handler
            // later reads.
            _applicationExpander.Content.Controls.Add(_tableLayoutPanel);
            // The expander goes to column 0, row 1 of this control's own table layout.
            Controls.Add(_applicationExpander, 0, 1);
            // Включаем обновление компонента
            _tableLayoutPanel.ResumeLayout(false);
            // Layout resumes from the inside out: first the grid, then the expander, then this
            // control. Each outer size is therefore computed after the inner sizes are known.
            _tableLayoutPanel.PerformLayout();
            _applicationExpander.ResumeLayout(false);
            _applicationExpander.PerformLayout();
            // Включаем обновление компонента
            ResumeLayout(false);
            PerformLayout();
        }
        /// <summary>
        /// Инициализация событий
        /// </summary>
        protected override void InitEvents()
        {
            // The handlers refer to controls created in InitUI, so this method must run after
            // InitUI or the subscriptions fail on null fields.
            base.InitEvents();
            // Изменение размера окна
            _applicationExpander.Resize += (ApplicationExpanderOnResize);
            // Сброс фильтров
            _resetSourceNndFilterButton.Click += (ResetSourceNndFilterButtonOnClick);
            _resetCommandFilterButton.Click += (ResetCommandFilterButtonOnClick);
            // Контроль за вводом с клавиатуры
            _sourceNndFilterMaskedTextBox.KeyPress += (MaskedTextBoxKeyPress);
            // Both entries share one KeyPress handler and one LostFocus handler.
            _commandFilterMaskedTextBox.KeyPress += (MaskedTextBoxKeyPress);
            // Ввод исключительно в шестнадцатеричном виде
            _sourceNndFilterMaskedTextBox.LostFocus += (MaskedTextBoxLostFocus);
            _commandFilterMaskedTextBox.LostFocus += (MaskedTextBoxLostFocus);
            // Изменение источника
            _sourceNndFilterMaskedTextBox.TextChanged += (SourceNndFilterMaskedTextBoxOnTextChanged);
            // In this class TextChanged is the only path from the entries back into the filter. It
            // also fires when SetUI, ResetUI or a reset button assigns Text.
            _commandFilterMaskedTextBox.TextChanged += (CommandFilterMaskedTextBoxOnTextChanged);
        }
        /// <summary>
        /// Установка информации об элементах управления
        /// </summary>
        protected override void SetUI()
        {
            // Базовая настройка параметров
            base.SetUI();
            // Выключаем обновление компонентов
            SuspendLayout();
            // Suspending all three levels batches the text and Enabled changes below into one
            // layout pass. The casts that follow require Filter to hold an ApplicationFilter
            // whenever SetUI runs.
            _applicationExpander.SuspendLayout();
            // X2 yields two uppercase hex digits, so a SourceNnd of 10 shows "0A". Assigning that
            // text fires TextChanged, which parses "0A" back to 10 and sets EnabledSourceNnd to
            // true again, so the round trip leaves the filter unchanged.
            _tableLayoutPanel.SuspendLayout();
            // Источник NND
            _sourceNndFilterMaskedTextBox.Text = ((ApplicationFilter)Filter).EnabledSourceNnd
                ? ((ApplicationFilter)Filter).SourceNnd.ToString(@"X2")
                : @"XX";
            // Команда
            _commandFilterMaskedTextBox.Text = ((ApplicationFilter)Filter).EnabledCommand
                ? ((ApplicationFilter)Filter).Command.ToString(@"X2")
                : @"XX";
            // Включение элементов управления фильтра
            _resetSourceNndFilterButton.Enabled = _sourceNndFilterMaskedTextBox.Enabled = true;
            _resetCommandFilterButton.Enabled = _commandFilterMaskedTextBox.Enabled = true;
            // Включение обновление компонентов
            _tableLayoutPanel.ResumeLayout();
            // ResumeLayout() with no argument lets each level lay out at once, inner level first.
            _applicationExpander.ResumeLayout();
            ResumeLayout();
        }
        /// <summary>
        /// Сброс отображения элемента управления
        /// </summary>
        protected override void ResetUI()
        {
            // Базовая настройка параметров
            base.ResetUI();
            // Выключаем обновление компонентов
            SuspendLayout();
            // Setting "XX" here fires TextChanged. If Filter is still set after base.ResetUI, both
            // criteria are turned off in it; if Filter is null, the handlers return early.
            _applicationExpander.SuspendLayout();
            _tableLayoutPanel.SuspendLayout();
            // Источник NND
            _sourceNndFilterMaskedTextBox.Text = @"XX";
            // Команда
            _commandFilterMaskedTextBox.Text = @"XX";
            // Выключение элементов управления фильтро
            _resetSourceNndFilterButton.Enabled = _sourceNndFilterMaskedTextBox.Enabled = false;
            // Both entries and both reset buttons are left disabled after a reset; SetUI
            // re-enables them when a filter is loaded.
            _resetCommandFilterButton.Enabled = _commandFilterMaskedTextBox.Enabled = false;
            // Включение обновление компонентов
            _tableLayoutPanel.ResumeLayout();
            _applicationExpander.ResumeLayout();
            ResumeLayout();
        }
        /// <summary>
        /// Событие изменения размера окна
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ApplicationExpanderOnResize(object sender, EventArgs e)
        {
            // AutoSize is switched off so the explicit Width takes effect, then switched back on
            // so the panel again sizes to its contents. For example, a Content width of 300 px
            // gives a grid 282 px wide.
            _tableLayoutPanel.AutoSize = false;
            _tableLayoutPanel.Width = _applicationExpander.Content.Width - 18;
            _tableLayoutPanel.AutoSize = true;
        }
        /// <summary>
        /// Сброс фильтра по источнику
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ResetSourceNndFilterButtonOnClick(object sender, EventArgs e)
        {
            // Перезагружаем элемент управления
            _sourceNndFilterMaskedTextBox.Text = @"XX";
        }
        /// <summary>
        /// Сброс фильтра по комманде
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ResetCommandFilterButtonOnClick(object sender, EventArgs e)
        {
            // Перезагружаем элемент управления
            _commandFilterMaskedTextBox.Text = @"XX";
        }
        /// <summary>
        /// Событие изменения источника
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SourceNndFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            // Если не инициализирован объект фильтрации, то ексайт
            if (Filter == null) return;
            // Если значение не дефолтное, то меняем источник
            byte sourceNnd;
            // "XX" is checked before the replace because it would otherwise parse as "00". Only
            // uppercase 'X' prompts become '0', so a half-filled entry reads as if padded with
            // zero: "AX" becomes "A0", which is 160, and "X5" becomes "05", which is 5. Text that
            // TryParse rejects, such as "ax" or "G1", switches the criterion off, and SourceNnd
            // keeps its previous value.
            if (_sourceNndFilterMaskedTextBox.Text != @"XX" && _sourceNndFilterMaskedTextBox.Text != @"" &&
                byte.TryParse(_sourceNndFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out sourceNnd))
            {
                ((ApplicationFilter)Filter).EnabledSourceNnd = true;
                ((ApplicationFilter)Filter).SourceNnd = sourceNnd;
            }
            // Иначе отключаем фильтрацию по источнику
            else
            {
                ((ApplicationFilter)Filter).EnabledSourceNnd = false;
            }
        }
        /// <summary>
        /// Событие изменения команды
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CommandFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            // Если не инициализирован объект фильтрации, то ексайт
            if (Filter == null) return;
            // Если значение не дефолтное, то меняем команду
            byte command;
            // Follows the same rules as the source handler. For example, "1X" becomes "10" and
            // sets Command to 16 with EnabledCommand true, while "XX", "" or unparsable text
            // clears only EnabledCommand and leaves Command as it was.
            if (_commandFilterMaskedTextBox.Text != @"XX" && _commandFilterMaskedTextBox.Text != @"" &&
                byte.TryParse(_commandFilterMaskedTextBox.Text.Replace('X', '0'), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out command))
            {
                ((ApplicationFilter)Filter).EnabledCommand = true;
                ((ApplicationFilter)Filter).Command = command;
            }
            // Иначе отключаем фильтрацию по команде
            else
            {
                ((ApplicationFilter)Filter).EnabledCommand = false;
            }
        }
    }
}
