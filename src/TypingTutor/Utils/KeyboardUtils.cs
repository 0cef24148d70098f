using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using TypingTutor.Controls;
using TypingTutor.Properties;

namespace TypingTutor.Utils
{
    /// <summary>
    /// The keyboards found on disk: the app-data Keyboards folder, then the program's Keyboards
    /// folder. Each .keyboard file names itself in the name, local_name and language attributes of
    /// its root "keyboard" element.
    /// </summary>
    public static class KeyboardUtils
    {
        private static List<KeyboardItem> _keyboards;

        public static List<KeyboardItem> Keyboards
        {
            get
            {
                if (_keyboards == null)
                    LoadKeyboardList();
                return _keyboards;
            }
        }

        /// <summary>
        /// Follows Settings.SelectedKeyboard; null when no keyboard has that name.
        /// </summary>
        public static KeyboardItem SelectedKeyboard => GetKeyboardItem(Settings.Default.SelectedKeyboard);

        /// <summary>
        /// The names of KeyboardControl.FingerPreviewTypes, stored as they are in the
        /// *FingerPreviewType settings.
        /// </summary>
        public static List<string> FingerTypes { get; private set; } = new List<string>();

        public static void LoadFingerTypes()
        {
            FingerTypes = Enum.GetNames(typeof(KeyboardControl.FingerPreviewTypes)).ToList();
        }

        public static void LoadKeyboardList()
        {
            var keyboards = new List<KeyboardItem>();
            // A keyboard saved from the designer (app data) comes before the program's one of the same name.
            AddKeyboards(keyboards, Path.Combine(FileUtils.GetAppDataPath(), "Keyboards"));
            AddKeyboards(keyboards, Path.Combine(FileUtils.GetAppPath(), "Keyboards"));
            _keyboards = keyboards;
        }

        public static KeyboardItem GetKeyboardItem(string name)
        {
            return Keyboards.FirstOrDefault(k => k.Name == name);
        }

        public static bool IsLagunguageExists(string languageName)
        {
            return Keyboards.Any(k => k.Language == languageName);
        }

        private static void AddKeyboards(List<KeyboardItem> keyboards, string path)
        {
            if (!Directory.Exists(path))
                return;
            foreach (var file in Directory.GetFiles(path, "*.keyboard").OrderBy(f => f))
            {
                try
                {
                    var document = new XmlDocument();
                    document.Load(file);
                    var root = document.SelectSingleNode("keyboard");
                    var name = root.Attributes["name"]?.Value ?? Path.GetFileNameWithoutExtension(file);
                    if (keyboards.Any(k => k.Name == name))
                        continue;
                    keyboards.Add(new KeyboardItem(name, root.Attributes["local_name"]?.Value ?? name, root.Attributes["language"]?.Value, file));
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                }
            }
        }
    }
}
