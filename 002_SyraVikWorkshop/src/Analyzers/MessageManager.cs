/*
 * Collects CAN messages, from a loaded log file or live from the server, into per-channel tables
 * of unique message identifiers. After a successful file load, InitMessages runs on a pool thread.
 * It parses the file in 16-byte packages, shifts each message time by the analyzer's offset and
 * passes each message to AddUniqueMessage. Live packets go through ServerOnReceived, which first
 * writes them to the file and records their positions. Both paths change _uniqueMessages under one
 * lock. Server start and resume raise StartLogUpdate, and pause and stop raise StopLogUpdate.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Converters;
using SyraVik.Workshop.Files;
using SyraVik.Workshop.Servers;
using SyraVik.Workshop.Units;

namespace SyraVik.Workshop.Analyzers
{
    public class MessageManager
    {
        #region VARIABLES

        private Server _server;
        private FileManager _fileManager;
        private MessageConverter _converter;
        private DateTimeAnalyzer _analyzer;
        private Progress _progress;
        private object _uniqueMessagesSyncContext;
        /// <summary>
        /// Indexed by CAN channel number, with each slot keyed by IdNative. A slot for a channel no
        /// message has used yet stays null.
        /// </summary>
        private Dictionary<uint, UniqueMessage>[] _uniqueMessages;

        #endregion

        #region PROPERTIES

        public Dictionary<uint, UniqueMessage>[] UniqueMessages => _uniqueMessages;
        /// <summary>
        /// Exposes the lock object so that code reading UniqueMessages can take the same lock that
        /// AddUniqueMessage holds.
        /// </summary>
        public object UniqueMessagesSyncContex => _uniqueMessagesSyncContext;

        public FileManager FileManager => _fileManager;

        public MessageConverter Converter => _converter;

        #endregion

        #region EVENTS

        public event Action LogFileLoaded;
        public event Action StartLogUpdate;
        public event Action StopLogUpdate;

        #endregion

        #region METHODS

        #region PUBLIC

        public MessageManager(Server server, FileManager fileManager, MessageConverter converter,
            DateTimeAnalyzer analyzer,Progress progress)
        {
            _server = server;
            _fileManager = fileManager;
            _converter = converter;
            _analyzer = analyzer;
            _progress = progress;
            // Init must run before InitEvents, because the handlers use the array and the lock
            // that Init creates.
            Init();
            InitEvents();
        }

        /// <summary>
        /// Keeps one entry per channel and identifier. A new identifier is stored with its first
        /// message. A repeat increments Count, sets Interval from the time gap to the stored
        /// message, then replaces that message. Example: a stored BinTime of 1,000,000 and a new
        /// BinTime of 1,250,000 give an Interval of 25.
        /// </summary>
        public void AddUniqueMessage(stLogMsgPage message)
        {
            lock (_uniqueMessagesSyncContext)
            {

                if (_uniqueMessages.Length <= message.CAN)
                {
                    // Grows the array only as far as this channel needs. For example, channel 3 on
                    // an empty array gives length 4, with slots 0 to 2 left null.
                    Array.Resize(ref _uniqueMessages, (int)message.CAN + 1);
                }

                if (_uniqueMessages[message.CAN] == null) _uniqueMessages[message.CAN] = new Dictionary<uint, UniqueMessage>();

                if (_uniqueMessages[message.CAN].ContainsKey(message.IdNative))
                {
                    var um = _uniqueMessages[message.CAN][message.IdNative];
                    um.Count++;
                    // Math.Abs keeps the gap non-negative when the new message is older than the
                    // stored one.
                    um.Interval = Math.Abs(message.BinTime - um.Message.BinTime)/ 10000;
                    um.Message = message;
                }
                else _uniqueMessages[message.CAN].Add(message.IdNative, new UniqueMessage(message));
            }
        }

        #endregion

        #region PRIVATE

        private void Init()
        {
            _uniqueMessages = new Dictionary<uint, UniqueMessage>[0];
            _uniqueMessagesSyncContext = new object();
        }

        private void InitEvents()
        {
            _fileManager.Loaded += FileManagerOnLoaded;
            _server.Started += ServerOnStarted;
            _server.Stopped += ServerOnStopped;
            _server.Paused += ServerOnPaused;
            _server.Resumed += ServerOnResumed;
            _server.Received += ServerOnReceived;
            _converter.FoundTimeMessage += ConverterOnFoundTimeMessage;
        }

        private void InitMessages()
        {
            _progress.Reset();
            _progress.Change(0, _fileManager.CountPositionMessages, 0);
            int idx = 0;
            for (int i = 0; i < _fileManager.CountPositionMessages; i += 65536)
            {
                // Reads from the file position of message i, taking either 65536 bytes or, when
                // less remains, the bytes up to one past the last recorded message position.
                byte[] data = _fileManager.Read(_fileManager.PositionMessageList[i], _fileManager.PositionMessageList[i] + 65536 <= _fileManager.PositionMessageList[_fileManager.CountPositionMessages - 1] + 1 ? 65536 : _fileManager.PositionMessageList[_fileManager.CountPositionMessages - 1] + 1 - _fileManager.PositionMessageList[i]);
                
                for (int j = 0; j < data.Length; j += 16)
                {
                    var message = _converter.ConvertPackageToMessage(data, j, idx);
                    // A length above 8 ends loading at once, so CheckPositionTimeMessage, the
                    // progress reset and LogFileLoaded are then skipped.
                    if(message.Len > 8)
                        return;
                    // Adds the offset found for this message index before grouping, so intervals
                    // compare the adjusted times.
                    message.BinTime += _analyzer.SearchDateTimeForMessage(idx);
                    AddUniqueMessage(message);
                    idx++;
                }

                _progress.Value = i + 65536 <= _fileManager.CountPositionMessages
                    ? i + 65536
                    : _fileManager.PositionMessageList[_fileManager.CountPositionMessages - 1] - _fileManager.PositionMessageList[i];
            }

            _fileManager.CheckPositionTimeMessage();
            _progress.Reset();
            LogFileLoaded?.Invoke();
        }

        #endregion

        #region EVENT_HANDLERS

        /// <summary>
        /// Parsing runs on a thread-pool task so that whoever raised Loaded is not blocked. A
        /// failed load does nothing.
        /// </summary>
        private void FileManagerOnLoaded(bool success)
        {
            if (success)
                Task.Run(() => InitMessages());
        }

        private void ConverterOnFoundTimeMessage(int index)
        {
            _fileManager.AddPositionTimeMessage(index);
        }

        private void ServerOnPaused()
        {
            StopLogUpdate?.Invoke();
        }

        private void ServerOnStopped()
        {
            StopLogUpdate?.Invoke();
        }

        private void ServerOnStarted()
        {
            StartLogUpdate?.Invoke();
        }

        /// <summary>
        /// Drops messages with Len above 8 before anything is written. Otherwise it appends the raw
        /// bytes to the file and records their position. It also marks that position as a time
        /// message when the decoded time is non-zero, then adds the message to the unique tables.
        /// </summary>
        private void ServerOnReceived(byte[] buffer)
        {
            var message = _converter.ConvertPackageToMessage(buffer, 0);
            if (message.Len > 8)
                return;
            int posTemp = _fileManager.Write(buffer);
            _fileManager.AddPositionMessage(posTemp);
            if (_converter.ConvertPackageToDateTime(message.ST_TIME) != 0)
                _fileManager.AddPositionTimeMessage(posTemp);
            AddUniqueMessage(message);
        }

        private void ServerOnResumed()
        {
            StartLogUpdate?.Invoke();
        }

        #endregion

        #endregion
    }
}
