/*
 * Static front for one shared FileLogWriter with auto-archiving on, so any code can log without
 * holding an instance. LogWriter builds that instance lazily with double-checked locking. The
 * unlocked null test skips the lock after creation, and the second test inside the lock stops two
 * threads from each building one. Every other member forwards to the instance, so first use of any
 * member creates it.
 */
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.Common
{
    [ExcludeFromCodeCoverage]
    public static class MessageLogger
    {
        private static readonly object _syncLock = new object();
        private static FileLogWriter _instance;

        public static FileLogWriter LogWriter
        {
            get
            {
                if (_instance == null)
                {
                    lock (_syncLock)
                    {
                        // Re-checked under the lock because another thread may have created the
                        // instance while this one waited.
                        if (_instance == null)
                        {
                            // Passing true makes the first log file of the process archive
                            // existing logs before it starts.
                            _instance = new FileLogWriter(true);
                        }
                    }
                }

                return _instance;
            }
        }

        public static string LogFileName
        {
            get
            {
                return LogWriter.LogFileName;
            }
        }

        public static GallaTor.Wrappers.IDirectoryInfo CurrentLogDirectory
        {
            get
            {
                return LogWriter.CurrentLogDirectory;
            }
        }

        public static GallaTor.Wrappers.IDirectoryInfo ArchiveLogDirectory
        {
            get
            {
                return LogWriter.ArchiveLogDirectory;
            }
        }

        public static void LoggerEmptyLine()
        {
            LogWriter.LoggerEmptyLine();
        }

        public static void Logger(LogMode style, string logMessage, params object[] args)
        {
            LogWriter.Logger(style, logMessage, args);
        }

        public static void Logger(LogMode style, char c, int nbRepeat)
        {
            LogWriter.Logger(style, c, nbRepeat);
        }

        public static void Logger(LogMode style, string logMessage)
        {
            LogWriter.Logger(style, logMessage);
        }

        public static void Archiver()
        {
            LogWriter.Archiver();
        }
    }
}
