/*
 * Passes only log messages with bit 15 of id_layer_mesw set, optionally narrowed to one source
 * node, after the base CAN check. Accessible counts the filter as usable when it is enabled or the
 * source check is on.
 */
using System;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Filters
{
    public class InfoFilter : Filter
    {
        private bool _enabledSourceNnd;
        private byte _sourceNnd;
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

        public override bool Accessible()
        {
            return base.Accessible() || EnabledSourceNnd;
        }

        /// <summary>
        /// For XmlSerializer; FilterManager.Load hands the loaded filter its project.
        /// </summary>
        public InfoFilter() => Type = EFilterType.Info;

        public InfoFilter(Project project): base(project)
        {
            Type = EFilterType.Info;
        }


        /// <summary>
        /// Conversion during a type change; the source-node settings start cleared.
        /// </summary>
        public InfoFilter(Filter filter): base(filter)
        {
            Type = EFilterType.Info;
        }



        public override bool Applicable(BufferManagement.stLogMsgPage message, int position = -1)
        {

            // Проверяем базовые условия
            if (!base.Applicable(message))
                return false;

            // Bit 15 (0x8000) must be set: 0x8012 passes this step and 0x0012 is rejected.
            if ((message.id_layer_mesw & 0x8000) == 0)
                return false;


            // Broadcast messages skip the node check: with SourceNnd 5, a broadcast from node 7
            // still passes but a non-broadcast message from node 7 does not.
            if (EnabledSourceNnd)
                if (message.id_can_snnd != SourceNnd && !message.IsBroadcast)
                    return false;


            return true;
        }
    }
}
