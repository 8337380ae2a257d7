/*
 * Adds the constructors and cloning for ControlGridCustomization. A copy takes all four values
 * from any IControlGridCustomized.
 */
using System;
using SyraVik.Workshop.Settings.Interfaces;

namespace SyraVik.Workshop.Settings {
    using System.ComponentModel;

    [Serializable]
    public partial class ControlGridCustomization : IControlGridCustomized, ICustomized, ICloneable, INotifyPropertyChanged {
        /// <summary>
        /// Fields keep their defaults: Color.Empty, grid off, row height 0 and the default
        /// EInheritance.
        /// </summary>
        public ControlGridCustomization() {
        }

        /// <summary>
        /// The source must not be null. Every member is a value or struct, so this copy shares
        /// nothing with the source.
        /// </summary>
        public ControlGridCustomization(IControlGridCustomized customization) {
            ColorGrid = customization.ColorGrid;
            EnabledGrid = customization.EnabledGrid;
            HeightGridRow = customization.HeightGridRow;
            Inherit = customization.Inherit;
        }

        #region Implementation of ICloneable

        public object Clone()
            => new ControlGridCustomization(this);

        #endregion
    }
}
