/*
 * Holds the server log settings, either copied from another ILoggerSettings or parsed from a
 * string dictionary, and opens the log file itself. Both constructors create
 * DirectoryPath\Prefix\server_log with FileMode.Create, truncating an existing file, and keep the
 * open stream in Stream for ServerLogger to write to.
 */
using System;
using System.Collections.Generic;
using System.IO;
using CommonInfrastructure.Common.Loggers.Settings;

namespace SyraVik.Workshop.BufferManagement
{
    public class ServerLoggerSettings : ILoggerSettings
    {
        public string FileName => "server_log";
        public long MaxLogSize { get; }
        public string DirectoryPath { get; }
        public string Prefix { get; }
        public long ArchiveSize { get; }
        public int FlushQuantity { get; }
        public FileStream Stream { get; private set; }

        public ServerLoggerSettings(ILoggerSettings settings)
        {
            MaxLogSize = settings.MaxLogSize;
            DirectoryPath = settings.DirectoryPath;
            Prefix = settings.Prefix;
            ArchiveSize = settings.ArchiveSize;
            FlushQuantity = settings.FlushQuantity;
            // Path.Combine treats Prefix as a subfolder; if that folder doesn't exist the
            // FileStream constructor throws.
            Stream = new FileStream(Path.Combine(DirectoryPath,Prefix,FileName), FileMode.Create);
        }

        public ServerLoggerSettings(IDictionary<string, string> settings)
        {
            // A missing key throws KeyNotFoundException and a non-numeric value throws
            // FormatException, before any stream is opened.
            MaxLogSize = Convert.ToInt64(settings["MaxLogSize"]);
            DirectoryPath = settings["DirectoryPath"];
            Prefix = settings["Prefix"];
            ArchiveSize = Convert.ToInt64(settings["ArchiveSize"]);
            FlushQuantity = Convert.ToInt32(settings["FlushQuantity"]);
            Stream = new FileStream(Path.Combine(DirectoryPath, Prefix, FileName), FileMode.Create);
        }
    }
}
