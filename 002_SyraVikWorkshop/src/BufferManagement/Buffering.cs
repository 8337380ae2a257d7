/*
 * Gives typed views of one 16-byte record: an info word at offset 0, an id word at 4 and eight
 * data bytes at 8. stLogMsgTime reads the raw words and their bit fields. stA0_gps and stA1_gps
 * lay position and motion fields over the same data bytes and unpack one byte from id bits 13-20.
 */
using System.Runtime.InteropServices;

namespace SyraVik.Workshop.BufferManagement
{
    [StructLayout(LayoutKind.Explicit, Size = size)]
    public unsafe struct stLogMsgTime
    {
        public const int size = 16;

        public const uint idt_Alarm = 131072u;
        public const uint idm_Alarm = 4294836224u;

        [FieldOffset(0)]
        public uint info;

        [FieldOffset(4)]
        public uint id;

        [FieldOffset(8)]
        public fixed byte data[8];
        [FieldOffset(8)]
        public ulong Data;

        public int info_dlc
        {
            get
            {
                // After a 28-bit shift only four bits of info remain, so the 0x1F mask yields
                // 0..15.
                return (int)(info >> 28) & 0x1F;
            }
        }
        public int info_time
        {
            get
            {
                return (int)(info >> 18) & 1023;
            }
        }
        public int id_layer_mesw => (int)((id >> 13) & 0xFFFF);
        public byte id_can_snnd => (byte)(id >> 5);
        /// <summary>
        /// The shift amount is size, which is 16, so CAN is info bits 16-17, range 0..3.
        /// </summary>
        public uint CAN => (info >> size) & 3u;
    }

    [StructLayout(LayoutKind.Explicit, Size = 16)]
    public unsafe struct stA0_gps
    {
        [FieldOffset(0)]
        private uint info;

        [FieldOffset(4)]
        private uint id;

        [FieldOffset(8)]
        private fixed byte data[8];

        [FieldOffset(8)]
        public float Lat;

        [FieldOffset(12)]
        public float Lon;

        /// <summary>
        /// Bits 13-20 of id, split below: 0xA7 gives NS true, EW false, Quality 2 and Satellites 7.
        /// </summary>
        public byte PosQualSat => (byte)((id >> 13) & 0xFF);
        public bool NS => 0 < (PosQualSat & 128);
        public bool EW => 0 < (PosQualSat & 64);
        public int Quality => (PosQualSat & 48) >> 4;
        public int Satellites => PosQualSat & 15;
    }

    [StructLayout(LayoutKind.Explicit, Size = 16)]
    public unsafe struct stA1_gps
    {
        [FieldOffset(0)]
        private uint info;

        [FieldOffset(4)]
        private uint id;

        [FieldOffset(8)]
        private fixed byte data[8];

        [FieldOffset(8)]
        public ushort Vector;

        [FieldOffset(10)]
        public ushort Speed;

        [FieldOffset(12)]
        public short Altitude;

        public byte HDOP => (byte)((id >> 13) & 0xFF);
    }
}
