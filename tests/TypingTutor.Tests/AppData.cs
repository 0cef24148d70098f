using System;
using System.IO;
using System.Runtime.CompilerServices;

namespace TypingTutor.Tests
{
    internal static class AppData
    {
        /// <summary>
        /// Points the app-data folder (FileUtils.GetAppDataPath) at a fresh temporary folder
        /// before any test runs.
        /// </summary>
        [ModuleInitializer]
        internal static void Init()
        {
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", NewFolder());
        }

        internal static string NewFolder()
        {
            var path = Path.Combine(Path.GetTempPath(), "TypingTutor.Tests", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(path);
            return path;
        }
    }
}
