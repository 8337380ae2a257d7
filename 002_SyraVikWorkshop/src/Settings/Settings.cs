/*
 * Holds application-wide display settings: general and data-area control customizations, icon
 * customization, the main tool strip settings and a set of three window entries. Each constructor
 * fills every part: the default one from clones of this instance's Default fields, the copy one
 * from clones of the source's parts. Each then subscribes to every part. Any change inside a part
 * is raised again from this object under the part's property name, so a listener on Settings
 * learns which part changed but not which of its properties.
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
    ///     Класс описывает настройки окон приложения
    /// </summary>
    [Serializable]
    public class Settings : ICloneable, INotifyPropertyChanged
    {
        /// <summary>
        /// Field initializers run before either constructor body, so this three-entry array is
        /// created even in the copy constructor, which then replaces it with clones. WindowSettings
        /// returns this array reference and has no setter, so entries are edited in place.
        /// </summary>
        WindowSettings[] _windowSettings =
        {
            new WindowSettings("MainWindow", "Основная"),
            new WindowSettings("Settings", "Настройки"),
            new WindowSettings("About", "О программе")
        };


        /// <summary>
        ///     Настройки по умолчанию
        /// </summary>
        public Settings()
        {
            // The defaults are cloned so that later edits to ControlCustomizationUI and the other
            // parts never alter the Default fields. Those fields are initialized before this body
            // runs, which is why they can be read here.
            ControlCustomizationUI = (ControlCustomization) DefaultControlCustomizationUI.Clone();
            ControlCustomizationData = (ControlCustomization) DefaultControlCustomizationData.Clone();
            ControlIconCustomization = (ControlIconCustomization) DefaultControlIconCustomization.Clone();

            MainToolStripProjectSettings = new MainToolStripProjectSettings();


            // Must run after every part is assigned, because it subscribes to each one and a null
            // part would throw. It subscribes to the objects present now; a part assigned later
            // through an auto-property setter gets no handler.
            InitEvents();
        }

        /// <summary>
        ///     Копировать настройки
        /// </summary>
        /// <param name="settings"></param>
        public Settings(Settings settings)
        {
            // The windows are copied with their positions, sizes and save flags.
            _windowSettings = Array.ConvertAll(settings.WindowSettings, window => (WindowSettings) window.Clone());
            ControlCustomizationUI = (ControlCustomization) settings.ControlCustomizationUI.Clone();
            ControlCustomizationData = (ControlCustomization) settings.ControlCustomizationData.Clone();
            ControlIconCustomization = (ControlIconCustomization) settings.ControlIconCustomization.Clone();
            // The tool strip settings are cloned through their own copy constructor, which hooks
            // their inner customizations, so the chain of relayed events also works for the copy.
            MainToolStripProjectSettings = (MainToolStripProjectSettings) settings.MainToolStripProjectSettings.Clone();
            InitEvents();
        }

        /// <summary>
        ///     Настройки общих визуальных компонентов
        /// </summary>
        public ControlCustomization ControlCustomizationUI { get; set; }

        /// <summary>
        ///     Настройки визуальных компонентов в области данных
        /// </summary>
        public ControlCustomization ControlCustomizationData { get; set; }

        /// <summary>
        ///     Настройки иконок в visual-компонентах
        /// </summary>
        public ControlIconCustomization ControlIconCustomization { get; set; }

        /// <summary>
        ///     Полосы меню для конфигурации
        /// </summary>
        public MainToolStripProjectSettings MainToolStripProjectSettings { get; set; }

        /// <summary>
        ///     Конфигурация окон
        /// </summary>
        public WindowSettings[] WindowSettings => _windowSettings;

        #region Defaults

        /// <summary>
        ///     Стандартные настройки отображения общих визуальных элементов
        /// </summary>
        public readonly ControlCustomization DefaultControlCustomizationUI = new ControlCustomization
        {
            BackgroundColor = (uint) Color.White.ToArgb(),
            FontSettings = new FontSettings(new Font("Arial", 9)),
            ForegroundColor = (uint) Color.Black.ToArgb(),
            Inherit = EInheritance.None
        };

        /// <summary>
        ///     Стандартные настройки отображения визуальных элементов в поле данных
        /// </summary>
        public readonly ControlCustomization DefaultControlCustomizationData = new ControlCustomization
        {
            BackgroundColor = (uint) Color.White.ToArgb(),
            FontSettings = new FontSettings(new Font("Consolas", 9)),
            ForegroundColor = (uint) Color.Black.ToArgb(),
            Inherit = EInheritance.None
        };

        /// <summary>
        ///     Стандартные настройки иконок в визуальных компонентах
        /// </summary>
        public readonly ControlIconCustomization DefaultControlIconCustomization = new ControlIconCustomization
        {
            Inherit = EInheritance.None,
            Size = 16
        };

        #endregion

        #region MyEvents

        /// <summary>
        ///     Инициализация событий
        /// </summary>
        void InitEvents()
        {
            ControlCustomizationUI.PropertyChanged += ControlCustomizationUIOnPropertyChanged;
            ControlCustomizationData.PropertyChanged += ControlCustomizationDataOnPropertyChanged;
            ControlIconCustomization.PropertyChanged += ControlIconCustomizationOnPropertyChanged;

            MainToolStripProjectSettings.PropertyChanged += MainToolStripProjectSettingsOnPropertyChanged;
            // Every window entry relays under the single name WindowSettings, so a listener cannot
            // tell from the event which window moved or was resized.
            foreach (var settings in WindowSettings) settings.PropertyChanged += ValueOnPropertyChanged;
        }

        void ControlCustomizationUIOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged(nameof(ControlCustomizationUI));
        }

        void ControlCustomizationDataOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged(nameof(ControlCustomizationData));
        }

        void ControlIconCustomizationOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged(nameof(ControlIconCustomization));
        }

        void LogSettingsOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged(nameof(LogSettings1));
        }

        void MainToolStripProjectSettingsOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Events chain upward. Setting IsVisibleDisabled on the tool strip settings raises
            // "IsVisibleDisabled" there, which arrives here and is raised again as
            // "MainToolStripProjectSettings".
            OnPropertyChanged(nameof(MainToolStripProjectSettings));
        }

        void ValueOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged(nameof(WindowSettings));
        }

        #endregion

        #region Implementation of INotifyPropertyChanged

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion

        #region Implementation of ICloneable

        /// <inheritdoc />
        public object Clone()
        {
            // The clone gets its own parts and its own subscriptions from InitEvents. Handlers
            // attached to this object's PropertyChanged are not carried over.
            return new Settings(this);
        }

        #endregion

        #region Events

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion
    }
}
