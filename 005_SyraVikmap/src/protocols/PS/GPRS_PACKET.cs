/*
 * Fixes the byte layout of one GPS packet as it is stored back to back in UnsafeMessageTableData's
 * byte buffer and read through pointers. Each field is therefore pinned to an explicit byte offset
 * instead of one the compiler chooses.
 */
using System;
using System.Runtime.InteropServices;

namespace SyraVik.map.protocols.PS
{
    // User Packet structure
    [StructLayout(LayoutKind.Explicit, Size = 0x20)]
    public struct GPRS_PACKET
    {
        [FieldOffset(0x00)] public Byte sb;
        /// <summary>
        /// UTC0 to UTC5 hold BCD day, month, two-digit year, hour, minute and second, decoded in
        /// that order by GetUTCFromBytes.
        /// </summary>
        [FieldOffset(0x01)] public Byte UTC0;
        [FieldOffset(0x02)] public Byte UTC1;
        [FieldOffset(0x03)] public Byte UTC2;
        [FieldOffset(0x04)] public Byte UTC3;
        [FieldOffset(0x05)] public Byte UTC4;
        [FieldOffset(0x06)] public Byte UTC5;
        [FieldOffset(0x07)] public Byte PosQualSat;
        [FieldOffset(0x08)] public float Latitude;
        [FieldOffset(0x0C)] public float Longitude;
        [FieldOffset(0x10)] public Byte HDOP;
        [FieldOffset(0x11)] public Byte Speed;
        [FieldOffset(0x12)] public Byte Vector;
        [FieldOffset(0x13)] public UInt16 Altitude;
        [FieldOffset(0x15)] public UInt16 SatUse;
        [FieldOffset(0x16)] public uint data_add;
        [FieldOffset(0x1A)] public byte idData;
        [FieldOffset(0x1B)] public byte mess;
        /// <summary>
        /// idCash takes 0x1C-0x1D, and data runs past the declared 32-byte size.
        /// </summary>
        [FieldOffset(0x1C)] public UInt16 idCash;
        [FieldOffset(0x1E)] public uint data;
    };
}
