/*
 * Accepts messages whose id_layer_mes is 2 or 3, and can narrow them further to a given SourceNnd
 * and TargetNnd. Each node value has an Enabled flag beside it, and setters raise a property
 * change only when the value actually changes. Accessible tells the log builders whether any
 * criterion is active.
 */
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Projects;
using System;
using System.Xml.Serialization;

namespace SyraVik.Workshop.Filters
{
    [Serializable]
    public class BootFilter : Filter
    {
        private byte _targetNND;
        private bool _enabledTargetNND;

        private byte _sourceNND;
        private bool _enabledSourceNND;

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

        /// <summary>
        /// The log builders skip this filter unless the base filter or one of the two node flags is
        /// on.
        /// </summary>
        public override bool Accessible()
        {
            return base.Accessible() || EnabledSourceNnd || EnabledTargetNnd;
        }

        /// <summary>
        /// For XmlSerializer; FilterManager.Load hands the loaded filter its project.
        /// </summary>
        public BootFilter() => Type = EFilterType.Boot;

        public BootFilter(Project project) : base(project)
        {
            Type = EFilterType.Boot;
        }

        public BootFilter(Filter filter) : base(filter)
        {
            Type = EFilterType.Boot;
        }

        /// <summary>
        /// Because &amp;&amp; stops at the first false, a layer outside 2..3 fails before the node
        /// checks run. A message with id_layer_mes 1 is rejected even when neither flag is set. A
        /// disabled node check accepts any id_can_snnd or id_can_tnnd.
        /// </summary>
        public override bool Applicable(stLogMsgPage message, int position = -1)
        {
            return
                //Фильтр
                    base.Applicable(message) &&
                // Layer - Boot/Exchange
                    message.id_layer_mes >= 2 &&
                    message.id_layer_mes <= 3 &&
                // Source
                    (!EnabledSourceNnd || message.id_can_snnd == SourceNnd) &&
                // Target
                    (!EnabledTargetNnd || message.id_can_tnnd == TargetNnd) &&
                    true;
        }
    }
}
