/*
 * Shows one filter's settings in two stacked expanders: the shared settings on top and the
 * settings for its filter type below. Assigning Filter fills both. The base settings control is
 * created once and reused, while the type-specific control is rebuilt for each filter and the
 * replaced one is disposed. The expanders sit by hand inside a plain panel. Resize handlers keep
 * their content widths matched, move the lower expander under the upper one, and split the panel
 * height between them again whenever the panel resizes or either expander opens or closes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters
{
    public class FilterSettingsComponent : Panel
    {
        #region Fields

        /// <summary>
        /// Read through the Filter property by the SetUI methods, so it must be non-null whenever
        /// SetUI runs.
        /// </summary>
        private Filter _filter;

        private Expander _baseSettingsExpander;
        private Expander _specialSettingsExpander;
        /// <summary>
        /// Created on the first non-null filter and reused for every later one.
        /// </summary>
        private BaseFilterSettings _baseFilterSettings;
        /// <summary>
        /// Typed as the FilterSettings base so it can hold whichever type-specific control the
        /// filter's type selects.
        /// </summary>
        private FilterSettings _specialFilterSettings;

        #endregion

        #region Properties

        /// <summary>
        /// Фильтр, для которого отображаются настройки
        /// </summary>
        public Filter Filter
        {
            get => _filter;
            set
            {
                // A null value is stored but SetUI is skipped, so the expanders keep showing the
                // previous filter's settings.
                _filter = value;
                if(_filter != null) SetUI();
            }
        }

        #endregion

        #region Constructor

        public FilterSettingsComponent()
        {
            // InitializeComponent must run first, because InitializeEvents attaches handlers to
            // the two expanders it creates.
            InitializeComponent();
            InitializeEvents();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Инициализация событий
        /// </summary>
        private void InitializeEvents()
        {
            // Both expanders start at (0,0) in a panel without docking, so these Resize handlers
            // keep their content widths and vertical placement in step.
            _baseSettingsExpander.Resize += BaseSettingsExpanderOnResize;
            _specialSettingsExpander.Resize += SpecialSettingsExpanderOnResize;
            _baseSettingsExpander.ExpandedChanged += BaseSettingsExpanderOnExpandedChanged;
            _specialSettingsExpander.ExpandedChanged += SpecialSettingsExpanderOnExpandedChanged;
        }

        /// <summary>
        /// Установка параметров фильтра в UI
        /// </summary>
        private void SetUI()
        {
           SetUIBaseSettings();
           SetUISpecialSettings();
        }


        /// <summary>
        /// Установка базовых настроек фильтра
        /// </summary>
        private void SetUIBaseSettings()
        {
            // Lazy creation: the control is built and placed into the expander only once.
            if (_baseFilterSettings == null)
            {
                _baseFilterSettings = new BaseFilterSettings();
                _baseSettingsExpander.Content = _baseFilterSettings;
            }
            // Set is called on every assignment, whether the control is new or reused.
            _baseFilterSettings.Set(Filter);
        }

        /// <summary>
        /// Установка специальных настроек фильтра
        /// </summary>
        private void SetUISpecialSettings()
        {
            SuspendLayout();
            // A new settings control is made every time; the old one is disposed once replaced. A
            // type with no case here keeps the previous control.
            var previousSettings = _specialFilterSettings;
            switch (Filter.Type)
            {
                case EFilterType.Application:
                    _specialFilterSettings = new ApplicationFilterSettings();
                    // Set throws on null, but this path is reached only through the Filter setter,
                    // which passes a non-null filter.
                    _specialFilterSettings.Set(Filter);
                    _specialSettingsExpander.Header = "Настройки фильтра приложения";
                    _specialSettingsExpander.Content = _specialFilterSettings;
                    break;
                case EFilterType.Boot:
                    _specialFilterSettings = new BootFilterSettings();
                    _specialFilterSettings.Set(Filter);
                    _specialSettingsExpander.Header = "Настройки фильтра загрузки";
                    _specialSettingsExpander.Content = _specialFilterSettings;
                    break;
                case EFilterType.File:
                    _specialFilterSettings = new FileFilterSettings();
                    _specialFilterSettings.Set(Filter);
                    _specialSettingsExpander.Header = "Настройка фильтра файлов";
                    _specialSettingsExpander.Content = _specialFilterSettings;
                    break;
                case EFilterType.General:
                    _specialFilterSettings = new GeneralFilterSettings();
                    _specialFilterSettings.Set(Filter);
                    _specialSettingsExpander.Header = "Настройка общего фильтра";
                    _specialSettingsExpander.Content = _specialFilterSettings;
                    break;
                case EFilterType.Info:
                    _specialFilterSettings = new InfoFilterSettings();
                    _specialFilterSettings.Set(Filter);
                    _specialSettingsExpander.Header = "Настройка информационного фильтра";
                    _specialSettingsExpander.Content = _specialFilterSettings;
                    break;
                case EFilterType.Motor:
                    _specialFilterSettings = new MotorFilterSettings();
                    _specialFilterSettings.Set(Filter);
                    _specialSettingsExpander.Header = "Настройка фильтра привода";
                    _specialSettingsExpander.Content = _specialFilterSettings;
                    break;
                case EFilterType.Object:
                    _specialFilterSettings = new ObjectFilterSettings();
                    _specialFilterSettings.Set(Filter);
                    _specialSettingsExpander.Header = "Настройка объектного фильтра";
                    _specialSettingsExpander.Content = _specialFilterSettings;
                    break;
                case EFilterType.System:
                    _specialFilterSettings = new SystemFilterSettings();
                    _specialFilterSettings.Set(Filter);
                    _specialSettingsExpander.Header = "Настройка системного фильтра";
                    _specialSettingsExpander.Content = _specialFilterSettings;
                    break;
            }
            // Disposing a FilterSettings drops its PropertyChanged subscription, so the replaced
            // control stops reacting to changes in the filter it showed.
            if (previousSettings != null && previousSettings != _specialFilterSettings)
                previousSettings.Dispose();
            // Setting false and then true makes IsExpanded change even if the expander was already
            // open, so it closes and reopens around the new content.
            _specialSettingsExpander.IsExpanded = false; _specialSettingsExpander.IsExpanded = true;
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Метод, расчитывающий высоту каждого выдвижного элемента
        /// </summary>
        private void CalculateHeightForExpanders()
        {
            // If both advisable heights fit, the base expander gets its advisable height and the
            // special one takes the rest. Example: Height 500, advisable heights 150 and 200,
            // header 20 gives 500 ≥ 350, so the base container is 150 − 20 = 130 and the special
            // container is 500 − 150 − 20 = 330.
            if (Height >= _baseSettingsExpander.AdvisableClientHeight + _specialSettingsExpander.AdvisableClientHeight)
            {
                _baseSettingsExpander.Container.Height = _baseSettingsExpander.AdvisableClientHeight - _baseSettingsExpander.HeaderHeight;
                _specialSettingsExpander.Container.Height = Height - _baseSettingsExpander.AdvisableClientHeight - _specialSettingsExpander.HeaderHeight;
            }
            else
            {
                // If they do not fit, the panel is split in half with integer division. Example:
                // Height 301 with header 20 gives 150 − 20 = 130 for each container.
                _baseSettingsExpander.Container.Height = Height / 2 - _baseSettingsExpander.HeaderHeight;
                _specialSettingsExpander.Container.Height = Height / 2 - _specialSettingsExpander.HeaderHeight;
            }
        }

        #endregion

        #region Event handlers

        /// <summary>
        /// Обработчик изменения размера самой панели
        /// </summary>
        /// <param name="e">Аргументы события, вызванного при изменении</param>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            // Both expanders are stretched to the panel width before the heights are split again.
            _baseSettingsExpander.Width = Width;
            _specialSettingsExpander.Width = Width;
            CalculateHeightForExpanders();
        }

        /// <summary>
        /// Обработчик разворачивания и сворачивания блока с базовыми настройками
        /// </summary>
        private void BaseSettingsExpanderOnExpandedChanged()
        {
            CalculateHeightForExpanders();
        }

        /// <summary>
        /// Обработчик изменения размеров блока для базовых настроек
        /// </summary>
        /// <param name="sender">Объект, инициаллизировавший событие</param>
        /// <param name="e">Аргументы события Resize</param>
        private void BaseSettingsExpanderOnResize(object sender, EventArgs e)
        {
            // Keeps the base settings control as wide as its expander.
            _baseSettingsExpander.Content.Width = _baseSettingsExpander.Width;
            // Puts the special expander directly under the base one, plus the base expander's
            // bottom margin, so the two never overlap as the base expander grows or shrinks.
            _specialSettingsExpander.Location = new Point(_specialSettingsExpander.Location.X, _baseSettingsExpander.Bottom + _baseSettingsExpander.Margin.Bottom);
        }

        /// <summary>
        /// Обработчик разворачивания и свёртывания блока с дополгительными настройками
        /// </summary>
        private void SpecialSettingsExpanderOnExpandedChanged()
        {
            CalculateHeightForExpanders();
        }

        /// <summary>
        /// Обработчик изменения размеров блока для дополнительных настроек
        /// </summary>
        /// <param name="sender">Объект, инициаллизировавший событие</param>
        /// <param name="e">Аргументы события изменения размера</param>
        private void SpecialSettingsExpanderOnResize(object sender, EventArgs e)
        {
            // Keeps the type-specific control as wide as its expander.
            _specialSettingsExpander.Content.Width = _specialSettingsExpander.Width;
        }

        #endregion

        #region Initialize

        /// <summary>
        /// Инициализация UI
        /// </summary>
        private void InitializeComponent()
        {
            _baseSettingsExpander = new Expander();
            _specialSettingsExpander = new Expander();
            SuspendLayout();
            _baseSettingsExpander.SuspendLayout();
            _specialSettingsExpander.SuspendLayout();
            _baseSettingsExpander.Anchor =
                AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            _baseSettingsExpander.Header = "Базовые настройки фильтра";
            _baseSettingsExpander.Location = new Point(0, 0);
            _baseSettingsExpander.Name = "BaseSettingsExpander";
            _baseSettingsExpander.Size = new Size(200, 100);
            _baseSettingsExpander.TabStop = false;
            _specialSettingsExpander.Anchor =
                AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            _specialSettingsExpander.Location = new Point(0, 0);
            _specialSettingsExpander.Name = "SpecialSettingsExpander";
            _specialSettingsExpander.Size = new Size(200, 100);
            _specialSettingsExpander.TabStop = false;
            Dock = DockStyle.Fill;
            Name = "FilterSettings";
            Controls.Add(_baseSettingsExpander);
            Controls.Add(_specialSettingsExpander);
            _specialSettingsExpander.ResumeLayout(false);
            _specialSettingsExpander.PerformLayout();
            _baseSettingsExpander.ResumeLayout(false);
            _baseSettingsExpander.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
        #endregion
    }

    
}
