/*
 * Wraps one stLogMsgPage with tracking values. A new instance starts with Count 1 and Interval 0,
 * and Position stays 0 until set.
 */
using SyraVik.Workshop.BufferManagement;

namespace SyraVik.Workshop.Units
{
    public class UniqueMessage
    {
        public UniqueMessage(stLogMsgPage message)
        {
            Message = message;
            Interval = 0;
            Count = 1;
        }

        public int Position { get; set; }

        public long Interval { get; set; }

        public long Count { get; set; }

        public stLogMsgPage Message { get; set; }
    }
}
