using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TypingTutor.Properties;

namespace TypingTutor.Utils
{
    /// <summary>
    /// The languages the program knows: every language of .NET's cultures, the languages of its
    /// own user interface (the Languages/*.xaml files) and the input languages installed in
    /// Windows.
    /// </summary>
    public static class LanguageUtils
    {
        private static List<LanguageItem> _allLanguages;
        private static List<LanguageItem> _appLanguages;
        private static List<LanguageItem> _inputLanguages;

        public static List<int> FontSizes { get; } = new List<int> { 8, 9, 10, 11, 12, 14, 16, 18, 20, 22, 24, 26, 28, 32, 36, 48, 72 };

        /// <summary>
        /// One item a language (neutral cultures), sorted by name.
        /// </summary>
        public static List<LanguageItem> AllLanguages
        {
            get
            {
                if (_allLanguages == null)
                {
                    _allLanguages = CultureInfo.GetCultures(CultureTypes.NeutralCultures)
                        .Where(c => !string.IsNullOrEmpty(c.Name) && c.Name == c.TwoLetterISOLanguageName)
                        .Select(c => new LanguageItem(c.EnglishName, c.NativeName, c.Name))
                        .OrderBy(l => l.Name).ToList();
                }
                return _allLanguages;
            }
        }

        /// <summary>
        /// The languages that have a file in the program's Languages folder; English at least.
        /// </summary>
        public static List<LanguageItem> AppLanguages
        {
            get
            {
                if (_appLanguages == null)
                {
                    var path = Path.Combine(FileUtils.GetAppPath(), "Languages");
                    var names = Directory.Exists(path) ? Directory.GetFiles(path, "*.xaml").Select(Path.GetFileNameWithoutExtension).ToList() : new List<string>();
                    if (!names.Contains("English"))
                        names.Insert(0, "English");
                    _appLanguages = names.Select(n => GetAllLangugeItem(n) ?? new LanguageItem(n, n, "")).ToList();
                }
                return _appLanguages;
            }
        }

        /// <summary>
        /// The input languages installed in Windows, named by their culture's English name.
        /// </summary>
        public static List<LanguageItem> InputLanguages
        {
            get
            {
                if (_inputLanguages == null)
                {
                    _inputLanguages = InputLanguage.InstalledInputLanguages.Cast<InputLanguage>()
                        .Select(l => new LanguageItem(l.Culture.EnglishName, l.Culture.NativeName, l.Culture.Name)).ToList();
                }
                return _inputLanguages;
            }
        }

        /// <summary>
        /// The item of InputLanguages that Windows uses now.
        /// </summary>
        public static LanguageItem CurrentInputLanguage
        {
            get
            {
                var culture = InputLanguage.CurrentInputLanguage.Culture.Name;
                return InputLanguages.FirstOrDefault(l => l.Culture == culture) ?? InputLanguages.FirstOrDefault();
            }
        }

        /// <summary>
        /// The language name of the current input language, as a keyboard names its language.
        /// </summary>
        public static string CurrentInputLanguageName => GetLanguageName(InputLanguage.CurrentInputLanguage.Culture.Name);

        /// <summary>
        /// The language of the user interface (Settings.Language).
        /// </summary>
        public static string AppLanguage => Settings.Default.Language;

        /// <summary>
        /// Two-letter ISO code to language name, e.g. "fr" to "French".
        /// </summary>
        public static Dictionary<string, string> LanguageCodes => AllLanguages.GroupBy(l => l.LangCode).ToDictionary(g => g.Key, g => g.First().Name);

        /// <summary>
        /// "en-US" gives "en"; a tag .NET does not know gives its part before the first hyphen.
        /// </summary>
        public static string Get2ISOLangiageCode(string culture)
        {
            if (string.IsNullOrEmpty(culture))
                return "";
            try
            {
                return new CultureInfo(culture).TwoLetterISOLanguageName;
            }
            catch (CultureNotFoundException)
            {
                return culture.Split('-')[0];
            }
        }

        public static LanguageItem GetAllLangugeItem(string languageName)
        {
            return AllLanguages.FirstOrDefault(l => l.Name == languageName);
        }

        /// <summary>
        /// "en-US" or "en" gives "English"; a code .NET does not know is returned as it is.
        /// </summary>
        public static string GetLanguageName(string culture)
        {
            try
            {
                return new CultureInfo(Get2ISOLangiageCode(culture)).EnglishName;
            }
            catch (CultureNotFoundException)
            {
                return culture;
            }
        }

        /// <summary>
        /// Switches the input language of the program to the installed one with this name.
        /// </summary>
        public static void SetInputLanguage(string name)
        {
            var language = InputLanguage.InstalledInputLanguages.Cast<InputLanguage>().FirstOrDefault(l => l.Culture.EnglishName == name);
            if (language != null)
                InputLanguage.CurrentInputLanguage = language;
        }
    }
}
