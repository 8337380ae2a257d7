/*
 * Provides the constructors and cloning for ControlIconCustomization, copying its inheritance mode
 * and size.
 */
using System;
using SyraVik.Workshop.Settings.Interfaces;

namespace SyraVik.Workshop.Settings
{
    using System.ComponentModel;

    [Serializable]
    public partial class ControlIconCustomization : IControlIconCustomized, ICustomized, ICloneable, INotifyPropertyChanged {
        /// <summary>
        /// Size starts at 0 and Inherit at its default until set.
        /// </summary>
        public ControlIconCustomization() {
        }

        /// <summary>
        /// The source must not be null; both values are copied by value.
        /// </summary>
        public ControlIconCustomization(IControlIconCustomized customized) {
            Inherit = customized.Inherit;
            Size = customized.Size;
        }

        #region Implementation of ICloneable

        public object Clone() {
            return new ControlIconCustomization(this);
        }

        #endregion
    }
}
