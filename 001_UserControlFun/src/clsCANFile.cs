// CANCutter's reader of the 16-byte records of a .can log (the frames of 004's gateway): the CRC-8
// of byte 0 (the table form of 004's CalculateCRC8: polynomial 0x31, not reflected), the ASC line
// and the BLF object of each frame. A record's time is its milliseconds (bits 18-27 of the first
// word) added to the current second, which a time record (DLC nibble 14, Unix seconds in bytes
// 4-7) sets and which moves on one second whenever the milliseconds fall back.
namespace CANcutter {
    using System;
    using System.Globalization;
    using System.Runtime.InteropServices;
    using System.Text;
    using UserControlFun;

    public class clsCANFile {
        const int MIN_SOCK_CAN_PACKET = 16;
        const int DLC_TIME_MESS = 14;

        private static readonly byte[] crc8_table = MakeCRC8Table();

        public DateTime dt_start_log;
        public long[] CRC8_counter = new long[2];
        public long DLCerr_counter = 0;
        private DateTime sec_time;
        private int prev_ms;

        /// <summary>
        /// Writes one object (here a VBLCANMessage, which starts with its header base).
        /// </summary>
        [DllImport("binlog.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern bool BLWriteObject(IntPtr hFile, ref Window1.VBLCANMessage pBase);

        /// <summary>
        /// Starts a pass over a log that begins at start: times count from it and the counters
        /// are cleared.
        /// </summary>
        public void Init(DateTime start) {
            dt_start_log = start;
            sec_time = start;
            prev_ms = 0;
            CRC8_counter[0] = 0; CRC8_counter[1] = 0;
            DLCerr_counter = 0;
        }

        public static byte CalculateCRC8_TAB(ref byte[] arr, int init, int start, int len) {
            byte crc = (byte)init;
            for (int i = start; i < start + len; i++)
                crc = crc8_table[crc ^ arr[i]];
            return crc;
        }

        private static byte[] MakeCRC8Table() {
            byte[] table = new byte[256];
            for (int i = 0; i < 256; i++) {
                int crc = i;
                for (int bit = 0; bit < 8; bit++)
                    crc = ((crc & 0x80) != 0) ? (crc << 1) ^ 0x31 : crc << 1;
                table[i] = (byte)crc;
            }
            return table;
        }

        /// <summary>
        /// ASC body lines ("time channel id Rx d dlc data") of the frames in arr.
        /// </summary>
        public string ByteToStr(byte[] arr) {
            StringBuilder str = new StringBuilder();
            for (int I1 = 0; I1 + MIN_SOCK_CAN_PACKET <= arr.Length; I1 += MIN_SOCK_CAN_PACKET) {
                long ticks;
                int dlc = ReadRecord(arr, I1, out ticks);
                if (dlc < 0) continue;
                uint id = BitConverter.ToUInt32(arr, I1 + 4);
                str.AppendFormat(CultureInfo.InvariantCulture, "{0,11:F6} {1}  {2,-15} Rx   d {3}",
                    ticks / (double)TimeSpan.TicksPerSecond, Channel(arr, I1),
                    (id & 0x1FFFFFFF).ToString("X") + (((id & 0x40000000) != 0) ? "x" : ""), dlc);
                for (int i = 0; i < dlc; i++)
                    str.Append(' ').Append(arr[I1 + 8 + i].ToString("X2"));
                str.Append(Environment.NewLine);
            }
            return str.ToString();
        }

        /// <summary>
        /// Writes the frames in arr to the BLF file of handle as CAN messages.
        /// </summary>
        public void ByteToBLF(byte[] arr, ref IntPtr handle) {
            for (int I1 = 0; I1 + MIN_SOCK_CAN_PACKET <= arr.Length; I1 += MIN_SOCK_CAN_PACKET) {
                long ticks;
                int dlc = ReadRecord(arr, I1, out ticks);
                if (dlc < 0) continue;
                uint id = BitConverter.ToUInt32(arr, I1 + 4);
                Window1.VBLCANMessage msg = new Window1.VBLCANMessage();
                msg.mHeader.mBase.mSignature = 0x4A424F4C; // "LOBJ"
                msg.mHeader.mBase.mHeaderSize = (ushort)Marshal.SizeOf(typeof(Window1.VBLObjectHeader));
                msg.mHeader.mBase.mHeaderVersion = 1;
                msg.mHeader.mBase.mObjectSize = (uint)Marshal.SizeOf(typeof(Window1.VBLCANMessage));
                msg.mHeader.mBase.mObjectType = 1; // BL_OBJ_TYPE_CAN_MESSAGE
                msg.mHeader.mObjectFlags = 2; // BL_OBJ_FLAG_TIME_ONE_NANS
                // binlog reads the time stamp as a 64-bit count of nanoseconds; the struct declares
                // the field double, so the count's bits are put in it unchanged.
                msg.mHeader.mObjectTimeStamp = BitConverter.Int64BitsToDouble(ticks * 100);
                msg.mChannel = (ushort)Channel(arr, I1);
                msg.mDLC = (byte)dlc;
                // CAN_MSG_EXT (bit 31) marks a 29-bit ID.
                msg.mID = (id & 0x1FFFFFFF) | (((id & 0x40000000) != 0) ? 0x80000000 : 0);
                msg.mData = new byte[8];
                Array.Copy(arr, I1 + 8, msg.mData, 0, 8);
                BLWriteObject(handle, ref msg);
            }
        }

        /// <summary>
        /// Checks the record at I1 and moves the clock. Gives its DLC when it is a frame (0-8), with
        /// its time since dt_start_log in ticks; -1 for a bad CRC, a time record or a DLC above 8.
        /// </summary>
        private int ReadRecord(byte[] arr, int I1, out long ticks) {
            ticks = 0;
            if (arr[I1] != CalculateCRC8_TAB(ref arr, 0, I1 + 1, 0x0F)) {
                CRC8_counter[1]++;
                return -1;
            }
            CRC8_counter[0]++;
            uint info = BitConverter.ToUInt32(arr, I1);
            int ms = (int)(info >> 18) & 1023;
            if (ms < prev_ms) sec_time = sec_time.AddSeconds(1);
            prev_ms = ms;
            int dlc = arr[I1 + 3] >> 4;
            if (dlc == DLC_TIME_MESS)
                sec_time = new DateTime(1970, 1, 1).AddSeconds(BitConverter.ToUInt32(arr, I1 + 4));
            if (dlc > 8) {
                DLCerr_counter++;
                return -1;
            }
            ticks = (sec_time - dt_start_log).Ticks + ms * TimeSpan.TicksPerMillisecond;
            return dlc;
        }

        /// <summary>
        /// 1-based channel: bits 16-17 of the first word, plus 4 when bit 31 of the ID word and bit
        /// 15 of the first word are set (Window1's channel index into the Cut settings).
        /// </summary>
        private static int Channel(byte[] arr, int I1) {
            uint info = BitConverter.ToUInt32(arr, I1);
            uint id = BitConverter.ToUInt32(arr, I1 + 4);
            return (int)((info >> 16) & 3) + ((((id >> 31) != 0) && ((info >> 15) & 1) == 1) ? 4 : 0) + 1;
        }
    }
}
