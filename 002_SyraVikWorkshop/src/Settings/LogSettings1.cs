/*
 * Holds a log window's background and foreground colours, font settings, inheritance mode and
 * refresh period, and raises PropertyChanged with the property's name whenever a setter receives a
 * different value. Clone builds its copy through the copy constructor, which clones the font
 * settings and copies the other values.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.Settings.Enums;
using SyraVik.Workshop.Settings.Interfaces;

namespace SyraVik.Workshop.Settings
{
    /// <summary>
    ///     Настройки окна LogWindow
    /// </summary>
    [Serializable]
    public class LogSettings1 : ICloneable, IControlCustomized, INotifyPropertyChanged, IControlRefreshCustomized
    {
        uint _backgroundColor;
        bool _isVisibleGrid;
        /// <summary>
        /// Null after the default constructor, and nothing in this class fills it in.
        /// </summary>
        FontSettings _font;
        uint _foregroundColor;
        EInheritance _inherit;
        uint _refreshPeriod;

        public LogSettings1()
        {
        }

        /// <summary>
        /// The source FontSettings may be null; a default-constructed instance has
        /// none. The grid visibility flag is not copied.
        /// </summary>
        public LogSettings1(LogSettings1 settings)
        {
            // Values go through the setters, but no handler can be attached to the new object yet,
            // so no event reaches anyone while copying.
            BackgroundColor = settings.BackgroundColor;
            FontSettings = (FontSettings) settings.FontSettings?.Clone();
            ForegroundColor = settings.ForegroundColor;
            Inherit = settings.Inherit;
            RefreshPeriod = settings.RefreshPeriod;
        }

        /// <summary>
        ///     Цвет фона UI
        /// </summary>
        public uint BackgroundColor
        {
            get => _backgroundColor;
            set
            {
                if (_backgroundColor == value) return;
                _backgroundColor = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Настройки шрифта
        /// </summary>
        public FontSettings FontSettings
        {
            get => _font;
            set
            {
                // References are compared, so an equal but separate FontSettings still raises
                // PropertyChanged. Changes made inside the held FontSettings are not relayed,
                // since this class does not subscribe to it.
                if (_font == value) return;
                _font = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Цвет шрифта
        /// </summary>
        public uint ForegroundColor
        {
            get => _foregroundColor;
            set
            {
                if (_foregroundColor == value) return;
                _foregroundColor = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Режим наследования параметров
        /// </summary>
        public EInheritance Inherit
        {
            get => _inherit;
            set
            {
                if (_inherit == value) return;
                _inherit = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Временной период обновления показаний
        /// </summary>
        public uint RefreshPeriod
        {
            get => _refreshPeriod;
            set
            {
                // Any uint is accepted, including 0; no range is enforced here.
                if (value == _refreshPeriod) return;
                _refreshPeriod = value;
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
            // The clone shares no FontSettings object with the source, but handlers attached to
            // PropertyChanged are not copied to it.
            return new LogSettings1(this);
        }

        #endregion
    }
}
