/*
 * Holds the icon size and inheritance mode of a control. Each setter raises PropertyChanged only
 * when its value actually changes.
 */
namespace SyraVik.Workshop.Settings {
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using Annotations;
    using Enums;

    public partial class ControlIconCustomization
    {
        private EInheritance _inherit;
        private uint _size;

        #region Implementation of IControlIconCustomized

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
        /// Takes any uint, including 0, with no check against the Icon16x16 or Icon32x32 values.
        /// </summary>
        public uint Size {
            get => _size;
            set {
                if (_size == value)
                    return;

                _size = value;
                OnPropertyChanged();
            }
        }

        #endregion

        #region Events

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion

        /// <summary>
        /// These are readonly instance fields, not constants, so every object carries its own copy
        /// of 16 and 32.
        /// </summary>
        public readonly uint Icon16x16 = 16;
        public readonly uint Icon32x32 = 32;

        /// <summary>
        /// With no argument, CallerMemberName passes the name of the calling setter, such as
        /// "Size".
        /// </summary>
        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
