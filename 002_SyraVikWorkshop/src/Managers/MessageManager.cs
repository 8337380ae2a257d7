/*
 * Tracks which records of the capture file are in use, and for each CAN interface number gathers
 * one entry per distinct message identifier, with a count and the latest interval. A loaded file
 * is first narrowed to a PositionRange chosen in a FileWindow dialog. It is then scanned on a
 * background task that feeds AddUniqueMessage and finally raises MessagesInitialized. Live server
 * records are appended to the file repository one at a time and extend the range, and timestamps
 * are kept by record position.
 */
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Converters;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Repositories;
using SyraVik.Workshop.Units;
using SyraVik.Workshop.Windows;
using CommonInfrastructure.Common.Core.Units;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace SyraVik.Workshop.Managers
{
    public class MessageManager
    {
        private readonly Project _project;
        
        /// <summary>
        /// Starts with one repository per configured CAN interface. An interface number that first
        /// appears in a message gets its repository on demand.
        /// </summary>
        public IDictionary<byte, UniqueMessageRepository> Repositories { get; }
        
        public IDictionary<int, long> PositionDateTimeMessages { get; }

        public IntRange PositionRange { get; private set; }

        public event Action MessagesInitialized;

        public MessageManager(Project project)
        {
            _project = project;
            Repositories = new Dictionary<byte,UniqueMessageRepository>(0);
            PositionDateTimeMessages = new Dictionary<int, long>();     
            foreach (var canInterface in _project.CanInterfaceManager.Repository.Get())
                Repositories.Add(canInterface.Number, new UniqueMessageRepository());
            InitializeEvents();
        }

        /// <summary>
        /// The first message with a given IdNative on a CAN number is stored as a new entry. Each
        /// later one increments Count, sets Interval to the BinTime difference from the stored
        /// message divided by 10000, and replaces the stored message. For example, BinTime 50000
        /// followed by 80000 gives Interval 3.
        /// </summary>
        public void AddUniqueMessage(stLogMsgPage message)
        {
            if (!Repositories.ContainsKey((byte)message.CAN))
                Repositories.Add((byte)message.CAN, new UniqueMessageRepository());

            var mes = new Units.Message(message);
            if (Repositories[(byte)message.CAN].ContainsByKey(message.IdNative))
            {
                mes = Repositories[(byte)message.CAN].GetByKey(message.IdNative);
                mes.Count++;
                mes.Interval = Math.Abs(message.BinTime - mes.ProtocolMessage.BinTime)/10000;
                mes.ProtocolMessage = message;
            }
            else
                Repositories[(byte)message.CAN].Add(mes);
        }

        public void RemoveAllUniqueMessage()
        {
            foreach (var repository in Repositories)
                repository.Value.RemoveAll();
        }

        #region Initialize and Events
        private void InitializeEvents()
        {
            _project.FileManager.Created += FileManagerOnCreated;
            _project.FileManager.Loaded += FileManagerOnLoaded;
            _project.MessageConverter.FoundedDateTimeMessage += MessageConverterOnFoundedDateTimeMessage;
            _project.Server.Received += ServerOnReceived;
        }

        /// <summary>
        /// PositionRange.End is inclusive, so the final read is End - position + 1 records long.
        /// With Start 0 and End 0x17FFF, the reads are 0x10000 records and then 0x8000.
        /// </summary>
        private void InitializeMessages()
        {
            _project.Progress.Set(PositionRange.Start, PositionRange.End, PositionRange.Start);
            for (var position = PositionRange.Start; position <= PositionRange.End;)
                {
                    var readLength = position + 0x10000 < PositionRange.End 
                        ? 0x10000 
                        : PositionRange.End - position + 1;
                    var bytes = _project.FileManager.Repository.GetRange(position, readLength);
                    for (var i = 0; i < bytes.Length; i+=0x10)
                    {
                        var mes = _project.MessageConverter.ConvertPackageToMessage(bytes, i, position + (i >> 4));
                        if (mes.Len > 8)
                            continue;
                        AddUniqueMessage(mes);
                    }
                    position += readLength;
                    _project.Progress.ChangeValue(position - 1);
                }
            _project.Progress.Reset();

            // Raised on the worker task once every record in the range has been visited.
            MessagesInitialized?.Invoke();
        }
        #endregion

        #region Events Handlers
        /// <summary>
        /// A cancelled dialog leaves the range, timestamps and unique messages unchanged. Index
        /// mode takes the range as given, and time mode maps the start and end times to record
        /// positions. Any other method covers the whole file, so a 160-byte stream gives records 0
        /// to 9.
        /// </summary>
        private void FileManagerOnLoaded()
        {
            using (var fileWindow = new FileWindow(_project))
            {
                if (fileWindow.ShowDialog() != DialogResult.OK) return;
                switch (fileWindow.Result.Method)
                {
                    case Enums.EFileProcessingMethod.Index:
                        PositionRange = ((FileDialogs.IndexRangeFileProcessingMethod) fileWindow.Result).Range;
                        break;
                    case Enums.EFileProcessingMethod.Time:
                        Range<DateTime> dtRange = ((FileDialogs.TimeRangeFileProcessingMethod)fileWindow.Result).Range;
                        PositionRange = new IntRange(
                            _project.DateTimeAnalyzer.SearchMessageByDateTimeFromFile(_project.FileManager.Repository.Stream, dtRange.Start),
                            _project.DateTimeAnalyzer.SearchMessageByDateTimeFromFile(_project.FileManager.Repository.Stream, dtRange.End));
                        break;
                    default:
                        PositionRange = new IntRange(0, (int)((_project.FileManager.Repository.Stream.Length - 16) >> 4));
                        break;
                }
            }
            // The old timestamps and unique messages are cleared before the background scan, so
            // its results describe only the new range.
            PositionDateTimeMessages.Clear();
            RemoveAllUniqueMessage();
            Task.Factory.StartNew(InitializeMessages);
        }

        /// <summary>
        /// A new capture file starts empty: no range, timestamps or unique messages yet.
        /// </summary>
        private void FileManagerOnCreated()
        {
            PositionRange = null;
            PositionDateTimeMessages.Clear();
            RemoveAllUniqueMessage();
        }

        private void MessageConverterOnFoundedDateTimeMessage(int position, long binaryDateTime)
        {
            PositionDateTimeMessages.Add(position, binaryDateTime);
        }

        /// <summary>
        /// Live records with Len above 8 are neither stored nor counted. The range always starts at
        /// 0 and ends at the newly added record.
        /// </summary>
        private void ServerOnReceived(byte[] obj)
        {
            var mes = MessageConverter.ConvertPackageToMessage(ref obj, 0);
            if (mes.Len > 8) return;
            
            var binDateTime = _project.MessageConverter.ConvertTimeMessageToBinaryDateTime(mes.ST_TIME);

            var position = _project.FileManager.Repository.Add(obj);

            // Add returns the record index. A zero timestamp is not stored.
            if (binDateTime != 0) PositionDateTimeMessages.Add(position, binDateTime);

            PositionRange = new IntRange(0, position);
            
            AddUniqueMessage(mes);
        }
        #endregion
    }
}
