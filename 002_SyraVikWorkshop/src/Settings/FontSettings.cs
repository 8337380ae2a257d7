/*
 * Holds a font's name and size and raises PropertyChanged when a setter gets a new value; the size
 * is read back clamped to the range 6 to 16. Copies take their size through that clamping getter,
 * whether they are built from another instance, from a System.Drawing.Font or through Clone.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using SyraVik.Workshop.Annotations;

namespace SyraVik.Workshop.Settings
{
    /// <summary>
    ///     Настройки шрифта
    /// </summary>
    [Serializable]
    public class FontSettings : ICloneable, INotifyPropertyChanged
    {
        string _name;
        float _size;

        public FontSettings()
        {
        }

        public FontSettings(FontSettings settings)
        {
            Name = settings.Name;
            // Size is read through the getter, so a source holding 20 yields a copy holding 16,
            // and a source holding 3 yields 6.
            Size = settings.Size;
        }

        public FontSettings(System.Drawing.Font font)
        {
            Name = font.Name;
            // The font's Size is taken in the font's own unit without conversion, so Font("Arial",
            // 9) gives 9, which lies inside the clamp range and is kept.
            Size = font.Size;
        }


        /// <summary>
        ///     Максимальный размер шрифта
        /// </summary>
        public static readonly int MaxFontSize = 16;

        /// <summary>
        ///     Минимальный размер шрифта
        /// </summary>
        public static readonly int MinFontSize = 6;

        /// <summary>
        ///     Список различных шрифтов здесь
        /// </summary>
        public static readonly string[] FontFamilies =
        {
            "Arial", "Arial Black", "Comic Sans MS", "Consolas", "Courier New", "Georgia", "Impact", "Lucida Console",
            "Lucida Sans Unicode", "Tahoma", "Times New Roman", "Verdana"
        };

        /// <summary>
        ///     Имя шрифта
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
        ///     Размер шрифта
        /// </summary>
        public float Size
        {
            // The value is clamped only on read and the field keeps the raw value. Setting 20 and
            // then 25 therefore raises PropertyChanged twice, while both reads return 16; 10.5 is
            // returned unchanged.
            get => _size < MinFontSize ? MinFontSize : _size > MaxFontSize ? MaxFontSize : _size;
            set
            {
                if (_size == value) return;
                _size = value;
                OnPropertyChanged();
            }
        }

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
            // The clone is built through the copy constructor, so it stores the clamped size, not
            // the raw field value.
            return new FontSettings(this);
        }

        #endregion
    }
}
