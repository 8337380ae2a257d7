/*
 * Holds the editable settings of one periodically sent message and raises PropertyChanged so bound
 * views refresh. Enabled and Period are also pushed straight into a Windows Forms timer: Enabled
 * starts or stops it, and Period sets its interval. The timer is created in the constructor, and
 * only those two setters touch it.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using SyraVik.Workshop.Annotations;

namespace SyraVik.Workshop.Units
{
    public class SendMessage : INotifyPropertyChanged
    {
        /// <summary>
        /// This is a Windows Forms timer, so it ticks on the UI thread.
        /// </summary>
        private Timer _timer;
        private int _count;
        private ulong _data;
        private bool _enabled;
        private bool _gateway;
        private uint _id;
        private byte _numberCan;
        private int _period;
        private byte[] _message;

        public int Count
        {
            get => _count;
            set
            {
                // Each notifying setter returns early when the value is unchanged, so repeated
                // assignments raise no PropertyChanged.
                if (_count == value) return;
                _count = value;
                OnPropertyChanged();
            }
        }

        public ulong Data
        {
            get => _data;
            set
            {
                if (_data == value) return;
                _data = value;
                OnPropertyChanged();
            }
        }

        public DateTime DateTime { get; set; }

        public bool Enabled
        {
            get => _enabled;
            set
            {
                if (_enabled == value) return;
                _enabled = value;
                // Switching the flag starts or stops the timer immediately.
                _timer.Enabled = _enabled;
                OnPropertyChanged();
            }
        }

        public bool GateWay
        {
            get => _gateway;
            set
            {
                if (_gateway == value) return;
                _gateway = value;
                OnPropertyChanged();
            }
        }

        public uint Id
        {
            get => _id;
            set
            {
                if (_id == value) return;
                _id = value;
                OnPropertyChanged();
            }
        }

        public byte NumberCan
        {
            get => _numberCan;
            set
            {
                if (_numberCan == value) return;
                _numberCan = value;
                OnPropertyChanged();
            }
        }

        public int Period
        {
            get => _period;
            set
            {
                if (_period == value) return;
                _period = value;
                // The timer interval is in milliseconds and must be positive, so a zero or
                // negative Period throws here. On a new instance, assigning 0 hits the guard above
                // and leaves the timer at its default interval.
                _timer.Interval = _period;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Excluded from XML serialization, so the 16-byte payload is neither saved nor restored
        /// with the other settings.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public byte[] Message { get => _message; set => _message = value; }

        public event PropertyChangedEventHandler PropertyChanged;

        public SendMessage()
        {
            // The timer must exist before any Enabled or Period setter runs, including setters run
            // while deserializing.
            _message = new byte[16];
            _timer = new Timer();
        }

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            // CallerMemberName supplies the calling property's name, so the setters call this
            // without arguments.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
