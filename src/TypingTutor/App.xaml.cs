using System.IO;
using System.Windows;
using System.Windows.Markup;
using System.Windows.Media;
using TypingTutor.Utils;

namespace TypingTutor
{
    /// <summary>
    /// Starts MainView (StartupUri). The strings come from Languages/&lt;Name&gt;.xaml in the
    /// program folder: English is always loaded first, so a key another language lacks shows in
    /// English. MainView applies the chosen language and theme before it builds its controls.
    /// </summary>
    public partial class App : Application
    {
        private ResourceDictionary _language;

        protected override void OnStartup(StartupEventArgs e)
        {
            Resources.MergedDictionaries.Add(LoadLanguage("English"));
            base.OnStartup(e);
        }

        /// <summary>
        /// languageName is a LanguageItem.Name, as Settings.Language holds it.
        /// </summary>
        public void ChangeLanguage(string languageName)
        {
            var dictionary = LoadLanguage(languageName);
            if (_language != null)
                Resources.MergedDictionaries.Remove(_language);
            _language = dictionary;
            Resources.MergedDictionaries.Add(dictionary);
        }

        /// <summary>
        /// Sets the brushes and colour that differ between the themes.
        /// </summary>
        public void ChangeTheme(Theme theme)
        {
            // accent (selection), light background, typed text
            string[] colors = theme switch
            {
                Theme.Classic => new[] { "#FF3C3C3C", "#FFE6E6E6", "#FF202020" },
                Theme.Eco => new[] { "#FF4CAF50", "#FFEFF7EE", "#FF1B5E20" },
                Theme.Rebel => new[] { "#FFC62828", "#FFFBEDED", "#FF7F0000" },
                Theme.Khadi => new[] { "#FFB8A27A", "#FFF8F4EC", "#FF5D4A2A" },
                Theme.Retro => new[] { "#FF808080", "#FFF2F2F2", "#FF404040" },
                Theme.Fluid => new[] { "#FF1E88E5", "#FFEBF4FD", "#FF0D47A1" },
                _ => new[] { "#FF8E7CC3", "#FFF3F0FA", "#FF4A3B80" },
            };
            Resources["SelectedBackgroundBrush"] = new SolidColorBrush((Color)ColorConverter.ConvertFromString(colors[0]));
            Resources["LightBackgroundBrush"] = new SolidColorBrush((Color)ColorConverter.ConvertFromString(colors[1]));
            Resources["TypeForeColor"] = (Color)ColorConverter.ConvertFromString(colors[2]);
        }

        private static ResourceDictionary LoadLanguage(string languageName)
        {
            using var stream = File.OpenRead(Path.Combine(FileUtils.GetAppPath(), "Languages", languageName + ".xaml"));
            return (ResourceDictionary)XamlReader.Load(stream);
        }
    }
}
