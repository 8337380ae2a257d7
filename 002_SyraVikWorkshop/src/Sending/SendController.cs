/*
 * Schedules outgoing messages from the project's send repository and hands each one to the server
 * when it falls due. Repository events keep a dictionary of messages grouped by the start time
 * they had when added, and a Windows Forms timer started at initialization checks that dictionary
 * on each tick. An enabled, due message is sent and its Count is decremented, and it is then
 * either rescheduled Period milliseconds later or disabled at zero.
 */
using System;
using System.Collections.Generic;
using System.Linq;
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
        /// Keyed by the DateTime a message had when it was added; messages that share a start time
        /// share one list.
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

        public void Initialize(Project project)
        {
            // Runs once per instance; later calls return at once and keep the first project.
            if (_isInitialized)
                return;

            _project = project;
            _sendMessagesDictionary = new Dictionary<DateTime, List<SendMessage>>();
            // Interval is left at the Windows Forms default of 100 ms, so due messages go out
            // within about one tick of their time.
            _timerQueue = new Timer();

            Manager = _project.SendMessageManager;

            InitializeEvents();
            _timerQueue.Start();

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
        /// While the server runs, sends every enabled message that is due by now.
        /// </summary>
        private void TimerQueueOnTick(object sender, EventArgs e)
        {
            // Nothing is sent or rescheduled while the server is not Started, so due messages wait
            // for a tick after it starts.
            if (_project.Server.State != Enums.EServerState.Started) return;

            var now = DateTime.Now;
            // Groups are picked by their key, which is their start time, and flattened; ToList
            // takes the set once, before the loop changes the messages.
            var queue = _sendMessagesDictionary.Where(x => x.Key <= now).SelectMany(x => x.Value).ToList();

            foreach (var message in queue)
            {
                // The key only says that the group's start time has passed, so each message's own
                // DateTime is checked to skip repeats that are not yet due again.
                if (!message.Enabled || message.DateTime > now) continue;

                _project.Server.AddSend(message);

                // Count is decremented on each send; at zero the message is disabled. A repeating
                // message is due again Period milliseconds after this send, but its dictionary key
                // stays the same.
                message.Count--;

                // With Count 3 and Period 500, the message is sent when due, then about 500 ms
                // after each send, three sends in all, and is then disabled.
                if (message.Count != 0)
                    message.DateTime = now.AddMilliseconds(message.Period);
                else
                    message.Enabled = false;
            }
        }

        private void RepositoryOnAdded(SendMessage obj)
        {
            // Appends to the list for the message's DateTime and creates that list the first time
            // the time is seen.
            if (_sendMessagesDictionary.ContainsKey(obj.DateTime))
                _sendMessagesDictionary[obj.DateTime].Add(obj);
            else
                _sendMessagesDictionary.Add(obj.DateTime, new List<SendMessage> {obj});
        }

        private void RepositoryOnAddedRange(IEnumerable<SendMessage> obj)
        {
            foreach (var message in obj)
                RepositoryOnAdded(message);

            // Restarts the timer only when it is stopped; the single-message Add path leaves the
            // timer as it is.
            if (!_timerQueue.Enabled)
                _timerQueue.Start();
        }

        private void RepositoryOnRemoved(SendMessage obj)
        {
            // Looks the message up by its current DateTime; a key that is missing is ignored.
            if (_sendMessagesDictionary.ContainsKey(obj.DateTime))
                _sendMessagesDictionary[obj.DateTime].Remove(obj);
        }

        private void RepositoryOnRemovedAll() => _sendMessagesDictionary.Clear();

        #endregion
    }
}
