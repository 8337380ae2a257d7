/*
 * Serializable holder for a CAN interface's shift flag, encoder name and encoder enable flag,
 * implementing INotifyPropertyChanged so subscribers such as InterfaceStats can react to changes.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using SyraVik.Workshop.Annotations;

namespace SyraVik.Workshop.BufferManagement
{
    /// <inheritdoc />
    /// <summary>
    ///     CANInterface class
    /// </summary>
    [Serializable]
    public class CANInterface : INotifyPropertyChanged
    {
        private bool _shift;
        private bool _enabledEncoder;
        private string _encoder;

        public bool Shift { get; set; }
        public string Encoder { get; set; }
        public bool EnabledEncoder { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// CallerMemberName fills propertyName with the calling member's name, so a setter can call
        /// this with no argument.
        /// </summary>
        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
