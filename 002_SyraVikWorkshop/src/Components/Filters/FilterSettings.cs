using System;
using System.ComponentModel;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;
using static System.Char;

namespace SyraVik.Workshop.Components.Filters
{
    /// <summary>
    /// Класс, отвечающий за настройки фильтра (дополнительных, базовые переопределяются в наследованные классы)
    /// </summary>
    public class FilterSettings : Panel, IFilterSettings
    {
        #region Field

        /// <summary>
        /// Set by Set and kept after Reset, so Reset can unsubscribe from the same filter later.
        /// </summary>
        protected Filter filter; //фильтр
        /// <summary>
        /// Subclasses must create this panel before ResetUI, SetUI or OnResize run, since each of
        /// them dereferences it.
        /// </summary>
        protected TableLayoutPanelWithSeparator TableLayoutPanel;

        #endregion


        /// <summary>
        /// Сброс UI фильтра
        /// </summary>
        public virtual void Reset()
        {
            if (filter != null) filter.PropertyChanged -= FilterOnPropertyChanged;
            ResetUI();
        }

        /// <summary>
        /// Установка UI фильтра
        /// </summary>
        /// <param name="filter">Фильтр</param>
        public virtual void Set(Filter filter)
        {
            // A null filter is refused here so the subclass SetUI can always read this.filter.
            this.filter = filter ?? throw new ArgumentNullException(nameof(filter), "Нельзя передавать в данный метод пустой объект фильтра");
            SetUI();
            // Subscribe after SetUI so the filling itself raises no callbacks. Calling Set again
            // without Reset adds a second subscription.
            this.filter.PropertyChanged += FilterOnPropertyChanged;
        }

        /// <summary>
        /// Сброс UI
        /// </summary>
        protected virtual void ResetUI()
        {
            TableLayoutPanel.Enabled = false;
        }

        /// <summary>
        /// Установка UI
        /// </summary>
        protected virtual void SetUI()
        {
            TableLayoutPanel.Enabled = true;
        }

        /// <summary>
        /// Releases the filter's subscription; ResetUI is not run, so the filter keeps its values.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && filter != null) filter.PropertyChanged -= FilterOnPropertyChanged;
            base.Dispose(disposing);
        }

        /// <summary>
        /// Обработчик изменения значения свойства фильтра
        /// </summary>
        /// <param name="sender">Объект, в котором происходит изменение значения свойства</param>
        /// <param name="e">Аргументы PropertyChanged</param>
        protected virtual void FilterOnPropertyChanged(object sender, PropertyChangedEventArgs e) { }

        /// <summary>
        /// Обработчик события KeyPress для элементов с маской, в которых можно вводить только шестнадцатиричные числа (актив.д., id)
        /// </summary>
        /// <param name="sender">Элемент (всегда маскированный текстбокс - типо строка)</param>
        /// <param name="e">Аргументы события KeyPress</param>
        protected virtual void MaskedTextBoxKeyPress(object sender, KeyPressEventArgs e)
        {
            // Lower-case hex letters are turned into upper case. Every other key, Backspace
            // included, is eaten by clearing KeyChar as well as setting Handled.
            if ((e.KeyChar >= '0' && e.KeyChar <= '9' //0-9
                || (e.KeyChar >= 'a' && e.KeyChar <= 'f')) //a-f
               || (e.KeyChar >= 'A' && e.KeyChar <= 'F')) //A-F
            //латинские буквы от A до F и цифры от 0 до 9
            {
                if (IsLower(e.KeyChar)) e.KeyChar = ToUpper(e.KeyChar);
            }
            else
            {
                e.Handled = true;
                e.KeyChar = (char)0;
            }
        }

        /// <summary>
        /// Обработчик события потери фокуса для элементов, в которых можно вписывать 16-ричные значения (активность, id...)
        /// </summary>
        /// <param name="sender">Объект, у которого происходит событие (всегда - текстбокс с маской)</param>
        /// <param name="e">Аргументы события LostFocus</param>
        protected virtual void MaskedTextBoxLostFocus(object sender, EventArgs e)
        {
            // Only a box that is wholly 'X' counts as empty and stays as it is; otherwise every
            // 'X' becomes '0', e.g. "1XX" becomes "100".
            if (((MaskedTextBox)sender).Text != new string('X', ((MaskedTextBox)sender).TextLength))
            {
                ((MaskedTextBox)sender).Text = ((MaskedTextBox)sender).Text.Replace('X', '0');
            }
        }

        /// <summary>
        /// Обработчик изменения размеров
        /// </summary>
        /// <param name="e">Аргрументы события изменения размера</param>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            TableLayoutPanel.Width = Width;
        }
    }
}
