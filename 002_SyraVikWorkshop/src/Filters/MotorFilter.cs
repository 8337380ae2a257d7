/*
 * Passes log messages whose id_layer_mes is 4 to 7, optionally narrowed by source node and by a
 * command byte, after the base CAN check. Accessible counts the filter as usable when it is
 * enabled or either narrowing check is on.
 */
using System;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Filters
{
    [Serializable]
    public class MotorFilter : Filter
    {
        private bool _enabledSourceNnd;
        private bool _enabledCommand;
        private byte _sourceNnd;
        /// <summary>
        /// Expected low byte of id_layer_mesw when EnabledCommand is set.
        /// </summary>
        private byte _command;

        #region Public members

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

        public bool EnabledCommand
        {
            get { return _enabledCommand; }
            set
            {
                if (_enabledCommand == value)
                    return;
                _enabledCommand = value;
                OnPropertyChanged();
            }
        }

        public byte SourceNnd
        {
            get { return _sourceNnd; }
            set
            {
                if (_sourceNnd == value)
                    return;
                _sourceNnd = value;
                OnPropertyChanged();
            }
        }

        public byte Command
        {
            get { return _command; }
            set
            {
                if (_command == value)
                    return;
                _command = value;
                OnPropertyChanged();
            }
        }
        #endregion

        public override bool Accessible()
        {
            // Enabled off with either check on still counts, as in GeneralFilter.
            return base.Accessible() || EnabledSourceNnd || EnabledCommand;
        }

        /// <summary>
        /// For XmlSerializer; FilterManager.Load hands the loaded filter its project.
        /// </summary>
        public MotorFilter() => Type = EFilterType.Motor;

        public MotorFilter(Project project) : base(project)
        {
            Type = EFilterType.Motor;
        }

        /// <summary>
        /// Conversion during a type change; the source-node and command settings start cleared.
        /// </summary>
        public MotorFilter(Filter filter) : base(filter)
        {
            Type = EFilterType.Motor;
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
            if ((message.id_layer_mes != 0b100) && (message.id_layer_mes != 0b101) &&
                (message.id_layer_mes != 0b110) &&
                (message.id_layer_mes != 0b111))
            {
                // Values 0b100 through 0b111, that is 4 to 7, pass; 3 or 8 are rejected here.
                return false;
            }

            // When this check is on, the message's source node must equal SourceNnd exactly;
            // unlike InfoFilter, broadcasts get no exception.
            if (EnabledSourceNnd)
                if (message.id_can_snnd != SourceNnd)
                    return false;
            // Побитовое И преобразуем результат в байт, это и будет id_layer_mesw
            // Сравниваем этот результат с искомым, если не соответствует, возвращаем false;
            if (EnabledCommand)
            {
                // The mask keeps only the low 8 bits, so Convert.ToByte cannot overflow: an
                // id_layer_mesw of 0x0312 yields 0x12, which must equal Command.
                if (Convert.ToByte(message.id_layer_mesw & 0xFF) != Command)
                {
                    return false;
                }
            }


            // Reached only when every enabled check matched.
            return true;
        }
    }
}
