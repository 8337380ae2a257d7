/*
 * Makes ApplicationSettings cloneable and observable. Its copy constructor clones each nested
 * settings object so the copy and the source never share them.
 */
namespace SyraVik.Workshop.Settings {
    using System;
    using System.ComponentModel;
    using BufferManagement;
    using Annotations;

    public partial class ApplicationSettings : ICloneable, INotifyPropertyChanged
    { 
        /// <summary>
        /// A single static instance that every caller shares.
        /// </summary>
        public static readonly ProjectSettings DefaultProjectSettings = new ProjectSettings {
            CanInterfaces = new CanInterface[0],
            EnabledTimeController = true,
            EnabledTimeInterface = false,
            TimeController = 252,
            Port = 10012
        };

        public ApplicationSettings() { }

        public ApplicationSettings(ApplicationSettings settings) {
            // The source is read through its getters, so a source with no assigned value yields a
            // clone of a fresh default. The source argument must not be null.
            LogSettings = (LogSettings)settings.LogSettings.Clone();
            UniqueMessagesCanInterfacesSettings = (UniqueMessagesCanInterfaceSettings) settings.UniqueMessagesCanInterfacesSettings.Clone();
        }

        #region Interface ICloneable Support

        /// <summary>
        /// Returns object, so callers cast the result back to ApplicationSettings.
        /// </summary>
        public object Clone() => new ApplicationSettings(this);

        #endregion 
    }
}
