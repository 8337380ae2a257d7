/*
 * Captures the entry assembly's full name and the local time once at construction, and holds one
 * appended file stream open until Dispose closes it.
 */
using System;
using System.IO;
using System.Reflection;

namespace CommonInfrastructure.Common.Loggers.Settings
{
    public class TextFileLoggerSettings : IDisposable
    {
        public const string FileExtension = ".txt";
        public const string FileSearchPattern = "*.txt";

        #region NeedToImplementFromSettings

        public string ApplicationName { get; }
        public DateTime DateTime { get; }
        public Stream Stream { get; }

        #endregion

        public TextFileLoggerSettings()
        {
            ApplicationName = Assembly.GetEntryAssembly().FullName;
            DateTime = System.DateTime.Now;
            // The relative name resolves against the process's current directory; Append creates
            // the file if missing and writes after its existing end.
            Stream = new FileStream("1.txt", FileMode.Append);
        }

        /// <summary>
        /// Closes the file, so that the next settings can open it again.
        /// </summary>
        public void Dispose() => Stream.Dispose();
    }
}
