/*
 * Loads the help topics for the language in the settings, using English when that setting is empty
 * or its contents file is missing, and fills the topic list with name and header pairs read from
 * the contents XML. Choosing a topic turns its name into an HTML file in the pages folder that the
 * load picked, and the browser navigates to it. ShowHelp reuses a help window that is already
 * open, selects the topic, then shows and activates the window.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Xml;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// The help pages: Help/Contents/&lt;Language&gt;.xml lists the topics (name, and header as
    /// shown), Help/&lt;Language&gt;/&lt;name&gt;.html holds each page. A language without its own
    /// files uses the English ones.
    /// </summary>
    public partial class HelpView : Window
    {
        /// <summary>
        /// Set by LoadTopics, which runs in the constructor before any topic can be chosen. It
        /// holds the folder of the language whose contents file was used.
        /// </summary>
        private string _pagesPath;

        public HelpView()
        {
            InitializeComponent();
            LoadTopics();
        }

        /// <summary>
        /// Opens the help window, or brings the open one forward, at the topic named.
        /// </summary>
        public static void ShowHelp(string topic)
        {
            // If a help window is already open, it is reused instead of opening a second one.
            var view = Application.Current.Windows.OfType<HelpView>().FirstOrDefault() ?? new HelpView();
            view.topicsListBox.SelectedValue = topic;
            // A topic name that is not in the list leaves nothing selected, so the first topic is
            // shown instead.
            if (view.topicsListBox.SelectedItem == null)
                view.topicsListBox.SelectedIndex = 0;
            view.Show();
            view.Activate();
        }

        private void LoadTopics()
        {
            var helpPath = Path.Combine(FileUtils.GetAppPath(), "Help");
            var language = Properties.Settings.Default.Language;
            var contentsPath = Path.Combine(helpPath, "Contents", language + ".xml");
            // Both pages and contents switch to English together, so the topics listed always
            // match the folder their pages are read from.
            if (string.IsNullOrEmpty(language) || !File.Exists(contentsPath))
            {
                language = "English";
                contentsPath = Path.Combine(helpPath, "Contents", "English.xml");
            }
            _pagesPath = Path.Combine(helpPath, language);

            var document = new XmlDocument();
            document.Load(contentsPath);
            var topics = new List<KeyValuePair<string, string>>();
            // Each topic element needs both a name and a header attribute.
            foreach (XmlNode node in document.SelectNodes("contents/topic"))
                topics.Add(new KeyValuePair<string, string>(node.Attributes["name"].Value, node.Attributes["header"].Value));
            topicsListBox.ItemsSource = topics;
        }

        private void TopicsListBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // The selection is null when it is cleared, and then no page is shown.
                if (topicsListBox.SelectedValue == null)
                    return;
                var page = Path.Combine(_pagesPath, topicsListBox.SelectedValue + ".html");
                // If a topic has no page file, the browser stays on the page it was showing.
                if (File.Exists(page))
                    helpBrowser.Navigate(new Uri(page));
            }
            catch (Exception ex)
            {
                // Errors from building the path or navigating are shown to the user, not thrown
                // out of the event handler.
                MessageView.Show(this, ex);
            }
        }
    }
}
