/*
 * Finds timestamps in a stream of fixed 16-byte message records and maps message indexes to times.
 * Each file scan sets stream.Position itself and then reads 16-byte records. It passes each record
 * to the project's MessageConverter and treats a zero result as a record with no timestamp. A
 * found record is returned as its record index, computed as (Position - 16) / 16 after the read.
 * SearchDateTimeForMessage instead looks up the MessageManager's PositionDateTimeMessages map.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Analyzers
{
    public class DateTimeAnalyzer
    {
        private readonly Project _project;

        public DateTimeAnalyzer(Project project)
        {
            _project = project;
        }
        /// <returns>Time DateTime</returns>
        public long SearchDateTimeForMessage(int indexMessage)
        {
            // An empty map yields 0 rather than a time.
            if (_project.MessageManager.PositionDateTimeMessages.Count == 0) return 0;
            var index = -1;
            // The early break assumes the keys enumerate in ascending order. With keys 0, 50 and
            // 120 and indexMessage 70, index ends at 50.
            foreach (var position in _project.MessageManager.PositionDateTimeMessages.Keys)
                if (position <= indexMessage)
                    index = position;
                else
                    break;
            // When every key is greater than indexMessage, the result is the first key's value
            // minus 10000000.
            return index == -1 ? _project.MessageManager.PositionDateTimeMessages[_project.MessageManager.PositionDateTimeMessages.Keys.First()] - 10000000 : _project.MessageManager.PositionDateTimeMessages[index];
        }

        public DateTime SearchFirstDateTimeFromFile(Stream stream)
        {
            stream.Position = 0;

            // The loop ends once Position reaches Length - 16.
            while (stream.Position != stream.Length - 16)
            {
                // Each block is 65536 bytes or whatever remains before Length - 16. With Length
                // 100000, the first block is 65536 bytes and the second is 34448.
                var lenght = stream.Position + 65536 < stream.Length - 16 ? 65536 : stream.Length - 16 - stream.Position;

                var bytes = new byte[lenght];

                stream.Read(bytes, 0, bytes.Length);

                // The offset i steps through the block one 16-byte record at a time.
                for (var i = 0; i < bytes.Length; i += 16)
                {
                    var dateTime = _project.MessageConverter.ConvertPackageToBinaryDateTime(bytes, i);

                    if (dateTime != 0) return new DateTime(dateTime);
                }
            }

            // With no nonzero record, the result is the zero-tick DateTime.
            return new DateTime(0);
        }

        public int SearchFirstDateTimeMessagePositionFromFile(Stream stream)
        {
            stream.Position = 0;

            while (stream.Position != stream.Length)
            {
                var bytes = new byte[16];

                stream.Read(bytes, 0, 16);

                // After reading the record at byte 48, Position is 64, so (64 - 16) / 16 gives
                // index 3.
                if (_project.MessageConverter.ConvertPackageToBinaryDateTime(bytes) != 0) return (int)((stream.Position - 16) / 16);
            }

            return -1;
        }

        public int SearchMessageByDateTimeFromFile(Stream stream, DateTime dateTime)
        {
            stream.Position = 0;

            while (stream.Position != stream.Length)
            {
                var data = new byte[16];

                stream.Read(data, 0, 16);

                var time = _project.MessageConverter.ConvertPackageToBinaryDateTime(data);

                // Only an exact match on Ticks counts.
                if (time != 0 && time == dateTime.Ticks) return (int)((stream.Position - 16) / 16);
            }

            return -1;
        }

        public DateTime SearchLastDateTimeFromFile(Stream stream)
        {
            long dateTime = 0;

            // The scan starts at the last 16-byte record and walks backwards.
            stream.Position = stream.Length - 16;

            while (stream.Position != 0)
            {
                var bytes = new byte[16];

                stream.Read(bytes, 0, 16);

                dateTime = _project.MessageConverter.ConvertPackageToBinaryDateTime(bytes);

                if (dateTime != 0) break;

                // Moving back 32 bytes undoes the 16 just read and steps to the previous record.
                stream.Position -= 32;
            }

            // If nothing was found, dateTime still holds the last zero result.
            return new DateTime(dateTime);
        }

        public int SearchLastDateTimeMessagePositionFromFile(Stream stream)
        {
            stream.Position = stream.Length - 16;

            while (stream.Position != 0)
            {
                var bytes = new byte[16];

                stream.Read(bytes, 0, 16);

                if (_project.MessageConverter.ConvertPackageToBinaryDateTime(bytes) != 0) return (int)((stream.Position - 16) / 16);

                stream.Position -= 32;
            }

            return -1;
        }
    }
}
