/*
 * Holds one grid column's header text, position index, name, width and horizontal alignment, and
 * raises PropertyChanged whenever a setter receives a value different from the stored one.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using SyraVik.Workshop.Annotations;

namespace SyraVik.Workshop.Settings
{
    /// <summary>
    ///     Класс настроек колонки DataGridViewColumn
    /// </summary>
    [System.Serializable]
    public class ColumnSettings : INotifyPropertyChanged
    {
        string _header;
        HorizontalAlignment _horizontalAlignment;
        int _index;
        string _name;
        int _width;

        /// <summary>
        ///     Заголовок колонки
        /// </summary>
        public string Header
        {
            get => _header;
            set
            {
                // Strings compare by text here, so assigning an equal header raises nothing, and
                // assigning null when the header is already null is also treated as no change.
                if (_header == value) return;

                _header = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Индекс колонки в сетке
        /// </summary>
        public int Index
        {
            get => _index;
            set
            {
                // Index is stored as given, with no range or uniqueness check, so a negative or
                // repeated index is kept; Width below is handled the same way.
                if (_index == value) return;

                _index = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Имя колонки
        /// </summary>
        public string Name
        {
            get => _name;
            set
            {
                if (_name == value) return;

                _name = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Ширина колонки
        /// </summary>
        public int Width
        {
            get => _width;
            set
            {
                if (_width == value) return;

                _width = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Горизонтальное положение
        /// </summary>
        public HorizontalAlignment HorizontalAlignment
        {
            get => _horizontalAlignment;
            set
            {
                // Enum values compare by their number, so only a different alignment raises the
                // event.
                if (_horizontalAlignment == value) return;

                _horizontalAlignment = value;
                OnPropertyChanged();
            }
        }

        #region Implementation of INotifyPropertyChanged

        public event PropertyChangedEventHandler PropertyChanged;

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            // The name comes from CallerMemberName, so a call from the Width setter reports
            // "Width"; when nothing is subscribed, the null-conditional call does nothing.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion
    }
}
