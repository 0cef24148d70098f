using System;
using System.IO;

namespace TypingTutor.Utils
{
    /// <summary>
    /// The program's folders: the install folder holds what ships with the program (Courses,
    /// Keyboards, Sounds, Games, Resources), the app-data folder what each user adds (Users, Logs,
    /// user courses and keyboards, Resources).
    /// </summary>
    public static class FileUtils
    {
        public static string GetAppPath()
        {
            return AppContext.BaseDirectory;
        }

        public static string GetAppDataPath()
        {
            return CreatePath(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TypingTutor"));
        }

        public static string GetDesktopPath()
        {
            return Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
        }

        public static string GetTempPath()
        {
            return CreatePath(Path.Combine(Path.GetTempPath(), "TypingTutor"));
        }

        /// <summary>
        /// The source project folder, three levels above the build output (bin/Debug/&lt;framework&gt;).
        /// </summary>
        public static string GetProjectPath()
        {
            return Path.GetFullPath(Path.Combine(GetAppPath(), "..", "..", ".."));
        }

        /// <summary>
        /// Overwrites the target and creates its folder when missing.
        /// </summary>
        public static void CopyFile(string sourceFile, string targetFile)
        {
            CreatePath(Path.GetDirectoryName(targetFile));
            File.Copy(sourceFile, targetFile, true);
        }

        public static void DeleteDirectory(string path)
        {
            if (Directory.Exists(path))
                Directory.Delete(path, true);
        }

        public static void DeleteFile(string path)
        {
            if (File.Exists(path))
                File.Delete(path);
        }

        private static string CreatePath(string path)
        {
            if (!Directory.Exists(path))
                Directory.CreateDirectory(path);
            return path;
        }
    }
}
