/*
 * Holds a control's refresh period and inheritance mode. The setters notify listeners only when a
 * value differs from the stored one.
 */
namespace SyraVik.Workshop.Settings {
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using Annotations;
    using Enums;

    public partial class ControlRefreshCustomization
    {
        private EInheritance _inherit;
        private uint _refreshPeriod;

        #region Implementation of IControlRefreshCustomized

        public EInheritance Inherit {
            get => _inherit;
            set {
                if (_inherit == value)
                    return;

                _inherit = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Starts at 0 and accepts any uint; nothing here limits the range.
        /// </summary>
        public uint RefreshPeriod {
            get => _refreshPeriod;
            set {
                if (_refreshPeriod == value)
                    return;

                _refreshPeriod = value;
                OnPropertyChanged();
            }
        }

        #endregion

        #region Events

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion

        /// <summary>
        /// Called by both setters; the property name comes from CallerMemberName.
        /// </summary>
        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName]string propertyName = null) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
