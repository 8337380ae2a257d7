/*
 * Serializable settings for one periodic message, keyed by a GUID, which also counts how often the
 * message was sent.
 */
using System;

namespace SyraVik.Workshop.Data
{
    [Serializable]
    public class PostMessageViewData
    {
        #region Variables and properties

        public string UserName { get; set; }
        public Guid SystemName { get; }
        public Boolean Shift3 { get; set; }
        public Boolean Gateway { get; set; }
        public uint Identifier { get; set; }
        /// <summary>
        /// Bit 30 of Identifier marks an extended identifier: 0x40000123 gives true, 0x123 gives
        /// false.
        /// </summary>
        public Boolean IsExtended => (((Identifier >> 30) & 0x01) == 0x01);
        public string Data { get; set; }
        public byte NumberCAN { get; set; }
        public ulong Period { get; set; }
        public bool IsWork { get; set; }
        public ulong CountIteration { get; set; }
        #endregion

        #region Events
        public event Action<PostMessageViewData> Worked;
        #endregion
        #region Constructors

        public PostMessageViewData()
        {
            SystemName = Guid.NewGuid();
        }

        /// <summary>
        /// Copies every setting but restarts CountIteration at 0 and gives the copy no Worked
        /// subscribers. The GUID is kept unless newSystemName asks for a fresh one.
        /// </summary>
        public PostMessageViewData(PostMessageViewData viewData, bool newSystemName = false)
        {
            SystemName = newSystemName == false ? viewData.SystemName : Guid.NewGuid();
            UserName = viewData.UserName;
            Shift3 = viewData.Shift3;
            Gateway = viewData.Gateway;
            Identifier = viewData.Identifier;
            Data = viewData.Data;
            NumberCAN = viewData.NumberCAN;
            Period = viewData.Period;
            IsWork = viewData.IsWork;
            CountIteration = 0;
        }
        #endregion
        #region Methods

        #region public
        public void OnWorking(BufferManagement.stLogMsgPage msg)
        {

            // A period of 0 means a one-shot send, so the count is set to 1 and Worked is raised.
            // Periodic sends only increment the count and never raise Worked.
            if (Period == 0)
            {
                CountIteration = 1;
                Worked?.Invoke(this);
            }
            else
                CountIteration++;
        }

        #endregion
        #endregion
    }
}
