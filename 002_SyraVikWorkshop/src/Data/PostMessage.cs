/*
 * Repeatedly hands the current Message to Timing subscribers from a System.Threading.Timer, which
 * calls back on thread-pool threads rather than the UI thread.
 */
using System;
using System.Threading;

namespace SyraVik.Workshop.Data
{
    public class PostMessage : IDisposable
    {
        #region Variables and properties
        private Timer _timer;
        public BufferManagement.stLogMsgPage Message { get; set; }
        #endregion

        #region Events
        public event Action<BufferManagement.stLogMsgPage> Timing;
        #endregion
        #region Constructors

        #endregion
        #region Methods

        #region public

        public void Start(ulong period)
        {
            // The first tick fires at once; a period of 0 makes the timer fire only that once.
            _timer = new Timer(Ellapse, null, TimeSpan.Zero, TimeSpan.FromMilliseconds(period));
        }

        public void Stop()
        {
            if (_timer != null)
            {
                _timer.Dispose();
                // Nulling the field makes a second Stop a no-op.
                _timer = null;
            }
        }
        #endregion

        #region private
        private void Ellapse(Object obj)
        {

            Timing?.Invoke(Message);
        }
        public void Dispose()
        {
            _timer?.Dispose();
        }
        #endregion

        #endregion

    }
}
