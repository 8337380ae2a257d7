/*
 * Per-channel view state for one CAN interface: keeps display settings, the interface and its
 * channel number, and copies that channel's unique messages from the shared MessageManager into
 * ListMessages. It turns the manager's log-loaded, start and stop events and any interface
 * property change into its own Update, StartTimer and StopTimer events for a view to handle.
 */
using System;
using System.Collections.Generic;
using SyraVik.Workshop.Analyzers;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Settings;
using SyraVik.Workshop.Units;

namespace SyraVik.Workshop.InterfaceStats
{
    public class InterfaceStats
    {
        private MessageManager _messageManager;

        public CANStatsSettings Settings { get; }
        public CANInterface CANInterface { get; }
        public byte NumberCAN { get; }

        public Dictionary<uint, UniqueMessage> ListMessages { get; private set; }

        public InterfaceStats(MessageManager messageManager, CANInterface canInterface, byte numberCAN)
        {
            _messageManager = messageManager;
            CANInterface = canInterface;
            NumberCAN = numberCAN;
            // Each instance starts with its own default display settings.
            Settings = new CANStatsSettings();

            Init();
            InitEvents();
        }

        public event Action Update;
        public event Action StartTimer;
        public event Action StopTimer;

        public string[] GetMessageString(UniqueMessage message)
        {
            // Formatting is left to the manager's converter, which receives this instance along
            // with the message.
            return  _messageManager.Converter.ConvertMessageToCANStatsStrings(this, message);
        }
        public void GetListMessages()
        {
            lock (_messageManager.UniqueMessagesSyncContex)
            {
                // UniqueMessages is indexed by channel number; if the manager has no entry for
                // this channel, e.g. NumberCAN 2 with two channels, the list is left unchanged.
                if (_messageManager.UniqueMessages.Length <= NumberCAN)
                    return;

                // Existing ids are overwritten and new ones added under the manager's lock; ids no
                // longer in the source are never removed here.
                foreach (var msg in _messageManager.UniqueMessages[NumberCAN])
                {
                    if (ListMessages.ContainsKey(msg.Key))
                    {
                        ListMessages[msg.Key] = msg.Value;
                    }
                    else
                    {
                        ListMessages.Add(msg.Key, msg.Value);
                    }
                }
            }
        }

        public void OnUpdate()
        {
            Update?.Invoke();
        }


        public void OnStartTimer()
        {
            StartTimer?.Invoke();
        }

        public void OnStopTimer()
        {
            StopTimer?.Invoke();
        }
        private void Init()
        {
            ListMessages = new Dictionary<uint,UniqueMessage>();
        }

        private void InitEvents()
        {
            _messageManager.LogFileLoaded += OnUpdate;
            _messageManager.StartLogUpdate += OnStartTimer;
            _messageManager.StopLogUpdate += OnStopTimer;
            // Any property change on the interface, whatever its name, raises Update.
            CANInterface.PropertyChanged += (e, x) => OnUpdate();
        }
    }
}
