using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using SyraVik.Workshop.Annotations;

namespace SyraVik.Workshop.Settings
{
    /// <summary>
    ///     Настройки окна
    /// </summary>
    [Serializable]
    public class WindowSettings : ICloneable, INotifyPropertyChanged
    {
        /// <summary>
        /// Position and size start as the empty Point and Size until set.
        /// </summary>
        Point _position;

        bool _savePosition;

        bool _saveSize;
        Size _size;

        public WindowSettings()
        {
        }

        /// <summary>
        /// Name and UserName can only be set through the constructors. They identify the window and its display title.
        /// </summary>
        public WindowSettings(string name, string userName)
        {
            Name = name;
            UserName = userName;
        }

        /// <summary>
        /// Copies Name, UserName, geometry and the save flags.
        /// </summary>
        public WindowSettings(WindowSettings settings)
        {
            Name = settings.Name;
            UserName = settings.UserName;
            Position = settings.Position;
            SavePosition = settings.SavePosition;
            SaveSize = settings.SaveSize;
            Size = settings.Size;
        }

        /// <summary>
        ///     Имя окна
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        ///     Позиция окна
        /// </summary>
        public Point Position
        {
            get => _position;
            set
            {
                // Point and Size compare by value, so setting the same coordinates does not
                // notify.
                if (_position == value) return;
                _position = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Сохранить позицию
        /// </summary>
        public bool SavePosition
        {
            get => _savePosition;
            set
            {
                if (_savePosition == value) return;
                _savePosition = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Сохранить размер
        /// </summary>
        public bool SaveSize
        {
            get => _saveSize;
            set
            {
                if (_saveSize == value) return;
                _saveSize = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Размер окна
        /// </summary>
        public Size Size
        {
            get => _size;
            set
            {
                if (_size == value) return;
                _size = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Название окна для пользователя
        /// </summary>
        public string UserName { get; private set; }

        #region Implementation of INotifyPropertyChanged

        public event PropertyChangedEventHandler PropertyChanged;

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion

        #region Implementation of ICloneable

        public object Clone()
        {
            return new WindowSettings(this);
        }

        #endregion
    }
}
