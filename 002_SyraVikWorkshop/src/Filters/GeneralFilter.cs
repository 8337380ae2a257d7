/*
 * Matches log messages by masked comparisons of the message id and of its 64-bit data field, after
 * the base CAN check. Each comparison has its own switch, a template mask and a value. Accessible
 * counts the filter as usable when it is enabled or either comparison is switched on. ToString
 * builds a one-line summary for display.
 */
using System;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Filters
{
    [Serializable]
    public class GeneralFilter : Filter
    {
        private bool _enabledAddress;
        /// <summary>
        /// Mask for the id comparison: only the bits set here are compared.
        /// </summary>
        private uint _templateAddress;
        /// <summary>
        /// Expected id bits; bits outside TemplateAddress are ignored.
        /// </summary>
        private uint _valueAddress;
        private bool _enabledData;
        /// <summary>
        /// 64-bit mask applied to U64_NET_DATA, in the same way TemplateAddress applies to the id.
        /// </summary>
        private ulong _templateData;
        private ulong _valueData;

        #region Public members

        public bool EnabledAddress
        {
            get { return _enabledAddress; }
            set
            {
                if (_enabledAddress == value) return;
                _enabledAddress = value;
                OnPropertyChanged();
            }
        }

        public uint TemplateAddress
        {
            get { return _templateAddress; }
            set
            {
                if (_templateAddress == value) return;
                _templateAddress = value;
                OnPropertyChanged();
            }
        }

        public uint ValueAddress
        {
            get { return _valueAddress; }
            set
            {
                if (_valueAddress == value) return;
                _valueAddress = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledData
        {
            get { return _enabledData; }
            set
            {
                if (_enabledData == value) return;
                _enabledData = value;
                OnPropertyChanged();
            }
        }

        public ulong TemplateData
        {
            get { return _templateData; }
            set
            {
                if (_templateData == value) return;
                _templateData = value;
                OnPropertyChanged();
            }
        }

        public ulong ValueData
        {
            get { return _valueData; }
            set
            {
                if (_valueData == value) return;
                _valueData = value;
                OnPropertyChanged();
            }
        }

        #endregion

        /// <summary>
        /// For XmlSerializer; FilterManager.Load hands the loaded filter its project.
        /// </summary>
        public GeneralFilter() => Type = EFilterType.General;

        public GeneralFilter(Project project) : base(project)
        {
            Type = EFilterType.General;
        }
        /// <summary>
        /// Conversion from another filter during a type change; the address and data settings start
        /// at their defaults.
        /// </summary>
        public GeneralFilter(Filter filter) : base(filter)
        {
            Type = EFilterType.General;
        }

        /// <summary>
        /// Which id is compared depends on whether the message's CAN interface has the SyraVik
        /// protocol switched on.
        /// </summary>
        public override bool Applicable(BufferManagement.stLogMsgPage message, int position = -1)
        {

            // Преобразуем CAN-id в формат SyraVikExt id
            uint id = (Project.CanInterfaceManager.Repository.ContainsByKey((byte)message.CAN) && Project.CanInterfaceManager.Repository.GetByKey((byte)message.CAN).EnabledProtocolSyravik)
                ? message.id_can_id << 3
                : message.IdNative;
            // Проверяем базовые условия
            if (!base.Applicable(message))
                return false;
            // Masked match: with TemplateAddress 0xFF00 and ValueAddress 0x1234, an id of 0x12AB
            // passes and 0x13AB fails; a zero template lets every id pass.
            if ((EnabledAddress) &&
                ((id & TemplateAddress) != (ValueAddress & TemplateAddress))) return false;
            // Same masked rule on the message data: only the bits set in TemplateData must equal
            // those of ValueData.
            if ((EnabledData && ((message.U64_NET_DATA & TemplateData) != (ValueData & TemplateData))))
                return false;
            // Reached only when every enabled comparison matched, or when none is enabled.
            return true;
        }

        public override bool Accessible()
        {
            // Unlike ObjectFilter, a filter with Enabled off still counts when either comparison
            // is switched on.
            return base.Accessible() || EnabledAddress || EnabledData;
        }

        public override string ToString()
        {
            // Parts are appended in this order: label, active state, CAN number when EnabledCan is
            // set, then the duplicates note.
            var info = "";
            info += Label + " ";
            info += Enabled ? "Активный " : "Неактивный ";
            info += EnabledCan ? $"CAN {NumberCan}" : "";
            info += PreventDuplicates ? "Нету дубликатов " : "Есть дубликаты ";
            return info;
        }
    }
}
