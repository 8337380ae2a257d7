/*
 * Stores fixed 16-byte records back to back in a stream, addressed by record index: index i starts
 * at byte i × 16. Add appends one record and returns its index, and Get and GetRange read records
 * back by index. These three lock on the stream so that their seek-then-write or seek-then-read
 * steps do not interleave.
 */
using System;
using System.IO;

namespace SyraVik.Workshop.Repositories
{
    public class FileRepository : IDisposable
    {
        #region Properties

        public Stream Stream { get; }

        #endregion
        #region Constructors

        public FileRepository(Stream stream) => Stream = stream;

        #endregion
        #region Methods

        public int Add(byte[] entity)
        {
            lock (Stream)
            {
                // The index is taken from the length before writing: a 48-byte stream gives index
                // 3, and the record is written from byte 48.
                var position = (int) (Stream.Length >> 4);

                Stream.Position = Stream.Length;
                Stream.Write(entity, 0, entity.Length);

                return position;
            }
        }

        public void AddRange(byte[] entities)
        {
            Stream.Position = Stream.Length;
            Stream.Write(entities, 0, entities.Length);
        }

        /// <summary>
        /// Truncates the stream to zero, so the next Add returns index 0.
        /// </summary>
        public void Clear() => Stream.SetLength(0);

        public byte[] Get(int position)
        {
            lock (Stream)
            {
                var buffer = new byte[16];

                Stream.Position = position << 4;

                return Get(ref buffer);
            }
        }

        public byte[] GetRange(int position, int count)
        {
            lock (Stream)
            {
                // count records need count × 16 bytes: count 4 reads 64 bytes starting at position
                // × 16.
                var buffer = new byte[count << 4];

                Stream.Position = position << 4;

                return Get(ref buffer);
            }
        }

        private byte[] Get(ref byte[] buffer)
        {
            Stream.Read(buffer,0,buffer.Length);
            return buffer;
        }

        public void Dispose()
        {
            Stream?.Dispose();
        }

        #endregion
    }
}
