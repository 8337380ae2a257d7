/*
 * Wraps one stLogMsgPage with a position, an interval and a count; a new instance starts with
 * Interval 0 and Count 1.
 */
using SyraVik.Workshop.BufferManagement;

namespace SyraVik.Workshop.Units
{
    public class Message
    {
        public int Position { get; set; }
        
        public long Interval { get; set; }

        public long Count { get; set; }

        public stLogMsgPage ProtocolMessage { get; set; }

        public Message(stLogMsgPage protocolMessage)
        {
            ProtocolMessage = protocolMessage;

            Interval = 0;

            Count = 1;
        }
    }
}
