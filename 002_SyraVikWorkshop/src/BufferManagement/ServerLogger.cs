/*
 * Buffers log messages in the inherited LogQueue and writes them in batches to the file stream
 * held by ServerLoggerSettings. Write triggers Save once the queue holds FlushQuantity entries,
 * and Save drains the queue under a lock and flushes the stream. SetSettings must run before the
 * first Write, since both read _settings.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using CommonInfrastructure.Common.Core.Logger;
using CommonInfrastructure.Common.Loggers.Loggers;
using CommonInfrastructure.Common.Loggers.Settings;

namespace SyraVik.Workshop.BufferManagement
{
    public class ServerLogger : Logger, ILogger
    {
        private Thread _saveThread;
        private ServerLoggerSettings _settings;
        private readonly object _saveLock = new object();

        public event Action<Exception> Error;

        public ServerLogger() { }

        public void Write(string message)
        {
            LogQueue.Enqueue(message);
            // With FlushQuantity 5, the fifth queued message brings the count to 5 and saves all
            // five; 0 or less saves on every write.
            if (CheckFlushQuantity())
                Save();
        }

        public void Write(string message, IFormatProvider format)
        {
            // The format provider is ignored.
            Write(message);
        }

        protected override void SetSettings(Dictionary<string, string> settings)
        {
            _settings = new ServerLoggerSettings(settings);
        }

        protected override void Save()
        {
            lock (_saveLock)
            {
                var messages = new List<string>();
                // Entries are taken out of the queue one at a time so writes that come after are
                // kept for the next save.
                string message;
                while (LogQueue.TryDequeue(out message))
                    messages.Add(message);
                messages.ForEach(x =>
                {
                    // Messages are written back to back with no separator, so any line break has
                    // to be part of the message text.
                    var buffer = Encoding.UTF8.GetBytes(x);
                    _settings.Stream.Write(buffer, 0, buffer.Length);
                });
                _settings.Stream.Flush();
            }
        }

        private bool CheckFlushQuantity()
        {
            return _settings.FlushQuantity <= LogQueue.Count;
        }
    }
}
