/*
 * Adds construction and cloning for ControlRefreshCustomization, copying both of its values.
 */
namespace SyraVik.Workshop.Settings
{
    using System;
    using System.ComponentModel;
    using SyraVik.Workshop.Settings.Interfaces;

    public partial class ControlRefreshCustomization : IControlRefreshCustomized, ICustomized, ICloneable, INotifyPropertyChanged {
        public ControlRefreshCustomization() {
        }

        /// <summary>
        /// The source must not be null. Both values are copied through the setters, so nobody is
        /// subscribed yet to hear the change events.
        /// </summary>
        public ControlRefreshCustomization(IControlRefreshCustomized customization) {
            Inherit = customization.Inherit;
            RefreshPeriod = customization.RefreshPeriod;
        }

        #region Implementation of ICloneable

        /// <summary>
        /// A copy that shares no state with the source, since both members are values.
        /// </summary>
        public object Clone()
            => new ControlRefreshCustomization(this);

        #endregion
    }
}
