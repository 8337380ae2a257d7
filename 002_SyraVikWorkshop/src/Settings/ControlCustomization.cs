/*
 * Gives ControlCustomization its construction and cloning. Changes made inside the nested
 * FontSettings are re-raised as a FontSettings change, so a listener on the control only has to
 * subscribe once.
 */
using System;
using SyraVik.Workshop.Settings.Interfaces;

namespace SyraVik.Workshop.Settings {
    using System.ComponentModel;

    [Serializable]
    public partial class ControlCustomization : IControlCustomized, ICustomized, ICloneable, INotifyPropertyChanged {
        #region Constructors

        public ControlCustomization() {
            // FontSettings must be assigned before InitEvents runs, because InitEvents subscribes
            // to it and would fail on null.
            FontSettings = new FontSettings();

            InitEvents();
        }

        public ControlCustomization(IControlCustomized customization) {
            // The source and its FontSettings must not be null. Colours and Inherit are copied by
            // value, and the font is cloned so later edits to it don't reach the source.
            BackgroundColor = customization.BackgroundColor;
            FontSettings = (FontSettings) customization.FontSettings.Clone();
            ForegroundColor = customization.ForegroundColor;
            Inherit = customization.Inherit;

            InitEvents();
        }

        #endregion

        #region Implementation of ICloneable

        /// <summary>
        /// A deep copy through the copy constructor, which gives the copy its own font
        /// subscription.
        /// </summary>
        public object Clone() {
            return new ControlCustomization(this);
        }

        #endregion

        private void InitEvents() {
            // Subscribes to the FontSettings instance present at construction.
            FontSettings.PropertyChanged += FontSettingsOnPropertyChanged;
        }

        private void FontSettingsOnPropertyChanged(object sender, PropertyChangedEventArgs e) {
            // Turns any change inside the font into a FontSettings notification on this object.
            OnPropertyChanged(nameof(FontSettings));
        }
    }
}
