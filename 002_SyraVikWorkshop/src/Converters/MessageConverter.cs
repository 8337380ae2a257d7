using System;
using System.Linq;
using SyraVik.Workshop.Analyzers;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Settings;
using SyraVik.Workshop.Units;

namespace SyraVik.Workshop.Converters
{
    /// <summary>
    /// Decodes the project's 16-byte log records (stLogMsgPage), finds the time messages among them
    /// and builds the 16-byte frames that are sent.
    /// </summary>
    /// <remarks>
    /// A time message is the one SyraVik sends to set the clocks: message code 0x4000 with data
    /// byte 0 = 0xFF (to all), then seconds, minutes, hours, day of week, day, month and year - 2000,
    /// each in BCD. It counts when it comes from the project's time controller and on its time
    /// interface, where these are enabled.
    /// </remarks>
    public class MessageConverter
    {
        private readonly Project _project;

        /// <summary>
        /// Time of the last time message met by ConvertPackageToMessage; stamps the records after it.
        /// </summary>
        private long _lastBinaryDateTime;

        /// <summary>
        /// Record position and binary date-time (ticks) of each time message met while converting.
        /// </summary>
        public event Action<int, long> FoundedDateTimeMessage;

        public MessageConverter(Project project) => _project = project;

        public static stLogMsgPage ConvertPackageToMessage(ref byte[] bytes, int offset)
        {
            return new stLogMsgPage
            {
                U64_NET_HEAD = BitConverter.ToUInt64(bytes, offset),
                U64_NET_DATA = BitConverter.ToUInt64(bytes, offset + 8)
            };
        }

        /// <summary>
        /// Converts the record at offset and stamps it with the time of the last time message; a
        /// time message raises FoundedDateTimeMessage with its position.
        /// </summary>
        public stLogMsgPage ConvertPackageToMessage(byte[] bytes, int offset, int position)
        {
            var message = ConvertPackageToMessage(ref bytes, offset);
            var binaryDateTime = ConvertTimeMessageToBinaryDateTime(message.ST_TIME);

            if (binaryDateTime != 0)
            {
                _lastBinaryDateTime = binaryDateTime;
                FoundedDateTimeMessage?.Invoke(position, binaryDateTime);
            }

            message.BinTime = _lastBinaryDateTime;
            return message;
        }

        /// <returns>The ticks of the time message at offset, or 0 when it is not a time message.</returns>
        public long ConvertPackageToBinaryDateTime(byte[] bytes, int offset = 0) =>
            ConvertTimeMessageToBinaryDateTime(ConvertPackageToMessage(ref bytes, offset).ST_TIME);

        /// <returns>The ticks of the time message, or 0 when it is not one or its date is not valid.</returns>
        public long ConvertTimeMessageToBinaryDateTime(stLogMsgTime message)
        {
            var settings = _project.Settings;

            if (message.info_dlc != 8
                || ((message.id << 3) & stLogMsgTime.idm_Alarm) != stLogMsgTime.idt_Alarm
                || (byte) message.Data != 0xFF
                || settings.EnabledTimeController && message.id_can_snnd != settings.TimeController
                || settings.EnabledTimeInterface && message.CAN != settings.TimeInterface)
                return 0;

            int Bcd(int index)
            {
                var value = (byte) (message.Data >> (index << 3));
                return (value >> 4) * 10 + (value & 0xF);
            }

            try
            {
                return new DateTime(2000 + Bcd(7), Bcd(6), Bcd(5), Bcd(3), Bcd(2), Bcd(1)).Ticks;
            }
            catch (ArgumentOutOfRangeException)
            {
                return 0;
            }
        }

        /// <summary>
        /// Frame of the gateway: byte 0 CRC-8 over bytes 1-15, 2 CAN port, 3 DLC in the high nibble,
        /// 4-7 id (bit 30 for an extended id), 8-15 data, the first byte the highest of Data.
        /// </summary>
        public byte[] ConvertSendingMessageToByteArray(SendMessage message)
        {
            var frame = new byte[16];

            frame[2] = (byte) (message.NumberCan & 3);
            frame[3] = 8 << 4;
            BitConverter.GetBytes(message.Id > 0x7FF ? message.Id | 0x40000000 : message.Id).CopyTo(frame, 4);

            for (var i = 0; i < 8; i++)
                frame[8 + i] = (byte) (message.Data >> ((7 - i) << 3));

            frame[0] = Crc8(frame, 1, 15);
            return frame;
        }

