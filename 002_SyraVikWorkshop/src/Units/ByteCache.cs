/*
 * Collects incoming byte buffers into one fixed 1024-byte array and reads them back as 16-byte
 * records by index. Add appends at the current Count. The Count setter advances EndIndex once per
 * assignment. When the array is exactly full, it raises Filled with the array itself (not a copy)
 * and moves StartIndex up to EndIndex.
 */
using System;

namespace SyraVik.Workshop.Units
{
    public class ByteCache
    {
        private readonly byte[] _cache;
        private int _count;

        public int StartIndex { get; private set; }

        public int EndIndex { get; private set; }

        public int Count
        {
            get => _count;
            set
            {
                _count = value;
                
                if (_count == _cache.Length)
                {
                    Filled?.Invoke(_cache);

                    EndIndex += 1;
                    StartIndex = EndIndex;
                }
                else
                    EndIndex += 1;
            }
        }

        public event Action<byte[]> Filled;

        public byte[] this[int index]
        {
            get
            {
                var result = new byte[16];
                // Record indexes are relative to StartIndex: with StartIndex 0, index 5 reads
                // bytes 80 to 95.
                Array.Copy(_cache, (index - StartIndex) * 16, result, 0, 16);
                return result;
            }
        }

        public ByteCache()
        {
            _cache = new byte[1024];
            StartIndex = 0;
            EndIndex = 0;
        }

        public void Add(byte[] buffer)
        {
            // CopyTo throws if the buffer does not fit in the space left after Count.
            buffer.CopyTo(_cache, Count);
            Count += buffer.Length;
        }
    }
}
