using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;
using CommonInfrastructure.Common.Helpers;

namespace SyraVik.Workshop.Components.Filters
{
    /// <summary>
    /// Panel with the basic settings of one filter: type, name, on/off, colour and bus number in a
    /// two-column table inside an expander. Setting Filter fills the controls and subscribes to the
    /// filter's PropertyChanged; Reset unsubscribes and clears them.
    /// </summary>
    public class FilterSettingBaseComponent : TableLayoutPanel
    {
        #region Fields

        private Filter _filter;
        /// <summary>
        /// Set to true on every PropertyChanged from the filter; no shown code reads or clears it.
        /// </summary>
        private bool _filterPropertyChangedHandled;
        private bool _move;

        private Expander _baseExpander;
        private TableLayoutPanelWithSeparator _tableLayoutPanel;
        private Panel _separatorPanel;

        private ColorDialog _colorDialog;
        private TextBox _typeFilterLabelTextBox; //метка для поля с типом (инфо или приложение)
        private TextBox _typeFilterTextBox; //текстбокс для показа типа фильтра
        private TextBox _labelFilterLabelTextBox; //метка для наименования фильтра
        private TextBox _labelFilterTextBox; //текстбокс для показа наименования фильтра
        private TextBox _enabledFilterLabelTextBox; //метка для включения фильтра
        private CheckBox _enabledFilterCheckBox; //чекбокс для показа включен фильтр или нет
        private TextBox _numberCanFilterLabelTextBox; //метка для показа номера CAN
        private TextBox _numberCanFilterMaskedTextBox; //маскированный текстбокс для ввода номера CAN
        private Button _resetNumberCanFilterButton; //кнопка для сброса номера CAN в XX
        private TextBox _colorFilterLabelTextBox; //метка для цвета фильтра
        private Button _colorFilterButton; //кнопка для выбора цвета фильтра

        #endregion

        #region Properties

        public Filter Filter
        {
            get => _filter;
            // Assigning fills the UI from the new filter at once, so a null value fails inside
            // SetUI. Use Reset to clear the panel instead of assigning null. The filter shown
            // before is unsubscribed first.
            set
            {
                if (_filter != null) _filter.PropertyChanged -= FilterOnPropertyChanged;
                _filter = value;
                SetUI();
            }
        }

        #endregion

        #region Constructors

        public FilterSettingBaseComponent()
        {
            // Init runs before InitUI, so a subclass override of Init cannot touch the controls;
            // InitEvents comes last so the handlers attach only to controls that already exist.
            Init();
            InitUI();
            InitEvents();
        }

        #endregion

        #region Public methods

        public void Reset()
        {
            // Unsubscribe before dropping the reference so the old filter no longer pushes changes
            // into this panel.
            if (_filter != null) _filter.PropertyChanged -= FilterOnPropertyChanged;
            _filter = null;
            ResetUI();
        }

        #endregion

        #region Protected methods

        /// <summary>
        /// Метод, возвращающий индекс первого символа в строке value, который не является шестнадцатиричным
        /// </summary>
        /// <param name="value">Строка, в которой необходимо проверять символы</param>
        /// <returns>Индекс первого нешестнадцатиричного символа или -1, если все символы шестнадцатиричные</returns>
        protected int IndexCharIsNotHex(string value)
        {
            // A null string throws here; an empty string returns -1 as if all characters were hex.
            for (int i = 0; i < value.Length; i++)
            {
                if (HexHelper.IsHex(value[i])) continue;
                return i;
            }
            return -1;
        }

        /// <summary>
        /// Инициализация объекта
        /// </summary>
        protected virtual void Init() { }