        /// <summary>
        /// The record at position as the texts of the log columns, each at its column's index.
        /// </summary>
        public string[] ConvertMessageToArrayStringsForLogListView(int position)
        {
            var bytes = _project.FileManager.Repository.Get(position);
            var message = ConvertPackageToMessage(ref bytes, 0);
            var columns = SettingsManager.Settings.LogSettings.ControlGridColumnsCustomized;
            var result = new string[columns.Length];
            var time = _project.DateTimeAnalyzer.SearchDateTimeForMessage(position);

            foreach (var column in columns)
            {
                switch (column.Name)
                {
                    case "Number":
                        result[column.Index] = position.ToString();
                        break;
                    case "Identifier":
                        result[column.Index] = message.IdNative.ToString("X8");
                        break;
                    case "NumberCan":
                        result[column.Index] = (message.CAN + 1).ToString();
                        break;
                    case "Decode":
                        result[column.Index] = Decode(_project.CanInterfaceManager.Repository.Get().FirstOrDefault(x => x.Number == message.CAN), message);
                        break;
                    case "Data":
                        result[column.Index] = DataToString(message);
                        break;
                    case "Cycle":
                        result[column.Index] = message.ST_TIME.info_time.ToString();
                        break;
                    case "LocalTime":
                        result[column.Index] = TimeToString(time);
                        break;
                    case "Delta":
                        result[column.Index] = position == 0 || time == 0
                            ? ""
                            : ((time - _project.DateTimeAnalyzer.SearchDateTimeForMessage(position - 1)) / TimeSpan.TicksPerMillisecond).ToString();
                        break;
                    case "Info":
                        result[column.Index] = Info(message);
                        break;
                    case "Label":
                        result[column.Index] = _project.FilterManager.Repository.GetEnabled()
                            .FirstOrDefault(x => x.EnabledLabel && x.Applicable(message, position))?.Label ?? "";
                        break;
                    default:
                        result[column.Index] = "";
                        break;
                }
            }

            return result;
        }

        /// <summary>
        /// The unique message as the texts of the columns of the interface tables, in their order.
        /// </summary>
        public static string[] ConvertUniqueMessageToArrayStringsForUniqueMessagesCanInterfaceDataGridView(CanInterface canInterface, Message message, DateTimeAnalyzer dateTimeAnalyzer)
        {
            var columns = SettingsManager.Settings.UniqueMessagesCanInterfacesSettings.ControlGridColumnsCustomized;
            var result = new string[columns.Length];
            var protocolMessage = message.ProtocolMessage;

            for (var i = 0; i < columns.Length; i++)
            {
                switch (columns[i].Name)
                {
                    case "Identifier":
                        result[i] = protocolMessage.IdNative.ToString("X8");
                        break;
                    case "Data":
                        result[i] = DataToString(protocolMessage);
                        break;
                    case "LocalTime":
                        result[i] = TimeToString(protocolMessage.BinTime != 0 ? protocolMessage.BinTime : dateTimeAnalyzer.SearchDateTimeForMessage(message.Position));
                        break;
                    case "Count":
                        result[i] = message.Count.ToString();
                        break;
                    case "Period":
                        result[i] = message.Interval.ToString();
                        break;
                    case "Decode":
                        result[i] = Decode(canInterface, protocolMessage);
                        break;
                    case "Info":
                        result[i] = Info(protocolMessage);
                        break;
                    default:
                        result[i] = "";
                        break;
                }
            }

            return result;
        }

        private static string DataToString(stLogMsgPage message)
        {
            var length = Math.Min((int) message.Len, 8);
            var data = new string[length];

            for (var i = 0; i < length; i++)
                data[i] = message.GetData(i).ToString("X2");

            return string.Join(" ", data);
        }

        /// <summary>
        /// The SyraVik layer of the message, when the interface decodes the SyraVik protocol.
        /// </summary>
        private static string Decode(CanInterface canInterface, stLogMsgPage message) =>
            canInterface != null && canInterface.EnabledProtocolSyravik ? message.SyraVikLogicLayer.ToString() : "";

        private static string Info(stLogMsgPage message) =>
            $"{(message.IsExtended ? "EXT" : "STD")} {(message.IsBroadcast ? "BRC" : "P2P")}";

        private static string TimeToString(long binaryDateTime) =>
            binaryDateTime == 0 ? "" : new DateTime(binaryDateTime).ToString("dd.MM.yyyy HH:mm:ss");

        /// <summary>
        /// CRC-8 of the gateway frames: polynomial 0x31, initial 0, most significant bit first.
        /// </summary>
        private static byte Crc8(byte[] bytes, int offset, int count)
        {
            byte crc = 0;

            for (var i = offset; i < offset + count; i++)
            {
                crc ^= bytes[i];
                for (var bit = 0; bit < 8; bit++)
                    crc = (byte) ((crc & 0x80) != 0 ? (crc << 1) ^ 0x31 : crc << 1);
            }

            return crc;
        }
    }
}
