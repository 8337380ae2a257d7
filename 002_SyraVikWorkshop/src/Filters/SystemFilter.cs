using System;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Filters
{
    /// <summary>
    /// Matches messages of the SYS layer, optionally by source node and by the first data byte as
    /// message type.
    /// </summary>
    [Serializable]
    public sealed class SystemFilter : Filter
    {
        private bool _enabledMessageType;
        private bool _enabledSourceNnd;
        private byte _messageType;
        private byte _sourceNnd;
        public bool EnabledMessageType
        {
            get { return _enabledMessageType; }
            set
            {
                // если новое значение совпадает с текущим, то выходим из метода
                if (_enabledMessageType == value) return;
                _enabledMessageType = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledSourceNnd
        {
            get { return _enabledSourceNnd; }
            set
            {
                // если новое значение совпадает с текущим, то выходим из метода
                if (_enabledSourceNnd == value)
                    return;
                _enabledSourceNnd = value;
                OnPropertyChanged();
            }
        }

        public byte MessageType
        {
            get { return _messageType; }
            set
            {
                if (_messageType == value) return;
                _messageType = value;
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

        /// <summary>
        /// For XmlSerializer; FilterManager.Load hands the loaded filter its project.
        /// </summary>
        public SystemFilter() => Type = EFilterType.System;

        public SystemFilter(Project project): base(project)
        {
            Type = EFilterType.System;
        }

        public SystemFilter(Filter filter): base(filter)
        {
            Type = EFilterType.System;
        }

        public override bool Applicable(BufferManagement.stLogMsgPage message, int position = -1)
        {
            // Проверяем базовые условия
            if (!base.Applicable(message))
                return false;

            // The layer is the one the log shows: the id's highest set bit is bit 14 (SYS).
            if (message.SyraVikLogicLayer != BufferManagement.enSyraVikLogicLayer.SYS)
                return false;

            if (EnabledSourceNnd)
                if (message.id_can_snnd != SourceNnd)
                    return false;

            // The message type is taken from data byte 0, so a message with no data cannot meet
            // this criterion in a predictable way.
            if (EnabledMessageType)
                if (message.GetData(0) != MessageType)
                    return false;
            return true;
        }

        /// <summary>
        /// Same OR rule as the motor filter: enabled, or either criterion checked.
        /// </summary>
        public override bool Accessible()
        {
            return base.Accessible() || EnabledMessageType || EnabledSourceNnd;
        }
    }
}
