/*
 * Holds GPS packets as raw bytes, one sizeof(GPRS_PACKET) slot each, appended in call order and
 * read back through pointers or as copies. Adds are silently dropped once the capacity given to
 * the constructor is reached. Each add with nonzero coordinates widens a latitude/longitude
 * bounding box, and Clear resets the count and the box. Static helpers decode a packet's BCD time
 * bytes into a UTC DateTime.
 */
using System;

namespace SyraVik.map.protocols.PS
{
    public partial class UnsafeMessageTableData : IDisposable
    {
        public const int textleng = 46;
        private bool disposed = false;

        private int m_count = 0;
        private byte[] DataBuff;

        /// <summary>
        /// 0 stands for an unset bound, so the first nonzero coordinate sets each bound, and Clear
        /// returns them all to 0.
        /// </summary>
        public float latmin;

        public float latmax;

        public float lonmax;

        public float lonmin;

        int maxitems = 4000;

        /// <summary>
        /// Byte stride between packets in DataBuff, so packet n starts at n * DataOffset.
        /// </summary>
        unsafe private int DataOffset = sizeof(GPRS_PACKET);

        public unsafe UnsafeMessageTableData(int maxitems)
        {
            this.maxitems = maxitems;
            DataBuff = new byte[maxitems * sizeof(GPRS_PACKET)];
            this.DataBuff = new byte[this.DataOffset * maxitems];
        }

        ~UnsafeMessageTableData()
        {
            this.Dispose(false);
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);

        }

