/*
 * Holds the header, name, alignment, index, width and inheritance mode of one grid column. The
 * Serializable attribute here applies to the whole partial class. Each setter stores a value and
 * raises PropertyChanged only when it differs from the current one.
 */
namespace SyraVik.Workshop.Settings {
    using System;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using Annotations;
    using Enums;

    [Serializable]
    public partial class GridColumnCustomization
    {
        #region Private Fields

        /// <summary>
        /// HorizontalAlignment comes from Windows Forms and sets how the cell content is aligned.
        /// </summary>
        private HorizontalAlignment _contentHorizontalAlignment;
        private string _header;
        private int _index;
        private EInheritance _inherit;
        private string _name;
        private int _width;

        #endregion

        #region Interface IControlGridColumnCustomized Support

        public string Header {
            get => _header;
            set {
                // String == compares by value and ordinally: null and "" count as different, and
                // so do "Time" and "time", so each of these changes raises a notification.
                if (_header == value)
                    return;

                _header = value;
                OnPropertyChanged();
            }
        }

        public HorizontalAlignment ContentHorizontalAlignment {
            get => _contentHorizontalAlignment;
            set {
                if (_contentHorizontalAlignment == value)
                    return;

                _contentHorizontalAlignment = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Any int is accepted, including negative values or duplicates across columns; nothing
        /// here checks them.
        /// </summary>
        public int Index {
            get => _index;
            set {
                if (_index == value)
                    return;

                _index = value;
                OnPropertyChanged();
            }
        }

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
        /// Uses the same ordinal string comparison as Header.
        /// </summary>
        public string Name {
            get => _name;
            set {
                if (_name == value)
                    return;

                _name = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Stores any int, including zero or negative, without clamping.
        /// </summary>
        public int Width {
            get => _width;
            set {
                if (_width == value)
                    return;
                
                _width = value;
                OnPropertyChanged();
            }
        }

        #endregion

        #region Events

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion

        /// <summary>
        /// Every setter in this part calls this method, with the property name filled in by
        /// CallerMemberName.
        /// </summary>
        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName]string propertyName = null) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
