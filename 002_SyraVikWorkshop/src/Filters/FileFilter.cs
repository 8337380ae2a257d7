/*
 * Accepts file-transfer messages, those with id_layer_mes from 32 to 0x3F. It can further require
 * a source node, a target node, and a message type taken from the first data byte. Each criterion
 * pairs an Enabled flag with a byte value, and its setter notifies only on an actual change.
 * Accessible tells the log builders whether any criterion here or in the base filter is on, and
 * Applicable tests one message.
 */
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Projects;
using System;
using System.Xml.Serialization;

namespace SyraVik.Workshop.Filters
{
    [Serializable]
    public class FileFilter : Filter
    {
        private bool _enabledMessageType;
        private bool _enabledSourceNND;
        private bool _enabledTargetNND;

        private byte _messageType;
        private byte _sourceNND;
        private byte _targetNND;

        public bool EnabledMessageType
        {
            get => _enabledMessageType;
            set
            {
                if (_enabledMessageType == value) return;
                _enabledMessageType = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledSourceNnd
        {
            get => _enabledSourceNND;
            set
            {
                if (_enabledSourceNND == value) return;
                _enabledSourceNND = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledTargetNnd
        {
            get => _enabledTargetNND;
            set
            {
                if (_enabledTargetNND == value) return;
                _enabledTargetNND = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// The value the first data byte must have when EnabledMessageType is set.
        /// </summary>
        public byte MessageType
        {
            get => _messageType;
            set
            {
                if (_messageType == value) return;
                _messageType = value;
                OnPropertyChanged();
            }
        }

        public byte SourceNnd
        {
            get => _sourceNND;
            set
            {
                if (_sourceNND == value) return;
                _sourceNND = value;
                OnPropertyChanged();
            }
        }

        public byte TargetNnd
        {
            get => _targetNND;
            set
            {
                if (_targetNND == value) return;
                _targetNND = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Any one of the three flags is enough for this filter to take part in building the log.
        /// </summary>
        public override bool Accessible()
        {
            return base.Accessible() || EnabledMessageType || EnabledSourceNnd || EnabledTargetNnd;
        }

        /// <summary>
        /// For XmlSerializer; FilterManager.Load hands the loaded filter its project.
        /// </summary>
        public FileFilter() => Type = EFilterType.File;

        public FileFilter(Project project) : base(project)
        {
            Type = EFilterType.File;
        }

        public FileFilter(Filter filter) : base(filter)
        {
            Type = EFilterType.File;
        }

        /// <summary>
        /// The layer range is inclusive at both ends: 32 (0x20) and 63 (0x3F) pass, and 64 does
        /// not. MessageType is compared with the byte returned by GetData(0). With the flag off,
        /// that byte is never read, because the flag test comes first.
        /// </summary>
        public override bool Applicable(stLogMsgPage message, int position = -1)
        {
            return
                //Фильтр
                    base.Applicable(message) &&
                // File Transfer
                    message.id_layer_mes >= 32 && message.id_layer_mes <= 0x3F &&
                // Source
                    (!EnabledSourceNnd || message.id_can_snnd == SourceNnd) &&
                // Target
                    (!EnabledTargetNnd || message.id_can_tnnd == TargetNnd) &&
                // Message Type
                    (!EnabledMessageType || message.GetData(0) == MessageType);
        }
    }
}
