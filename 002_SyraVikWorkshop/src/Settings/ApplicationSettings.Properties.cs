/*
 * Exposes the log settings and the unique-message CAN interface settings as properties. Each
 * setter stores a new value and then raises PropertyChanged with the property's name, so bound
 * views learn of a replaced settings object.
 */
namespace SyraVik.Workshop.Settings {
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using Annotations;

    public partial class ApplicationSettings
    {
        private LogSettings _logSettings;

        private UniqueMessagesCanInterfaceSettings _uniqueMessagesCanInterfaceSettings;

        public LogSettings LogSettings {
            // When nothing has been assigned, each read returns a new default LogSettings, and
            // that instance is not stored in the field.
            get => _logSettings ?? new LogSettings();
            set {
                // Assigning the value already held returns here, so no PropertyChanged is raised.
                if (_logSettings == value)
                    return;

                _logSettings = value;
                OnPropertyChanged(nameof(LogSettings));
            }
        }

        public UniqueMessagesCanInterfaceSettings UniqueMessagesCanInterfacesSettings {
            // Like LogSettings, a null field yields a new default object on each read that is not
            // kept.
            get => _uniqueMessagesCanInterfaceSettings ?? new UniqueMessagesCanInterfaceSettings();
            set {
                if (_uniqueMessagesCanInterfaceSettings == value)
                    return;

                _uniqueMessagesCanInterfaceSettings = value;
                OnPropertyChanged(nameof(UniqueMessagesCanInterfacesSettings));
            }
        }


        public event PropertyChangedEventHandler PropertyChanged;
        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName]string propertyName = null) {
            // The null-conditional call skips raising when no handler is attached.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
