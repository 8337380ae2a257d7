/*
 * Stores the colours, font and inheritance mode of a control's appearance. Each setter compares
 * the new value with the stored one and raises PropertyChanged only when it differs.
 * CallerMemberName fills in the property name automatically.
 */
namespace SyraVik.Workshop.Settings {
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using Annotations;
    using Enums;

    public partial class ControlCustomization
    {
        #region Private Fields

        /// <summary>
        /// Both colours are plain uint values; the setters accept any value without checking it.
        /// </summary>
        private uint _backgroundColor;
        private FontSettings _fontSettings;
        private uint _foregroundColor;
        private EInheritance _inherit;

        #endregion

        #region Implementation of IControlCustomized

        public uint BackgroundColor {
            get => _backgroundColor;
            set {
                if (_backgroundColor == value)
                    return;

                _backgroundColor = value;
                // With no argument, CallerMemberName passes "BackgroundColor" as the changed
                // property's name.
                OnPropertyChanged();
            }
        }

        public FontSettings FontSettings {
            get => _fontSettings;
            set {
                // Assigning the instance already held returns early, so no notification is sent.
                if (_fontSettings == value)
                    return;

                _fontSettings = value; 
                OnPropertyChanged();
            }
        }

        public uint ForegroundColor {
            get => _foregroundColor;
            set {
                if (_foregroundColor == value)
                    return;

                _foregroundColor = value;
                OnPropertyChanged();
            }
        }

        public EInheritance Inherit {
            get => _inherit;
            set {
                // Setting the EInheritance value it already has does nothing.
                if (_inherit == value)
                    return;

                _inherit = value;
                OnPropertyChanged();
            }
        }

        #endregion Implementation of IControlCustomized
        
        #region Events

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion

        /// <summary>
        /// Every setter in this part funnels through here, and the constructors' font handler does
        /// too.
        /// </summary>
        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
