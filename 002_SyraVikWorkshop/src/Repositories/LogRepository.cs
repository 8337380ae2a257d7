/*
 * Stores 32-bit integers as a flat binary stream of four-byte records, so record n sits at byte
 * offset n*4. Writes always append at the current end of the stream, and reads seek to the record
 * offset. Each public operation locks on the stream, so a seek and the read or write after it are
 * not interleaved with another thread's.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace SyraVik.Workshop.Repositories
{
    public class LogRepository : IDisposable
    {
        public Stream Stream { get; }

        public LogRepository(Stream stream) => Stream = stream;

        public void Add(int position)
        {
            lock (Stream)
            {
                Stream.Position = Stream.Length;
                // BitConverter writes the machine's byte order, so the file is read back correctly
                // only on a machine with the same order.
                Stream.Write(BitConverter.GetBytes(position), 0, 4);
            }
        }

        public void AddRange(IEnumerable<int> enumerable)
        {
            lock (Stream)
            {
                var value = enumerable.ToArray();
                var buffer = new byte[value.Length * 4];

                // Seeking to the end makes AddRange append, whatever a previous read left as the
                // position.
                Stream.Position = Stream.Length;

                for (int i = 0, j = 0; i < buffer.Length; i += 4, j++)
                    Array.Copy(BitConverter.GetBytes(value[j]), 0, buffer, i, 4);

                Stream.Write(buffer, 0, buffer.Length);
            }
        }

        public void Clear()
        {
            // Truncating to zero drops every record, and the next Add starts again at offset 0.
            lock (Stream) Stream.SetLength(0);
        }

        public int Get(int position)
        {
            lock (Stream)
            {
                var buffer = new byte[4];
                // The argument is a record index, not a byte offset. For example, index 3 reads
                // bytes 12 to 15.
                Stream.Position = position * 4;

                return BitConverter.ToInt32(Get(buffer), 0);
            }
        }

        public IEnumerable<int> GetRange(int position, int count)
        {
            lock (Stream)
            {
                // count is a number of records, so count 5 reads 20 bytes starting at position*4.
                var buffer = new byte[count * 4];
                Stream.Position = position * 4;

                var range = new int[count];
                buffer = Get(buffer);

                // Each four-byte slice becomes one integer. For example, bytes 8 to 11 of the
                // buffer become range[2].
                for (int i = 0, j = 0; i < count * 4; i += 4, j++)
                {
                    var temp = new byte[4];
                    Array.Copy(buffer, i, temp, 0, 4);

                    range[j] = BitConverter.ToInt32(temp, 0);
                }

                return range;
            }
        }

        private byte[] Get(byte[] buffer)
        {
            Stream.Read(buffer, 0, buffer.Length);

            return buffer;
        }

        public void Dispose() => Stream?.Dispose();
    }
}
