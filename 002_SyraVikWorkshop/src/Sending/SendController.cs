using System;
using System.Collections.Generic;
using System.Windows.Forms;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Managers;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Units;

namespace SyraVik.Workshop.Sending
{
    public partial class SendController
    {
        #region Fields

        private bool _isInitialized;

        private Project _project;
        private Timer _timerQueue;

        /// <summary>
        /// Messages are grouped by the exact DateTime they are due; a lookup needs a key that
        /// matches to the tick.
        /// </summary>
        private Dictionary<DateTime, List<SendMessage>> _sendMessagesDictionary;

        #endregion
        #region Properties

        public SendMessageManager Manager { get; private set; }

        #endregion
        #region Constructors

        public SendController(Project project) => Initialize(project);

        #endregion
        #region Methods

        /// <summary>
        /// Runs once; later calls with another project do nothing.
        /// </summary>
        public void Initialize(Project project)
        {
            if (_isInitialized)
                return;

            _project = project;
            _sendMessagesDictionary = new Dictionary<DateTime, List<SendMessage>>();
            _timerQueue = new Timer();

            Manager = new SendMessageManager(_project);

            _isInitialized = true;
        }

        private void InitializeEvents()
        {
            Manager.Repository.Added += RepositoryOnAdded;
            Manager.Repository.AddedRange += RepositoryOnAddedRange;
            Manager.Repository.Edited += RepositoryOnEdited;
            Manager.Repository.Removed += RepositoryOnRemoved;
            Manager.Repository.RemovedAll += RepositoryOnRemovedAll;

            _timerQueue.Tick += TimerQueueOnTick;
        }

        /// <summary>
        /// Looks up the list for DateTime.Now, so only messages whose key equals the current
        /// instant are found.
        /// </summary>
        private void TimerQueueOnTick(object sender, EventArgs e)
        {
            var now = DateTime.Now;
            var queue = _sendMessagesDictionary[now];

            foreach (var message in queue)
            {
                if (!message.Enabled) continue;

                _project.Server.AddSend(message);

                // Count is decremented on each send; at zero the message is disabled. A repeating
                // message gets its DateTime moved by Period milliseconds, but its dictionary key
                // stays the same.
                message.Count--;

                if (message.Count != 0)
                    message.DateTime = message.DateTime.AddMilliseconds(message.Period);
                else
                    message.Enabled = false;
            }
        }

        private void RepositoryOnAdded(SendMessage obj)
        {
            if (_sendMessagesDictionary.ContainsKey(obj.DateTime))
                _sendMessagesDictionary[obj.DateTime].Add(obj);
            else
                _sendMessagesDictionary.Add(obj.DateTime, new List<SendMessage> {obj});
        }

        /// <summary>
        /// The timer is started only by a range add, not by a single Add.
        /// </summary>
        private void RepositoryOnAddedRange(IEnumerable<SendMessage> obj)
        {
            foreach (var message in obj)
                RepositoryOnAdded(message);

            if (!_timerQueue.Enabled)
                _timerQueue.Start();
        }

        private void RepositoryOnRemoved(SendMessage obj)
        {
            if (_sendMessagesDictionary.ContainsKey(obj.DateTime))
                _sendMessagesDictionary[obj.DateTime].Remove(obj);
        }

        private void RepositoryOnRemovedAll() => _sendMessagesDictionary.Clear();

        #endregion
    }
}
