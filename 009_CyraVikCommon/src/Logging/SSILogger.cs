/*
 * Appends time-stamped lines to one open log file at a time in the folder Initialize sets.
 * Initialize must run before Start, because Start builds the file path from LogDirectory. Log does
 * nothing before Start opens a writer and after Close. One lock guards the shared writer so that
 * Start, Log and Close can run on several threads.
 */
using System;
using System.IO;

namespace CyraVik.Common.Logging
{
    /// <summary>
    /// Writes time-stamped lines to a text log in the log directory; logs older than
    /// KeepLogsForDays days are deleted by DeleteOldLogs.
    /// </summary>
    public class SSILogger : ISSILogger
    {
        public const int KeepLogsForDays = 30;
        private readonly object _lock = new object();
        private StreamWriter _writer;

        public DirectoryInfo LogDirectory { get; private set; }

        public void Initialize(DirectoryInfo directoryInfo)
        {
            LogDirectory = directoryInfo;
            LogDirectory.Create();
        }

        public void Start(string logName = "")
        {
            Close();
            // The timestamp only goes down to seconds, so two unnamed Starts in the same second
            // share a file, and FileMode.Append adds to it instead of overwriting it.
            var fileName = string.IsNullOrWhiteSpace(logName) ? $"Log {DateTime.Now:yyyy-MM-dd_HHmmss}.txt" : logName;
            lock (_lock) _writer = new StreamWriter(new FileStream(Path.Combine(LogDirectory.FullName, fileName), FileMode.Append, FileAccess.Write, FileShare.ReadWrite)) { AutoFlush = true };
        }

        public void Log(string message)
        {
            lock (_lock) _writer?.WriteLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {message}");
        }

        public void DeleteOldLogs()
        {
            if (LogDirectory == null || !LogDirectory.Exists) return;
            foreach (var file in LogDirectory.GetFiles("*.txt"))
            {
                try
                {
                    // A file is deleted once its last write is more than KeepLogsForDays days old.
                    // A file that is locked or denied is skipped rather than ending the sweep.
                    if (file.LastWriteTime < DateTime.Now.AddDays(-KeepLogsForDays)) file.Delete();
                }
                catch (IOException) { }
                catch (UnauthorizedAccessException) { }
            }
        }

        public void Close()
        {
            lock (_lock)
            {
                _writer?.Dispose();
                _writer = null;
            }
        }

        public void Dispose() => Close();
    }
}