        /// <summary>
        /// The disposed flag makes repeated calls do nothing. Dropping the buffer reference makes
        /// CountMax return 0 afterwards.
        /// </summary>
        private void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (m_pin.IsAllocated) m_pin.Free();
                if (DataBuff != null) DataBuff = null;
                if (m_count > 0) m_count = 0;
                disposed = true;
            }
        }

        /// <summary>
        /// Zeroes every byte as well as the count and bounds, so fields AddItem does not take, such
        /// as Altitude, read 0 after a Clear.
        /// </summary>
        public void Clear()
        {
            m_count = 0;

            for (int i = 0; i < DataBuff.Length; i++) DataBuff[i] = 0;

            this.latmin = 0;
            this.latmax = 0;
            this.lonmax = 0;
            this.lonmin = 0;
        }

        public int CountMax()
        {
            if (DataBuff == null) return 0;
            return maxitems;
        }

        public int count()
        {
            return m_count;
        }



        // #! USE ONLY GRPS Pack 32 bytes
        unsafe public void AddItem(
            byte sb,
            byte UTC0,
            byte UTC1,
            byte UTC2,
            byte UTC3,
            byte UTC4,
            byte UTC5,
            byte PosQualSat,
            float Latitude,
            float Longitude,
            byte HDOP,
            byte Speed,
            byte Vector,
            uint data_add,
            byte idData,
            byte mess,
            UInt16 idCash,
            uint data)
        {
            // When the table is full the packet is dropped without error. The count is raised
            // first, so the new packet goes into slot m_count - 1, which is the old count.
            if (m_count < maxitems)
            {
                m_count++;
                GPRS_PACKET* pPacket = this.Item(m_count - 1);

                (*pPacket).sb = sb;
                (*pPacket).UTC0 = UTC0;
                (*pPacket).UTC1 = UTC1;
                (*pPacket).UTC2 = UTC2;
                (*pPacket).UTC3 = UTC3;
                (*pPacket).UTC4 = UTC4;
                (*pPacket).UTC5 = UTC5;
                (*pPacket).PosQualSat = PosQualSat;
                (*pPacket).Latitude = Latitude;
                (*pPacket).Longitude = Longitude;
                (*pPacket).HDOP = HDOP;
                (*pPacket).Speed = Speed;
                (*pPacket).Vector = Vector;
                (*pPacket).data_add = data_add;
                (*pPacket).idData = idData;
                (*pPacket).mess = mess;
                (*pPacket).idCash = idCash;
                (*pPacket).data = data;

                // Packets with a zero coordinate are stored but leave the bounds alone. For
                // example, latitudes 55.7 then 55.6 give latmin 55.6 and latmax 55.7.
                if((Latitude != 0) && (Longitude != 0)) {
                    if (this.latmin == 0.0) this.latmin = Latitude; else if (this.latmin > Latitude) this.latmin = Latitude;
                    if (this.latmax == 0.0) this.latmax = Latitude; else if (this.latmax < Latitude) this.latmax = Latitude;
                    if (this.lonmin == 0.0) this.lonmin = Longitude; else if (this.lonmin > Longitude) this.lonmin = Longitude;
                    if (this.lonmax == 0.0) this.lonmax = Longitude; else if (this.lonmax < Longitude) this.lonmax = Longitude;
                }
            }
        }

        /// <summary>
        /// Uses the same capacity and bounds rules as AddItem, but copies the whole struct,
        /// Altitude and SatUse included.
        /// </summary>
        unsafe public void AddItemPacket(GPRS_PACKET packet)
        {
            if (m_count < maxitems)
            {
                m_count++;
                *(this.Item(m_count - 1)) = packet;

                if ((packet.Latitude != 0) && (packet.Longitude != 0))
                {
                    if (this.latmin == 0.0) this.latmin = packet.Latitude; else if (this.latmin > packet.Latitude) this.latmin = packet.Latitude;
                    if (this.latmax == 0.0) this.latmax = packet.Latitude; else if (this.latmax < packet.Latitude) this.latmax = packet.Latitude;
                    if (this.lonmin == 0.0) this.lonmin = packet.Longitude; else if (this.lonmin > packet.Longitude) this.lonmin = packet.Longitude;
                    if (this.lonmax == 0.0) this.lonmax = packet.Longitude; else if (this.lonmax < packet.Longitude) this.lonmax = packet.Longitude;
                }
            }
        }

        /// <summary>
        /// Pins the buffer element where the packet starts and returns a copy, so later changes to
        /// the buffer do not alter the returned value.
        /// </summary>
        unsafe public GPRS_PACKET Message(int index)
        {
            if ((index * this.DataOffset) > this.DataBuff.Length) {
                throw new Exception("Index is out of range array!");
            }

            fixed(byte* pData = &this.DataBuff[index * this.DataOffset])
            {
                return *(GPRS_PACKET*)(pData);
            }
        }

        unsafe public static DateTime GetUTC(GPRS_PACKET* item)
        {
            return UnsafeMessageTableData.GetUTCFromBytes(
                (*item).UTC0,
                (*item).UTC1,
                (*item).UTC2,
                (*item).UTC3,
                (*item).UTC4,
                (*item).UTC5);
        }

        /// <summary>
        /// The year is 2000 plus the decoded UTC2. A value the DateTime constructor rejects, such
        /// as month byte 0x13 (13), is rethrown with the six bytes in hex in the message and the
        /// original exception as inner.
        /// </summary>
        private static DateTime GetUTCFromBytes(byte UTC0, byte UTC1, byte UTC2, byte UTC3, byte UTC4, byte UTC5)
        {
            DateTime dt;
            try { dt = new DateTime(2000 + UnsafeMessageTableData.BcdToInt(UTC2), UnsafeMessageTableData.BcdToInt(UTC1), UnsafeMessageTableData.BcdToInt(UTC0), UnsafeMessageTableData.BcdToInt(UTC3), UnsafeMessageTableData.BcdToInt(UTC4), UnsafeMessageTableData.BcdToInt(UTC5), DateTimeKind.Utc); }
            catch (Exception ex)
            {
                string buffer = UTC0.ToString("X2") + " " + UTC1.ToString("X2") + " " + UTC2.ToString("X2") + " " + UTC3.ToString("X2") + " " + UTC4.ToString("X2") + " " + UTC5.ToString("X2");
                dt = DateTime.Now.ToUniversalTime();
                throw new Exception("\nGetUTCFromBytes<" + ex.GetType().Name + ">: " + ex.Message + "\nBuffer 0-5:" + buffer, ex);
            }
            return dt;
        }

        private static int BcdToInt(byte bcd)
        {
            // The high nibble gives the tens and the low nibble the units, so 0x45 gives 4 * 10 +
            // 5 = 45. Nibbles above 9 are not rejected, so 0x1A gives 20.
            return (((bcd >> 4) & 0x0F) * 10) + (bcd & 0x0F);
        }

    }
}
