/*
 * Holds the grid colour, grid visibility, row height and inheritance mode of a grid control. Each
 * setter raises PropertyChanged only when the new value is not equal to the stored one.
 */
namespace SyraVik.Workshop.Settings {
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using Annotations;
    using Enums;

    public partial class ControlGridCustomization {
        /// <summary>
        /// System.Drawing.Color equality compares name and state as well as ARGB, so Color.Red and
        /// Color.FromArgb(255, 0, 0) are unequal.
        /// </summary>
        private Color _colorGrid;
        private bool _enabledGrid;
        private int _heightGridRow;
        private EInheritance _inherit;

        #region Implementation of IControlGridCustomized

        public Color ColorGrid {
            get => _colorGrid;
            set {
                // Because of that rule, swapping Color.Red for Color.FromArgb(255, 0, 0) still
                // counts as a change and raises PropertyChanged.
                if (_colorGrid == value)
                    return;

                _colorGrid = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledGrid {
            get => _enabledGrid;
            set {
                if (_enabledGrid == value)
                    return;

                _enabledGrid = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Any int is stored, including zero or negative values; nothing here checks the range.
        /// </summary>
        public int HeightGridRow {
            get => _heightGridRow;
            set {
                if (_heightGridRow == value)
                    return;

                _heightGridRow = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// An unchanged EInheritance value returns early without a notification.
        /// </summary>
        public EInheritance Inherit {
            get => _inherit;
            set {
                if (_inherit == value)
                    return;

                _inherit = value;
                OnPropertyChanged();
            }
        }

        #endregion

        #region Events

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion

        /// <summary>
        /// CallerMemberName supplies the name of the setter that called.
        /// </summary>
        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
