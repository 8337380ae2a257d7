using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using CommonInfrastructure.Common.Loggers.Settings;

namespace CommonInfrastructure.Common.Loggers.Loggers
{
    public sealed partial class TextFileLogger
    {
        private readonly int _flushQuantity = new DefaultLoggerSettings().FlushQuantity;
        private readonly object _saveLock = new object();

        public TextFileLogger() : this(new TextFileLoggerSettings()) { }

        /// <summary>
        /// Queues the line; the queue is written to the settings' stream once it holds FlushQuantity lines.
        /// </summary>
        public void Write(string message)
        {
            LogQueue.Enqueue(message);
            if (LogQueue.Count >= _flushQuantity)
                Save();
        }

        public void Write(string message, IFormatProvider format)
        {
            Write(message);
        }

        protected override void SetSettings(Dictionary<string, string> settings)
        {
            _settings.Dispose();
            _settings = new TextFileLoggerSettings();
        }

        protected override void Save()
        {
            lock (_saveLock)
            {
                // Dequeued one by one, so a message written meanwhile waits for the next save.
                var messages = new List<string>();
                string queued;
                while (LogQueue.TryDequeue(out queued))
                    messages.Add(queued);

                try
                {
                    foreach (var message in messages)
                    {
                        var buffer = Encoding.UTF8.GetBytes(message + Environment.NewLine);
                        _settings.Stream.Write(buffer, 0, buffer.Length);
                    }
                    _settings.Stream.Flush();
                }
                catch (Exception exception)
                {
                    Error?.Invoke(exception);
                }
            }
        }
    }
}
