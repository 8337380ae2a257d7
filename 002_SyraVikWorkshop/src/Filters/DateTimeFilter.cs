/*
 * Keeps messages whose timestamp lies between an optional start bound and an optional end bound,
 * both inclusive. The timestamp is not read from the message itself. Applicable asks the project's
 * DateTimeAnalyzer for the time that belongs to the record position, so the filter needs a real
 * position and a Project before it can accept anything.
 */
using SyraVik.Workshop.Analyzers;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Projects;
using System;
using System.Xml.Serialization;

namespace SyraVik.Workshop.Filters
{
    public class DateTimeFilter : Filter
    {
        /// <summary>
        /// A bound is compared only when its flag is set. An unset bound keeps DateTime's default
        /// value.
        /// </summary>
        private DateTime _startDateTime;
        private DateTime _endDateTime;
        private bool _enabledStartDateTime;
        private bool _enabledEndDateTime;
        
        public bool EnabledEndDateTime
        {
            get => _enabledEndDateTime;
            set
            {
                if (_enabledEndDateTime == value) return;
                _enabledEndDateTime = value;
                OnPropertyChanged();
            }
        }

        public bool EnabledStartDateTime
        {
            get => _enabledStartDateTime;
            set
            {
                if (_enabledStartDateTime == value) return;
                _enabledStartDateTime = value;
                OnPropertyChanged();
            }
        }

        public DateTime EndDateTime
        {
            get => _endDateTime;
            set
            {
                if (_endDateTime == value) return;
                _endDateTime = value;
                OnPropertyChanged();
            }
        }

        public DateTime StartDateTime
        {
            get => _startDateTime;
            set
            {
                if (_startDateTime == value) return;
                _startDateTime = value;
                OnPropertyChanged();
            }
        }
        
        /// <summary>
        /// For XmlSerializer; FilterManager.Load hands the loaded filter its project.
        /// </summary>
        public DateTimeFilter() => Type = EFilterType.DateTime;

        public DateTimeFilter(Project project) : base(project)
        {
            Type = EFilterType.DateTime;
        }

        public DateTimeFilter(Filter filter, DateTimeAnalyzer dateTimeAnalyzer) : base(filter)
        {
            Type = EFilterType.DateTime;
        }

        /// <summary>
        /// With no position (the default -1) no time can be looked up, so the message is rejected,
        /// not accepted. The analyzer's result is used as ticks for a DateTime. For example, with
        /// the start set to 10:00 and the end disabled, a record at 09:59 fails and a record at
        /// 10:00 passes.
        /// </summary>
        public override bool Applicable(stLogMsgPage message, int position = -1)
        {
            if (!base.Applicable(message)) return false;
            if (position == -1) return false;

            var dt = new DateTime(Project.DateTimeAnalyzer.SearchDateTimeForMessage(position));
            return
                (!_enabledStartDateTime || dt >= _startDateTime) &&
                (!_enabledEndDateTime || dt <= _endDateTime);
        }
    }
}
