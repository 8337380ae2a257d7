using System;
using System.Runtime.InteropServices;

namespace SyraVik.map.protocols.PS
{
    public partial class UnsafeMessageTableData
    {
        // Pins the buffer on first use, so the pointers that Item returns stay valid; Dispose frees it.
        private GCHandle m_pin;

        unsafe public GPRS_PACKET* Item(int index)
        {
            if (index < 0 || index >= this.maxitems) {
                throw new IndexOutOfRangeException("Index is out of range array!");
            }
            if (!this.m_pin.IsAllocated) this.m_pin = GCHandle.Alloc(this.DataBuff, GCHandleType.Pinned);
            return (GPRS_PACKET*)((byte*)this.m_pin.AddrOfPinnedObject() + index * this.DataOffset);
        }
    }
}