        /// <summary>
        /// Инициализация UI
        /// </summary>
        protected virtual void InitUI()
        {
            SuspendLayout();
            Dock = DockStyle.Fill;
            DoubleBuffered = true;
            // Rows 0 and 1 size to content and row 2 takes the rest; only row 0 is filled here,
            // which leaves rows 1 and 2 free for subclasses.
            RowCount = 3;
            ColumnCount = 1;
            RowStyles.Add(new RowStyle(SizeType.AutoSize));
            RowStyles.Add(new RowStyle(SizeType.AutoSize));
            RowStyles.Add(new RowStyle(SizeType.Percent, 100f));
            _baseExpander = new Expander { Dock = DockStyle.Fill, Header = "Базовые настройки" };
            _separatorPanel = new Panel
            {
                Dock = DockStyle.Fill,
                Cursor = Cursors.SizeWE,
                Margin = new Padding(1, 0, 1, 0)
            };
            // Four columns: label, 4-pixel separator, value, and a 21-pixel column that holds only
            // the CAN reset button. The row count is 3 but five row styles are added and the table
            // grows to the five rows it receives.
            _tableLayoutPanel = new TableLayoutPanelWithSeparator
            {
                Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right,
                AutoSizeMode = AutoSizeMode.GrowAndShrink,
                ColumnCount = 4,
                ColumnStyles =
                {
                    new ColumnStyle(SizeType.Percent, 50F),
                    new ColumnStyle(SizeType.Absolute, 4F),
                    new ColumnStyle(SizeType.Percent, 50F),
                    new ColumnStyle(SizeType.Absolute, 21F)
                },
                FirstColumnMinWidth = 10f,
                RowCount = 3,
                RowStyles =
                {
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F),
                    new RowStyle(SizeType.Absolute, 21F)
                },
                SecondColumnMinWidth = 10f
            };
            _typeFilterLabelTextBox = new TextBox
            {
                AutoSize = true,
                Dock = DockStyle.Fill,
                Name = "TypeFilterLabelTextBox",
                Margin = new Padding(0),
                MinimumSize = new Size(20, 5),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = "Тип",
            };
            _typeFilterTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "TypeFilterTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true
            };
            _labelFilterLabelTextBox = new TextBox
            {
                AutoSize = true,
                Dock = DockStyle.Fill,
                Name = "LabelFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = "Наименование"
            };
            _labelFilterTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "LabelFilterTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
            };
            _enabledFilterLabelTextBox = new TextBox
            {
                AutoSize = true,
                Dock = DockStyle.Fill,
                Name = "EnabledFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = "Статус"
            };
            _enabledFilterCheckBox = new CheckBox
            {
                Dock = DockStyle.Fill,
                Name = "EnabledFilterCheckBox",
                Margin = new Padding(0),
                Padding = new Padding(0)
            };
            _colorFilterLabelTextBox = new TextBox
            {
                AutoSize = true,
                Dock = DockStyle.Fill,
                Name = "ColorFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = "Цвет"
            };
            _colorFilterButton = new Button
            {
                BackColor = Color.Black,
                FlatStyle = FlatStyle.Flat,
                Name = "ColorFilterButton",
                Margin = new Padding(0),
                Padding = new Padding(0),
                Size = new Size(20, 20)
            };
            _numberCanFilterLabelTextBox = new TextBox
            {
                AutoSize = true,
                Dock = DockStyle.Fill,
                Name = "NumberCanFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
                ReadOnly = true,
                Text = "# CAN"
            };
            // Despite its name this is a plain TextBox, so the MaskedTextBox handlers below must
            // never be attached to it.
            _numberCanFilterMaskedTextBox = new TextBox
            {
                Dock = DockStyle.Fill,
                Name = "NumberCanFilterLabelTextBox",
                Margin = new Padding(0),
                Padding = new Padding(0),
            };
            _resetNumberCanFilterButton = new Button
            {
                Margin = new Padding(0),
                Size = new Size(20, 20),
                Padding = new Padding(0),
                Text = "x",
                TextAlign = ContentAlignment.MiddleCenter
            };
            _colorDialog = new ColorDialog();
            _tableLayoutPanel.SuspendLayout();
            // The separator sits in column 1 and spans all five rows so that it divides labels
            // from values along the whole table.
            _tableLayoutPanel.Controls.Add(_separatorPanel, 1, 0);
            _tableLayoutPanel.Controls.Add(_typeFilterLabelTextBox, 0, 0);
            _tableLayoutPanel.Controls.Add(_labelFilterLabelTextBox, 0, 1);
            _tableLayoutPanel.Controls.Add(_enabledFilterLabelTextBox, 0, 2);
            _tableLayoutPanel.Controls.Add(_colorFilterLabelTextBox, 0, 3);
            _tableLayoutPanel.Controls.Add(_numberCanFilterLabelTextBox, 0, 4);
            _tableLayoutPanel.Controls.Add(_typeFilterTextBox, 2, 0);
            _tableLayoutPanel.Controls.Add(_labelFilterTextBox, 2, 1);
            _tableLayoutPanel.Controls.Add(_enabledFilterCheckBox, 2, 2);
            _tableLayoutPanel.Controls.Add(_colorFilterButton, 2, 3);
            _tableLayoutPanel.Controls.Add(_numberCanFilterMaskedTextBox, 2, 4);
            _tableLayoutPanel.Controls.Add(_resetNumberCanFilterButton, 3, 4);
            _tableLayoutPanel.SetRowSpan(_separatorPanel, 5);
            // These values span columns 2 and 3 because only the CAN row needs the reset button in
            // column 3.
            _tableLayoutPanel.SetColumnSpan(_typeFilterTextBox, 2);
            _tableLayoutPanel.SetColumnSpan(_labelFilterTextBox, 2);
            _tableLayoutPanel.SetColumnSpan(_enabledFilterCheckBox, 2);
            _tableLayoutPanel.SetColumnSpan(_colorFilterButton, 2);
            // The width is set once before the table goes into the expander; afterwards the
            // expander's Resize event keeps it in step.
            ChangeWidthTableLayoutPanel();
            _baseExpander.SuspendLayout();
            _baseExpander.Content.Controls.Add(_tableLayoutPanel);
            Controls.Add(_baseExpander, 0, 0);
            // Layout is resumed from the inside out, child table first, so each outer container
            // measures its children after they have been sized.
            _tableLayoutPanel.ResumeLayout(false);
            _tableLayoutPanel.PerformLayout();
            _baseExpander.ResumeLayout(false);
            _baseExpander.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Инициализация событий UI
        /// </summary>
        protected virtual void InitEvents()
        {
            _baseExpander.Resize += BaseExpanderOnResize;
            _labelFilterTextBox.TextChanged += LabelFilterTextBoxOnTextChanged;
            _enabledFilterCheckBox.CheckedChanged += EnabledFilterCheckBoxOnCheckedChanged;
            _colorFilterButton.Click += ColorFilterButtonOnClick;
            _numberCanFilterMaskedTextBox.TextChanged += NumberCanFilterMaskedTextBoxOnTextChanged;
            _numberCanFilterMaskedTextBox.KeyPress += NumberCanFilterMaskedTextBoxOnKeyPress;
            _resetNumberCanFilterButton.Click += ResetNumberCanFilterButtonOnClick;
        }

        /// <summary>
        /// Обработчик изменения значения свойства фильтра
        /// </summary>
        /// <param name="sender">Объект, в котором изменилось свойство</param>
        /// <param name="e">Аргументы события PropertyChanged</param>
        private void FilterOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only Enabled is pushed back into the UI; changes to label, colour or bus number made
            // elsewhere are not shown until the filter is set again.
            _filterPropertyChangedHandled = true;
            switch (e.PropertyName)
            {
                case "Enabled":
                    // Writing Checked fires CheckedChanged, which writes the same value back to
                    // the filter; this loop stops only when the filter raises no event for an
                    // unchanged value.
                    _enabledFilterCheckBox.Checked = ((Filter)sender).Enabled;
                    break;
            }
        }

        /// <summary>
        /// Сброс UI
        /// </summary>
        protected virtual void ResetUI()
        {
            // Unsubscribes but keeps _filter, so a later SetUI on the same filter attaches the
            // handler again.
            if (_filter != null) _filter.PropertyChanged -= FilterOnPropertyChanged;
            _typeFilterTextBox.Text = "";
            _labelFilterTextBox.Text = "";
            _colorFilterButton.BackColor = Color.Black;
            _numberCanFilterMaskedTextBox.Text = "";
            // Only the name, checkbox and colour button are disabled; the CAN box and reset button
            // remain editable while nothing is shown.
            _labelFilterTextBox.Enabled = false;
            _enabledFilterCheckBox.Enabled = false;
            _colorFilterButton.Enabled = false;
        }

        /// <summary>
        /// Получение данных с фильтра и их заполнения в UI
        /// </summary>
        protected virtual void SetUI()
        {
            SuspendLayout();
            _baseExpander.SuspendLayout();
            _tableLayoutPanel.SuspendLayout();
            // Each assignment below fires that control's change handler, which writes the value
            // back into the same filter. So the CAN box writes "XX" and sets EnabledCan to false
            // when bus numbers are off.
            _typeFilterTextBox.Text = Filter.Type.ToString();
            _labelFilterTextBox.Text = Filter.Label;
            _enabledFilterCheckBox.Checked = Filter.Enabled;
            // Filter.Color holds ARGB as uint; the int cast keeps the bits, e.g. 0xFFFF0000
            // becomes -65536, which is opaque red.
            _colorFilterButton.BackColor = Filter.UseColor ? Color.FromArgb((int)Filter.Color): Color.Black;
            _numberCanFilterMaskedTextBox.Text = Filter.EnabledCan ? Filter.NumberCan.ToString() : "XX";
            _labelFilterTextBox.Enabled = true;
            _enabledFilterCheckBox.Enabled = true;
            _colorFilterButton.Enabled = true;
            // Subscribe only after the controls are filled so the initial values do not come back
            // through FilterOnPropertyChanged. The Filter setter, ResetUI and Reset drop the
            // previous subscription.
            _filter.PropertyChanged += FilterOnPropertyChanged;
            _tableLayoutPanel.ResumeLayout();
            _baseExpander.ResumeLayout();
            ResumeLayout();
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
        }

        /// <summary>
        /// Метод, меняющий ширину панели в выдвижном элементе и выставляющий равные же пропорции для столбцов
        /// </summary>
        private void ChangeWidthTableLayoutPanel()
        {
            _tableLayoutPanel.SuspendLayout();
            // Leaves 20 pixels of the expander content free on the right; a content narrower than
            // 20 gives a negative width.
            _tableLayoutPanel.Width = _baseExpander.Content.Width - 20;
            _tableLayoutPanel.ResumeLayout(false);
            _tableLayoutPanel.PerformLayout();
        }

        /// <summary>
        /// Обработчик потери фокуса для маскированного текстбокса (заменяет X на 0, если строка неполная)
        /// </summary>
        /// <param name="sender">Объект, у которого происходит событие</param>
        /// <param name="e">Аргументы события LostFocus</param>
        protected void MaskedTextBoxLostFocus(object sender, EventArgs e)
        {
            // A box made only of 'X' means no value and is left alone; a part-filled box has its
            // 'X's turned into '0', e.g. "1X" becomes "10".
            if (((MaskedTextBox)sender).Text != new string('X', ((MaskedTextBox)sender).TextLength))
            {
                ((MaskedTextBox)sender).Text = ((MaskedTextBox)sender).Text.Replace('X', '0');
            }
        }

        /// <summary>
        /// Обработчик события нажатия клавиатуры при взаимодействии с текстбоксом с маской
        /// </summary>
        /// <param name="sender">Объект, у которого происходит событие</param>
        /// <param name="e">Аргументы события KeyPress</param>
        protected void MaskedTextBoxKeyPress(object sender, KeyPressEventArgs e)
        {
            if (
                e.KeyChar >= '0' && e.KeyChar <= '9' //0-9
                || (e.KeyChar >= 'a' && e.KeyChar <= 'f') //a-f
                || (e.KeyChar >= 'A' && e.KeyChar <= 'F') //A-F
            ) //латинские буквы от A до F и цифры от 0 до 9
            {
                // Lower-case hex letters are turned into upper case so that stored text never
                // mixes cases.
                if (char.IsLower(e.KeyChar)) e.KeyChar = char.ToUpper(e.KeyChar);
            }
            else
            {
                e.Handled = true;
                // Besides Handled, the character is replaced by zero so nothing is inserted even
                // if Handled is ignored; this also blocks Backspace.
                e.KeyChar =(char) 0;
            }
        }

        #endregion

        #region Event handlers

        /// <summary>
        /// Обработчик действия при изменении текста в текстбоксе с названием значения фильтра
        /// </summary>
        /// <param name="sender">Объект, в котором происходит изменение</param>
        /// <param name="e">Аргументы события изменения текста</param>
        private void LabelFilterTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            Filter.Label = _labelFilterTextBox.Text;
        }

        /// <summary>
        /// Обработчик изменения значения чекбокса, отвечающего за состояние фильтра (вкл/выкл)
        /// </summary>
        /// <param name="sender">Объект, в котором происходит изменение состояния</param>
        /// <param name="e">Аргументы события изменения состояния фильтра</param>
        private void EnabledFilterCheckBoxOnCheckedChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            Filter.Enabled = _enabledFilterCheckBox.Checked;
        }

        /// <summary>
        /// Обработчик нажатия кнопки с цветом фильтра (изменение при нажатии на кнопку)
        /// </summary>
        /// <param name="sender">Объект, который инициализировал событие</param>
        /// <param name="e">Аргументы события нажатия на кнопку</param>
        private void ColorFilterButtonOnClick(object sender, EventArgs e)
        {
            if (Filter == null) return;
            if (_colorDialog.ShowDialog() != DialogResult.OK) return;
            _colorFilterButton.BackColor = _colorDialog.Color;
            // Picking black leaves UseColor as it was, and nothing here sets it back to false.
            // Black is also the colour shown when no colour is used.
            if (_colorDialog.Color != Color.Black) Filter.UseColor = true;
            Filter.Color = (uint)_colorDialog.Color.ToArgb();
        }

        /// <summary>
        /// Обработчик изменения текста в текстбоксе с маской для номера CAN
        /// </summary>
        /// <param name="sender">Объект, инициаллизировавший событие</param>
        /// <param name="e">Аргументы события изменения</param>
        private void NumberCanFilterMaskedTextBoxOnTextChanged(object sender, EventArgs e)
        {
            if (Filter == null) return;
            // The bus number is kept to two characters; setting Text here fires this handler once
            // more with the cut text.
            if (_numberCanFilterMaskedTextBox.Text.Length > 2)
                _numberCanFilterMaskedTextBox.Text = _numberCanFilterMaskedTextBox.Text.Remove(2);
            byte numberCan;
            if (_numberCanFilterMaskedTextBox.Text != "XX" && _numberCanFilterMaskedTextBox.Text != "" &&
                byte.TryParse(_numberCanFilterMaskedTextBox.Text.Replace('X', '0'), out numberCan))
            {
                 // Replacing 'X' changes Text and re-enters this handler before NumberCan is set.
                 // Text that is not decimal switches the number off.
                 _numberCanFilterMaskedTextBox.Text = _numberCanFilterMaskedTextBox.Text.Replace('X', '0');
                 Filter.EnabledCan = true;
                 Filter.NumberCan = numberCan;
            }
            else
            {
                // Empty text and "XX" both mean no bus number; NumberCan keeps its last value and
                // only EnabledCan is turned off.
                Filter.EnabledCan = false;
            }
        }

        /// <summary>
        /// Обработчик изменения размеров блока выдвижного для общих настроек (нужен для того, чтобы изменять размеры таблицы вместе с блоком)
        /// </summary>
        /// <param name="sender">Объект, инициаллизировавший событие</param>
        /// <param name="e">Аргументы события Resize</param>
        private void BaseExpanderOnResize(object sender, EventArgs e)
        {
            ChangeWidthTableLayoutPanel();
        }

        /// <summary>
        /// Обработчик нажатия кнопки сброса номера CAN для данного фильтра
        /// </summary>
        /// <param name="sender">Кнопка</param>
        /// <param name="e">Аргументы события Click</param>
        private void ResetNumberCanFilterButtonOnClick(object sender, EventArgs e)
        {
            // "XX" is the marker for no bus number, and the TextChanged handler turns it into
            // EnabledCan = false.
            _numberCanFilterMaskedTextBox.Text = "XX";
        }

        /// <summary>
        /// Обработчик события KeyPress для текстбокса с номером CAN, в котором можно вводить только цифры
        /// </summary>
        /// <param name="sender">Текстбокс с номером CAN</param>
        /// <param name="e">Аргументы события KeyPress</param>
        private void NumberCanFilterMaskedTextBoxOnKeyPress(object sender, KeyPressEventArgs e)
        {
            // Only decimal digits and Backspace get through, which fits Convert.ToByte above; text
            // that is pasted in skips this check.
            if (!char.IsDigit(e.KeyChar) && e.KeyChar != Convert.ToChar((int)Keys.Back))
            {
                e.Handled = true;
            }
        }
        #endregion
    }
}
