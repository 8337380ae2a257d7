/*
 * Accepts log messages whose id_layer_mes is 1, and can narrow them further to one SourceNnd and
 * to one Command byte. Each criterion pairs an Enabled flag with a byte value. Every setter raises
 * a property change only when the value really changes. Applicable combines the base filter's
 * verdict with these checks, and Accessible reports whether the base filter or either flag is
 * switched on.
 */
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Projects;
using System;
using System.Xml.Serialization;

namespace SyraVik.Workshop.Filters
{
    [Serializable]
    public class ApplicationFilter : Filter
    {
        private bool _enabledSourceNnd;
        private bool _enabledCommand;
        
        private byte _sourceNnd;
        private byte _command;
        public bool EnabledSourceNnd
        {
            get { return _enabledSourceNnd; }
            set
            {
                if (_enabledSourceNnd == value) return;
                _enabledSourceNnd = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledCommand
        {
            get { return _enabledCommand; }
            set
            {
                if (_enabledCommand == value) return;
                _enabledCommand = value;
                OnPropertyChanged();
            }
        }

        public byte SourceNnd
        {
            get { return _sourceNnd; }
            set
            {
                if (_sourceNnd == value) return;
                _sourceNnd = value;
                OnPropertyChanged();
            }
        }

        public byte Command
        {
            get { return _command; }
            set
            {
                if (_command == value) return;
                _command = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// True when the filter has an active criterion of its own or one from the base class. Log
        /// and LogTest skip any filter for which this is false, before they call Applicable.
        /// </summary>
        public override bool Accessible()
        {
            return base.Accessible() || EnabledSourceNnd || EnabledCommand;
        }

        /// <summary>
        /// For XmlSerializer; FilterManager.Load hands the loaded filter its project.
        /// </summary>
        public ApplicationFilter() => Type = EFilterType.Application;

        public ApplicationFilter(Project project) : base(project)
        {
            Type = EFilterType.Application;
        }

        public ApplicationFilter(Filter filter) : base(filter)
        {
            Type = EFilterType.Application;
        }

        /// <summary>
        /// A disabled criterion lets every message through. Command is compared only with the low
        /// byte of id_layer_mesw, so 0x1234 is masked to 0x34 and must equal Command. The base
        /// check is given only the message, not the position.
        /// </summary>
        public override bool Applicable(stLogMsgPage message, int position = -1)
        {
            return  
                    // Фильтр
                    base.Applicable(message) &&
                    // Тип сообщения
                    ((message.id_layer_mes == 1)) &&
                    // id отправителя
                    (!EnabledSourceNnd || (message.id_can_snnd == SourceNnd)) &&
                    // id сообщения
                    (!EnabledCommand || Convert.ToByte(message.id_layer_mesw & 0xFF) == Command) &&
                    true;
        }
    }
}
