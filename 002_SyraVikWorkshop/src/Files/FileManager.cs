/*
 * Keeps CAN messages as fixed 16-byte records in files, a record's index times 16 being its byte
 * offset. Write and WriteMany append to the output stream and return record indices; Read serves
 * records from _currentStream, which ServerOnStarted points at the output stream and LoadFromFile
 * at the input stream. LoadFromFile and SaveToFile pick records through a modal LogDialogForm and
 * report via Loaded and Saved. ChangeFileForSave must create the output stream before Write, and
 * ChangeFileForOpen must open the input stream before LoadFromFile.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using SyraVik.Workshop.Analyzers;
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.Servers;
using SyraVik.Workshop.Forms;
using Resources = SyraVik.Workshop.Properties.Resources;

namespace SyraVik.Workshop.Files
{
    public class FileManager : IDisposable
    {
        private readonly Server _server;
        private string _path;

        /// <summary>
        /// Stream that Read uses; it is also the lock object, so a read and an append on the same
        /// stream don't interleave position changes.
        /// </summary>
        private FileStream _currentStream;
        private FileStream _inputStream;
        private FileStream _outputStream;

        private CancellationTokenSource _cancellationTokenSource;

        /// <summary>
        /// Separate lock objects for the two lists, so adding positions and padding times don't
        /// block each other.
        /// </summary>
        private object _positionMessageSyncContext;
        private object _positionMessageTimeSyncContext;
        private List<int> _positionMessageList;
        private List<int> _positionTimeMessageList;

        public event Action<bool> Loaded;
        public event Action<bool> Saved;

        public object PostionMessageSyncContext => _positionMessageSyncContext;
        public List<int> PositionMessageList => _positionMessageList;
        public List<int> PositionTimeMessageList => _positionTimeMessageList;

        public int CountPositionMessages => _positionMessageList.Count;
        public int CountPositionTimeMessages => _positionTimeMessageList.Count;

        public FileManager(Server server)
        {
            _server = server;
            Init();
            InitEvents();
        }

        public void AddPositionMessage(int number)
        {
            lock (_positionMessageSyncContext)
                _positionMessageList.Add(number);
        }

        /// <summary>
        /// Pads the time list with its last value (0 when empty) so the new value lands at index
        /// number - 1: [0,0,3] with number 6 adds two 3s, then 6 at index 5. number must exceed the
        /// count, or Enumerable.Repeat gets a negative count and throws.
        /// </summary>
        public void AddPositionTimeMessage(int number)
        {
            lock (_positionMessageTimeSyncContext)
            {
                var lastTime = _positionTimeMessageList.LastOrDefault();
                _positionTimeMessageList.AddRange(Enumerable.Repeat(lastTime, number - _positionTimeMessageList.Count - 1));
                _positionTimeMessageList.Add(number);
            }
        }

        /// <summary>
        /// Cancels the token a running save captured and makes a fresh source, so the next
        /// SaveToFile starts uncancelled.
        /// </summary>
        public void CancelSaveToFile()
        {
            _cancellationTokenSource.Cancel();
            _cancellationTokenSource = new CancellationTokenSource();
        }

        /// <summary>
        ///     Open file for reading/load into buffer
        /// </summary>
        /// <param name="path"></param>
        public void ChangeFileForOpen(string path)
        {
            _inputStream?.Close();
            _inputStream = null;
            // Clear runs after the input stream is nulled, so only the output stream is truncated
            // along with both lists.
            Clear();
            _path = path;
            _inputStream = new FileStream(_path, FileMode.Open);
        }

        /// <summary>
        ///     Create new file and open for writing, optional import from exist
        /// </summary>
        /// <param name="path"> file to create, backup file when null </param>
        public void ChangeFileForSave(string path = null)
        {
            // With no path, the name is the long date string followed by hour, minute, second and
            // millisecond, under the backup folder in the application directory; that folder is
            // created even when a path is given.
            _path = path ?? $"{AppDomain.CurrentDomain.BaseDirectory}\\{Resources.BackUpFolderName}\\{DateTime.Now.ToLongDateString()}{DateTime.Now.Hour}{DateTime.Now.Minute}{DateTime.Now.Second}{DateTime.Now.Millisecond}.CAN";
            if (!Directory.Exists($"{AppDomain.CurrentDomain.BaseDirectory}\\{Resources.BackUpFolderName}"))
                Directory.CreateDirectory($"{AppDomain.CurrentDomain.BaseDirectory}\\{Resources.BackUpFolderName}");
            // With an explicit path the current output stream becomes the input stream, so what
            // was written stays readable; with none, the old output stream is closed.
            if (path != null)
                _inputStream = _outputStream;
            else
                _outputStream?.Close();
            _outputStream = new FileStream(_path, FileMode.Create);
        }

        public void CheckPositionTimeMessage()
        {
            // Pads the time list with its last value until both counts match, e.g. 5 positions and
            // times [1,7] add 7 three times.
            if (CountPositionMessages != CountPositionTimeMessages)
                lock (_positionMessageTimeSyncContext)
                {
                    var lastTime = _positionTimeMessageList.LastOrDefault();
                    _positionTimeMessageList.AddRange(Enumerable.Repeat(lastTime, CountPositionMessages - CountPositionTimeMessages));
                }
        }

        public void Clear()
        {
            // SetLength(0) empties the files on disk, not just the lists.
            _inputStream?.SetLength(0);
            _outputStream?.SetLength(0);

            lock (_positionMessageSyncContext)
                _positionMessageList.Clear();

            lock (_positionMessageTimeSyncContext)
                _positionTimeMessageList.Clear();
        }

        public void Dispose()
        {
            // The server passed in is disposed too, so this manager owns it.
            _server?.Dispose();

            _currentStream?.Dispose();
            _inputStream?.Dispose();
            _outputStream?.Dispose();
            _cancellationTokenSource?.Dispose();
        }

        /// <summary>
        ///     Load data (made current) from exist file into buffer (global var)
        /// </summary>
        public void LoadFromFile(DateTimeAnalyzer analyzer)
        {
            using (var dialog = new LogDialogForm(this ,analyzer, _inputStream, EDialogMode.Load))
            {
                // Canceling reports false and leaves the position list and current stream
                // unchanged.
                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    Loaded?.Invoke(false);
                    return;
                }

                // A length that isn't a multiple of 16 ends in a partial record; a warning is
                // shown and loading goes on.
                if (_inputStream.Length % 16 != 0)
                    MessageBox.Show(@"Файл поврежден, стараемся открыть ...");

                lock (_positionMessageSyncContext)
                    _positionMessageList = dialog.Current.GetConfirmed(_inputStream).ToList();

                _currentStream = _inputStream;
                Loaded?.Invoke(true);
            }
        }

        /// <summary>
        ///     Read one message from buffer to array
        /// </summary>
        /// <param name="number"> number of message (offset is number * 16) </param>
        /// <returns> Array of bytes read from buffer </returns>
        public byte[] Read(int number)
        {
            var buffer = new byte[16];
            lock (_currentStream)
            {
                // number << 4 is number * 16, so record 3 starts at byte 48; past the end of the
                // file the buffer stays zero.
                _currentStream.Position = number << 4;
                _currentStream.Read(buffer, 0, 16);
            }

            return buffer;
        }

        public byte[] Read(int number, int count)
        {
            var buffer = new byte[count << 4];
            int pos = 0;
            lock (_currentStream)
            {
                _currentStream.Position = number << 4;
                pos = (_currentStream.Read(buffer, 0, buffer.Length));
                // A short read means the file ended; pos is rounded up to whole records, so 40
                // bytes read for count 4 gives 40 / 16 * 16 + 16 = 48 with the last record
                // zero-padded. Nothing read gives an empty array.
                if (pos == buffer.Length) return buffer;
            }
            if (pos % 16 != 0)
                pos = pos / 16 * 16 + 16;
            Array.Resize(ref buffer, pos);
            return buffer;
        }
        /// <summary>
        ///     Save all messages from buffer to file
        /// </summary>
        public void SaveToFile(DateTimeAnalyzer analyzer)
        {
            List<int> positions;
            // The token is taken before the dialog opens, so a CancelSaveToFile during the dialog
            // also stops this save.
            var token = _cancellationTokenSource.Token;

            using (var dialog = new LogDialogForm(this, analyzer, _inputStream, EDialogMode.Save))
            {
                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    Saved?.Invoke(false);
                    return;
                }
                lock (_positionMessageSyncContext)
                    positions = dialog.Current.GetConfirmed().ToList();
            }

            // An empty selection writes nothing but still reports success.
            if (positions.Count > 0)
                SaveToFile(positions, token);

            Saved?.Invoke(true);
        }

        public int Write(byte[] buffer)
        {
            lock (_outputStream)
            {
                // Appends the first 16 bytes of buffer and returns the old length / 16, so a
                // 160-byte file returns 10.
                _outputStream.Position = _outputStream.Length;
                long stream_pos = _outputStream.Position;
                _outputStream.Write(buffer, 0, 16);
                return (int)(stream_pos >> 4);
            }
        }

        public List<int> WriteMany(byte[] buffer)
        {
            var result = new List<int>();
            lock (_outputStream)
            {
                // Indices start at the current record count: a 32-byte file and a 48-byte buffer
                // give [2, 3, 4]. Bytes past the last whole record are written but get no index.
                result.AddRange(Enumerable.Range((int)(_outputStream.Length >> 4), buffer.Length >> 4));
                _outputStream.Position = _outputStream.Length;
                _outputStream.Write(buffer, 0, buffer.Length);
            }

            return result;
        }

        private void Init()
        {
            _cancellationTokenSource = new CancellationTokenSource();

            _positionMessageSyncContext = new object();
            _positionMessageTimeSyncContext = new object();
            _positionMessageList = new List<int>();
            _positionTimeMessageList = new List<int>();
        }

        private void InitEvents()
        {
            _server.Started += ServerOnStarted;
            _server.Stopped += ServerOnStopped;
        }

        private void ServerOnStarted()
        {
            // Once the server runs, reads come from the file being written.
            _currentStream = _outputStream;
        }

        private void ServerOnStopped()
        {
        }

        private void SaveToFile(List<int> positions, CancellationToken token)
        {
            // The using disposes the output stream when the loop ends or is canceled, so
            // ChangeFileForSave is needed before writing again.
            using (_outputStream)
            {
                foreach (var position in positions)
                {
                    if (token.IsCancellationRequested) return;
                    var buffer = Read(position);
                    _outputStream.Write(buffer, 0, buffer.Length);
                }
            }
        }
    }
}
