/*
 * Holds a project's connection port, two time-synchronisation switches with their periods, and an
 * array of CAN interface settings. It raises PropertyChanged when a property is replaced with a
 * different value. Clone makes a copy through the copy constructor, which clones each CAN
 * interface element, so the copy's array and entries are separate from the source's.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.BufferManagement;

namespace SyraVik.Workshop.Settings
{
    [Serializable]
    public class ProjectSettings : INotifyPropertyChanged, ICloneable
    {
        /// <summary>
        /// Null until assigned; the getter hides the null by returning a new empty array.
        /// </summary>
        CanInterface[] _canInterfaces;
        bool _enabledTimeController;
        bool _enabledTimeInterface;
        ushort _port;
        byte _timeController;
        byte _timeInterface;

        public ProjectSettings()
        {
        }

        public ProjectSettings(ProjectSettings settings)
        {
            Port = settings.Port;
            EnabledTimeController = settings.EnabledTimeController;
            EnabledTimeInterface = settings.EnabledTimeInterface;
            TimeInterface = settings.TimeInterface;
            TimeController = settings.TimeController;
            // The source is read through its getter, so a source with no interfaces yields a new
            // empty array here, and the copy then holds a non-null array of length zero. For a
            // source with three interfaces, a three-element array is made and each slot gets its
            // own clone.
            CanInterfaces = new CanInterface[settings.CanInterfaces.Length];
            for (var i = 0; i < CanInterfaces.Length; i++)
                CanInterfaces[i] = (CanInterface) settings.CanInterfaces[i].Clone();
        }

        /// <summary>
        ///     Коллекция настроек CAN-интерфейсов в проекте
        /// </summary>
        public CanInterface[] CanInterfaces
        {
            // The empty array is created fresh on each read and never stored. Two reads of an
            // unset instance therefore return different objects, and assigning one back raises
            // PropertyChanged as a change from null.
            get => _canInterfaces ?? new CanInterface[0];
            set
            {
                // Only array references are compared, so editing an element in place raises
                // nothing.
                if (value == _canInterfaces) return;
                _canInterfaces = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Значение разрешения синхронизации времени с ПК контроллера
        /// </summary>
        public bool EnabledTimeController
        {
            get => _enabledTimeController;
            set
            {
                if (_enabledTimeController == value) return;
                _enabledTimeController = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Значение разрешения синхронизации времени с ПК интерфейсного адаптера
        /// </summary>
        public bool EnabledTimeInterface
        {
            get => _enabledTimeInterface;
            set
            {
                if (_enabledTimeInterface == value) return;
                _enabledTimeInterface = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Значение порта в соединении
        /// </summary>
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

        /// <summary>
        ///     Период синхронизации времени с ПК контроллера
        /// </summary>
        public byte TimeController
        {
            get => _timeController;
            set
            {
                // The periods are bytes, so they hold 0 to 255, with no further check here.
                if (value == _timeController) return;
                _timeController = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        ///     Период синхронизации времени с ПК интерфейсного адаптера
        /// </summary>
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

        #region Implementation of INotifyPropertyChanged

        public event PropertyChangedEventHandler PropertyChanged;

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion

        #region Implementation of ICloneable

        public object Clone()
        {
            return new ProjectSettings(this);
        }

        #endregion
    }
}
