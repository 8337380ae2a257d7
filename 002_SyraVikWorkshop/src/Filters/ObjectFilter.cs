/*
 * Passes log messages whose id_layer_mes lies in 16 to 31, after the base CAN check. Up to four
 * optional checks then test the source and target node and the sender and addressee object fields.
 * Unlike the other filters here, Accessible requires the filter to be enabled and at least one of
 * the four checks to be on.
 */
using System;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Filters
{
    [Serializable]
    public class ObjectFilter : Filter
    {
        /// <summary>
        /// Each Enabled switch here gates the comparison of the matching byte value in Applicable;
        /// a value whose switch is off is ignored.
        /// </summary>
        private bool _enabledSourceNnd;
        private bool _enabledSourceObject;
        private bool _enabledTargetNnd;
        private bool _enabledTargetObject;
        private byte _sourceNnd;
        /// <summary>
        /// Compared with the message's data_sender field.
        /// </summary>
        private byte _sourceObject;
        private byte _targetNnd;
        /// <summary>
        /// Compared with the message's data_addressee field.
        /// </summary>
        private byte _targetObject;

        public bool EnabledSourceNnd
        {
            get
            {
                return _enabledSourceNnd;
            }

            set
            {
                // если новое значение совпадает с текущим, то выходим из метода
                if (_enabledSourceNnd == value)
                    return;
                _enabledSourceNnd = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledSourceObject
        {
            get
            {
                return _enabledSourceObject;
            }

            set
            {
                if (_enabledSourceObject == value)
                    return;
                _enabledSourceObject = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledTargetNnd
        {
            get
            {
                return _enabledTargetNnd;
            }

            set
            {
                if (_enabledTargetNnd == value)
                    return;
                _enabledTargetNnd = value;
                OnPropertyChanged();
            }
        }


        public bool EnabledTargetObject
        {
            get
            {
                return _enabledTargetObject;
            }

            set
            {
                if (_enabledTargetObject == value)
                    return;
                _enabledTargetObject = value;
                OnPropertyChanged();
            }
        }

        public byte SourceNnd
        {
            get { return _sourceNnd; }
            set
            {
                if (_sourceNnd == value)  return;
                _sourceNnd = value;
                OnPropertyChanged();
            }
        }

        public byte SourceObject
        {
            get { return _sourceObject; }
            set
            {
                 if (_sourceObject == value)
                    return;
                _sourceObject = value;
                OnPropertyChanged();
            }
        }

        public byte TargetNnd
        {
            get { return _targetNnd; }
            set
            {
                 if (_targetNnd == value)
                    return;
                _targetNnd = value;
                OnPropertyChanged();
            }
        }

        public byte TargetObject
        {
            get { return _targetObject; }
            set
            {
                 if (_targetObject == value)
                    return;
                _targetObject = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// For XmlSerializer; FilterManager.Load hands the loaded filter its project.
        /// </summary>
        public ObjectFilter() => Type = EFilterType.Object;

        public ObjectFilter(Project project): base(project)
        {
            Type = EFilterType.Object;
        }
        /// <summary>
        /// Conversion during a type change; all four checks start switched off, so Accessible
        /// returns false until one is turned on.
        /// </summary>
        public ObjectFilter(Filter filter) : base(filter)
        {
            Type = EFilterType.Object;
        }

        /// <summary>
        /// position is ignored here, and the base check runs with its default.
        /// </summary>
        public override bool Applicable(BufferManagement.stLogMsgPage message, int position = -1)
        {
            
            // Проверяем базовые условия
            if (!base.Applicable(message))
                return false;

            // Если сообщение не соответствует заявленным параметрам, возвращаем false
            if ((message.id_layer_mes < 0b10000) || (0b11111 < message.id_layer_mes) )
            {
                // The range is inclusive: 0b10000 (16) and 0b11111 (31) pass, while 15 and 32 are
                // rejected.
                return false;
            }

            // The four checks are independent and every enabled one must match. With only
            // EnabledTargetNnd on and TargetNnd 3, a message from any source to target node 3
            // passes.
            if (EnabledSourceNnd)
                if (message.id_can_snnd != SourceNnd)
                    return false;
            if (EnabledSourceObject)
                if (message.data_sender != SourceObject)
                    return false;
            // Target node is read from id_can_tnnd, while the source node comes from id_can_snnd.
            if (EnabledTargetNnd)
                if (message.id_can_tnnd != TargetNnd)
                    return false;
            if (EnabledTargetObject)
                if (message.data_addressee != TargetObject)
                    return false;

            // Reached only when every enabled check matched, or when none is enabled.
            return true;
        }

        public override bool Accessible()
        {
            // Example: Enabled on with all four switches off gives false, and Enabled off gives
            // false whatever the switches.
            return base.Accessible() && (EnabledTargetObject || EnabledTargetNnd || EnabledSourceNnd || EnabledSourceObject);
        }
    }
}
