using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace TypingTutor.Utils
{
    public enum LogMode
    {
        Info,
        Debug
    }

    /// <summary>
    /// Writes one log file a day, "Logs/yyyyMMdd.log" in the app-data folder. It is called inside
    /// catch blocks, so no method here throws: a log that cannot be written is dropped.
    /// </summary>
    public static class LogUtils
    {
        private const int KeepDays = 30;
        private static readonly object logLock = new object();

        public static void Log(Exception exception)
        {
            if (exception != null)
                Log(exception.ToString(), LogMode.Info);
        }

        public static void Log(string message, LogMode mode = LogMode.Info)
        {
            try
            {
                string line = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + mode + ": " + message + Environment.NewLine;
                lock (logLock)
                {
                    File.AppendAllText(Path.Combine(GetLogPath(), DateTime.Now.ToString("yyyyMMdd") + ".log"), line);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// The log files, newest first.
        /// </summary>
        public static List<FileInfo> GetLogs()
        {
            try
            {
                return new DirectoryInfo(GetLogPath()).GetFiles("*.log").OrderByDescending(f => f.Name).ToList();
            }
            catch
            {
                return new List<FileInfo>();
            }
        }

        /// <summary>
        /// Startup housekeeping: deletes the log files older than 30 days.
        /// </summary>
        public static void ManageLog()
        {
            foreach (var file in GetLogs())
            {
                try
                {
                    if (file.LastWriteTime < DateTime.Now.AddDays(-KeepDays))
                        file.Delete();
                }
                catch
                {
                }
            }
        }

        private static string GetLogPath()
        {
            string path = Path.Combine(FileUtils.GetAppDataPath(), "Logs");
            if (!Directory.Exists(path))
                Directory.CreateDirectory(path);
            return path;
        }
    }
}
