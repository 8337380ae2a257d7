/*
 * Abstract base for log-message filters: it holds the settings every filter shares, raises
 * PropertyChanged when any of them changes, and offers the two checks that subclasses extend.
 * Applicable decides whether one log message passes, here only by CAN interface number, and each
 * subclass calls it before its own tests. Accessible here just reports Enabled. The XmlInclude
 * list lets an XmlSerializer built for Filter write and read the listed derived types.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Filters
{
    [Serializable()]
    [XmlInclude(typeof (System.Drawing.Color))]
    [XmlInclude(typeof (ApplicationFilter))]
    [XmlInclude(typeof(BootFilter))]
    [XmlInclude(typeof(DateTimeFilter))]
    [XmlInclude(typeof(FileFilter))]
    [XmlInclude(typeof(GeneralFilter))]
    [XmlInclude(typeof(MotorFilter))]
    [XmlInclude(typeof(InfoFilter))]
    [XmlInclude(typeof(ObjectFilter))]
    [XmlInclude(typeof(SystemFilter))]
    public abstract class Filter : INotifyPropertyChanged
    {
        private string _label = "Новый фильтр";
        private bool _enabled;
        private bool _useColor;
        private bool _preventDuplicates; // предотвращать дублирование
        private uint _color;

        private bool _enabledCAN; // Разрешение на использование CAN-интерфейса при фильтрации
        private byte _numberCAN; // Номер CAN-интерфейса
        private bool _enabledLabel;
        private EFilterType _type;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Id has no setter, so XmlSerializer neither writes nor restores it. A deserialized filter
        /// gets a fresh Guid from the parameterless constructor, while the copy constructor keeps
        /// the source's Id.
        /// </summary>
        public Guid Id { get; }
        public bool Enabled
        {
            get { return _enabled; }
            set
            {
                // Each setter returns early on an unchanged value so that no PropertyChanged is
                // raised. FilterManager rebuilds its enabled list and raises its events on every
                // Enabled notification, so redundant events would repeat that work.
                if (_enabled == value) return;
                _enabled = value;
                OnPropertyChanged(nameof(Enabled));
            }
        }

        public bool UseColor
        {
            get { return _useColor; }
            set
            {
                if (_useColor == value) return;
                _useColor = value;
                OnPropertyChanged(nameof(UseColor));
            }
        }

        public bool PreventDuplicates
        {
            get { return _preventDuplicates; }
            set
            {
                if (_preventDuplicates == value) return;
                _preventDuplicates = value;
                OnPropertyChanged(nameof(PreventDuplicates));
            }
        }

        public uint Color
        {
            get { return _color; }
            set
            {
                if (_color == value) return;
                _color = value;
                OnPropertyChanged(nameof(Color));
            }
        }


        public bool EnabledCan
        {
            get { return _enabledCAN; }
            set
            {
                if (_enabledCAN == value) return;
                _enabledCAN = value;
                OnPropertyChanged(nameof(EnabledCan));
            }
        }

        /// <summary>
        /// One-based interface number: Applicable compares the message's CAN with NumberCan minus
        /// one.
        /// </summary>
        public byte NumberCan
        {
            get { return _numberCAN; }
            set
            {
                if (_numberCAN == value) return;
                _numberCAN = value;
                OnPropertyChanged(nameof(NumberCan));
            }
        }

        public bool EnabledLabel
        {
            get { return _enabledLabel; }
            set
            {
                if (_enabledLabel == value) return;
                _enabledLabel = value;
                OnPropertyChanged(nameof(EnabledLabel));
            }
        }

        public string Label
        {
            get { return _label; }
            set
            {
                if (_label == value) return;
                _label = value;
                OnPropertyChanged(nameof(Label));
            }
        }

        /// <summary>
        /// Not written to XML, so a filter read from a file has no project until one is assigned.
        /// </summary>
        [XmlIgnore]
        public Project Project { get; internal set; }

        public EFilterType Type
        {
            get { return _type; }
            set
            {
                // FilterManager treats the Type notification as a type change: it unsubscribes
                // from this filter and raises SelectedFilterTypeChanged. Its ChangeTypeFilter
                // builds a replacement instance of the subclass named by Type.
                if (_type == value) return;
                _type = value;
                OnPropertyChanged(nameof(Type));
            }
        }

        /// <summary>
        /// Reached by XmlSerializer through the subclasses' parameterless constructors; Project
        /// stays null and the subclass sets the type.
        /// </summary>
        protected Filter() => Id = Guid.NewGuid();

        protected Filter(Project project)
        {
            // A null project is rejected here, before any field is set.
            Project = project ?? throw new ArgumentNullException(nameof(project));
            Id = Guid.NewGuid();
            _type = EFilterType.Base;
        }

        /// <summary>
        /// Copies every shared setting and the Id, so a type change keeps the filter's identity.
        /// Type is not copied because each subclass constructor sets its own.
        /// </summary>
        protected Filter(Filter filter)
        {
            Project = filter.Project;

            Id = filter.Id;
            _enabled = filter.Enabled;
            _useColor = filter.UseColor;
            _preventDuplicates = filter._preventDuplicates;
            _color = filter._color;
            _enabledCAN = filter._enabledCAN;
            _numberCAN = filter._numberCAN;
            _enabledLabel = filter._enabledLabel;
            _label = filter._label;
        }

        /// <summary>
        /// Example: with EnabledCan set and NumberCan 2, a message on CAN 1 passes and one on CAN 0
        /// is rejected; position is not used here.
        /// </summary>
        public virtual bool Applicable(stLogMsgPage message, int position = -1)
        {
            // Если включен фильтр по Can, то проверяем его
            if ((EnabledCan) && (message.CAN != (NumberCan - 1))) return false;

            return true;
        }

        public virtual bool Accessible()
        {
            // Subclasses widen or narrow this result with their own switches.
            return Enabled;
        }

        /// <summary>
        /// Уведомление об изменении свойства
        /// </summary>
        /// <param name="propertyName"></param>
        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            // With no subscriber, as during construction, nothing is raised.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
