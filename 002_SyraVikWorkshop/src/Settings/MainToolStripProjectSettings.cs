/*
 * Holds the main tool strip's display options: a control customization, an icon customization and
 * two visibility switches. Both constructors assign the two customizations and then call
 * InitEvents. InitEvents subscribes to them, so any change inside either one is raised again as a
 * PropertyChanged for ControlCustomization or ControlIconCustomization. The two switches raise
 * their own names directly from their setters.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.Settings.Enums;

namespace SyraVik.Workshop.Settings
{
    /// <summary>
    ///     Настройки отображения главного меню в конфигурации
    /// </summary>
    [Serializable]
    public class MainToolStripProjectSettings : ICloneable, INotifyPropertyChanged
    {
        bool _isVisibleDisabled;
        bool _isVisibleMessageStats;

        public MainToolStripProjectSettings()
        {
            // Starts from freshly constructed customizations. The 7-point Arial values in
            // DefaultControlCustomization are not copied into them here.
            ControlCustomization = new ControlCustomization();
            ControlIconCustomization = new ControlIconCustomization();
            // Has to follow the two assignments above, because it subscribes to those objects and
            // would throw if either were null.
            InitEvents();
        }

        public MainToolStripProjectSettings(MainToolStripProjectSettings settings)
        {
            // The source's two customizations must be non-null, because they are cloned directly.
            // InitEvents below then hooks the clones, so the copy relays its own inner changes.
            ControlCustomization = (ControlCustomization) settings.ControlCustomization.Clone();
            ControlIconCustomization = (ControlIconCustomization) settings.ControlIconCustomization.Clone();
            IsVisibleDisabled = settings.IsVisibleDisabled;
            IsVisibleMessageStats = settings.IsVisibleMessageStats;
            InitEvents();
        }


        /// <summary>
        ///     Настройки компонентов
        /// </summary>
        public ControlCustomization ControlCustomization { get; set; }

        /// <summary>
        ///     Настройки иконок компонентов
        /// </summary>
        public ControlIconCustomization ControlIconCustomization { get; set; }

        /// <summary>
        ///     Видимость отключенных узлов
        /// </summary>
        public bool IsVisibleDisabled
        {
            get => _isVisibleDisabled;
            set
            {
                if (_isVisibleDisabled == value) return;
                _isVisibleDisabled = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Видимость статистики сообщений
        /// </summary>
        public bool IsVisibleMessageStats
        {
            get => _isVisibleMessageStats;
            set
            {
                if (_isVisibleMessageStats == value) return;
                _isVisibleMessageStats = value;
                OnPropertyChanged();
            }
        }


        /// <summary>
        ///     Стандартное отображение компонентов
        /// </summary>
        public readonly ControlCustomization DefaultControlCustomization = new ControlCustomization
        {
            BackgroundColor = (uint) Color.White.ToArgb(),
            FontSettings = new FontSettings(new Font("Arial", 7)),
            ForegroundColor = (uint) Color.Black.ToArgb(),
            Inherit = EInheritance.OnlyUndefined
        };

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
            return new MainToolStripProjectSettings(this);
        }

        #endregion

        void InitEvents()
        {
            // Only the objects held at this moment are subscribed. A customization assigned later
            // through the auto-property setter stays unhooked, and the swap itself raises no
            // event.
            ControlCustomization.PropertyChanged += ControlCustomizedOnPropertyChanged;
            ControlIconCustomization.PropertyChanged += ControlIconCustomizedOnPropertyChanged;
        }

        void ControlCustomizedOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // The inner property name is dropped; listeners learn only that ControlCustomization
            // changed.
            OnPropertyChanged(nameof(ControlCustomization));
        }

        void ControlIconCustomizedOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged(nameof(ControlIconCustomization));
        }
    }
}
