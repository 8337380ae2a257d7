/*
 * Bindable project settings: a port, two byte timing values and an array of CANInterface entries.
 * Each setter returns early on an unchanged value. Otherwise it raises PropertyChanged with the
 * property name supplied by CallerMemberName. ProjectManager saves and loads this type with
 * XmlSerializer, so the public read-write properties form the saved XML.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.BufferManagement;

namespace SyraVik.Workshop.Projects
{
    // ReSharper disable once IdentifierTypo
    [Serializable]
    public class ProjectSettings : INotifyPropertyChanged
    {
        private byte _timeInterface;
        private CANInterface[] _canInterfaces;

        public ProjectSettings(){ }

        /// <summary>
        /// The initializers also run for deserialized instances, so Port defaults to 10012 and
        /// TimeController to 252 unless the XML overrides them. TimeInterface starts at 0.
        /// </summary>
        private ushort _port = 10012;
        private byte _timeController = 252;
        public ushort Port
        {
            get => _port;
            set
            {
                if (value == _port) return;
                _port = value;
                OnPropertyChanged();
            }
        }

        public byte TimeInterface
        {
            get => _timeInterface;
            set
            {
                if (value == _timeInterface) return;
                _timeInterface = value;
                OnPropertyChanged();
            }
        }


        public byte TimeController
        {
            get => _timeController;
            set
            {
                if (value == _timeController) return;
                _timeController = value;
                OnPropertyChanged();
            }
        }

        public CANInterface[] CANInterfaces
        {
            // A null backing field reads as a new empty array on each read, so callers can iterate
            // without a null check.
            get => _canInterfaces ?? new CANInterface[0];
            set
            {
                // This compares references, so assigning a different array with equal contents
                // still raises PropertyChanged.
                if (value == _canInterfaces) return;
                _canInterfaces = value;
                OnPropertyChanged();
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
