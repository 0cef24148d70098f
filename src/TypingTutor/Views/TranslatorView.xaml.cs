/*
 * Translates the application's language resource files from one language into another with
 * TranslationUtils, as a tool that only works in debug builds. The user picks a source file and
 * either one target path or all-files mode, which collects every other file in the source folder
 * as a target named after its language. OK runs Translate, which sets the target path and language
 * for each target in turn. It then sends each file to one of four routines chosen by its path:
 * plain text or HTML, a contents file with header attributes, a XAML string dictionary merged into
 * an existing target, or a flat XML list. Failures are shown through MessageView.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Xml;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    public partial class TranslatorView : Window
    {
        /// <summary>
        /// Targets for all-files mode, each keyed by its file name without extension, which
        /// Translate treats as the target language name. When the list is empty, the single path in
        /// the to-file box is used instead.
        /// </summary>
        List<KeyValuePair<string, string>> _toFiles = new List<KeyValuePair<string, string>>();

        public TranslatorView()
        {
            InitializeComponent();

            fromLanguageComboBox.ItemsSource = LanguageUtils.AllLanguages;
            toLanguageComboBox.ItemsSource = LanguageUtils.AllLanguages;

            fromLanguageComboBox.SelectedValue = "English";
        }

        public TranslatorView(string fromFile) : this(fromFile, string.Empty) { }

        public TranslatorView(string fromFile, string toFile)
        {
            InitializeComponent();

            fromLanguageComboBox.ItemsSource = LanguageUtils.AllLanguages;
            toLanguageComboBox.ItemsSource = LanguageUtils.AllLanguages;

            fromLanguageComboBox.SelectedValue = "English";

            fromFileTextBox.Text = fromFile;
            toFileTextBox.Text = toFile;
        }

        /// <summary>
        /// Fills in the source path and at once collects every sibling file in its folder as a
        /// translation target.
        /// </summary>
        public TranslatorView(string fromFile, bool allToFiles)
        {
            InitializeComponent();

            fromLanguageComboBox.ItemsSource = LanguageUtils.AllLanguages;
            toLanguageComboBox.ItemsSource = LanguageUtils.AllLanguages;

            fromLanguageComboBox.SelectedValue = "English";

            fromFileTextBox.Text = fromFile;
            SetAllToFiles();
        }

        private void SetAllToFiles()
        {
            // Without a source path there is no folder to scan. Every other file in the source
            // folder becomes a target; the source itself is skipped by a name comparison that
            // ignores case and surrounding spaces.
            if (string.IsNullOrWhiteSpace(fromFileTextBox.Text))
                return;

            string name = Path.GetFileName(fromFileTextBox.Text);
            string[] files = Directory.GetFiles(Path.GetDirectoryName(fromFileTextBox.Text));

            foreach (var file in files)
            {
                string name2 = Path.GetFileName(file);
                if (name.ToLower().Trim() != name2.ToLower().Trim())
                {
                    // Example: with source Languages\English.xaml, a sibling French.xaml is stored
                    // under the key French with its full path.
                    _toFiles.Add(new KeyValuePair<string, string>(Path.GetFileNameWithoutExtension(file).Trim(), file));
                }
            }
        }

        private void ClearAllToFiles()
        {
            _toFiles.Clear();
        }

        private void SetToFile()
        {
            try
            {
                // Only an empty target path is filled in, so a path the user typed, or one set by
                // the all-files loop, is never overwritten.
                if (string.IsNullOrWhiteSpace(toFileTextBox.Text)
                    && !string.IsNullOrWhiteSpace(fromFileTextBox.Text)
                    && toLanguageComboBox.SelectedItem != null)
                {
                    if (fromFileTextBox.Text.Contains("English"))
                    {
                        // Derives the target by swapping the language name in the path. For
                        // example, ...\English.xaml with French selected becomes ...\French.xaml;
                        // the lower-case test does the same for paths such as english.xml.
                        toFileTextBox.Text = fromFileTextBox.Text.Replace("English", toLanguageComboBox.SelectedValue.ToString());
                    }
                    if (fromFileTextBox.Text.Contains("english"))
                    {
                        toFileTextBox.Text = fromFileTextBox.Text.Replace("english", toLanguageComboBox.SelectedValue.ToString().ToLower());
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private bool Validate()
        {

            //"Only debug environment is allowed."

            if (!AppUtils.IsDebug())
            {
                return false;
            }

            // Needs both languages, both paths, an existing source file and two different
            // languages. Any failure returns false with no message, so the caller simply does
            // nothing.
            if (fromLanguageComboBox.SelectedItem == null
                || toLanguageComboBox.SelectedItem == null
                || string.IsNullOrEmpty(fromFileTextBox.Text)
                || string.IsNullOrEmpty(toFileTextBox.Text))
            {
                return false;
            }

            if (!File.Exists(fromFileTextBox.Text))
            {
                return false;
            }

            if (fromLanguageComboBox.SelectedValue == toLanguageComboBox.SelectedValue)
            {
                return false;
            }

            return true;
        }

        private void Translate()
        {
            // The to-file box is set before the language is selected. That way the
            // SelectionChanged handler's SetToFile sees a non-empty path and leaves it alone, and
            // the routines below read the right target language from the combo box.
            if (_toFiles.Count > 0)
            {
                foreach (var item in _toFiles)
                {
                    toFileTextBox.Text = item.Value;
                    SelectLanguage(item.Key);

                    Translate(fromFileTextBox.Text, toFileTextBox.Text);
                }
            }
            else
            {
                Translate(fromFileTextBox.Text, toFileTextBox.Text);
            }
        }

        private void SelectLanguage(string langiage)
        {
            // Matches a target key to a language item by name, ignoring case. If none matches, the
            // raw key is assigned as the selected value.
            foreach (LanguageItem item in toLanguageComboBox.Items)
            {
                if (item.Name.ToLower() == langiage.ToLower())
                {
                    toLanguageComboBox.SelectedItem = item;
                    return;
                }
            }

            toLanguageComboBox.SelectedValue = langiage;
        }

        private void Translate(string fromFile, string toFile)
        {
            if (!Validate())
            {
                return;
            }

            // The order of tests matters. An HTML source or a TXT target is handled as plain text
            // before any path test; then the contents and language files get their own handling,
            // and every other file is treated as a flat XML list. Each path test lower-cases the
            // text, so Contents\English.xml also matches.
            if (fromFile.ToLower().Trim().EndsWith("html") || toFile.ToLower().Trim().EndsWith("txt"))
            {
                TranslateFile(fromFile, toFile);
            }
            else
            if (fromFileTextBox.Text.ToLower().Trim().EndsWith(Path.Combine("contents", "english.xml"))) //! end with "contents\english.xml"
            {
                TranslateContentsXML(fromFile, toFile);
            }
            else
            if (fromFileTextBox.Text.ToLower().Trim().EndsWith(Path.Combine("languages", "english.xaml"))) //! end with "languages\english.xaml"
            {
                TranslateLanguageXML(fromFile, toFile);
            }
            else
            {
                TranslateXML(fromFile, toFile);
            }
        }

        private void TranslateFile(string fromFile, string toFile)
        {
            string fromLanguage = ((LanguageItem)fromLanguageComboBox.SelectedItem).LangCode;
            string toLanguage = ((LanguageItem)toLanguageComboBox.SelectedItem).LangCode;

            var translationUtils = new TranslationUtils(fromLanguage, toLanguage);

            string txtText = string.Empty;

            using (var sr = new StreamReader(fromFile))
            {
                txtText = sr.ReadToEnd();
            }

            var txt = translationUtils.TranslateText(txtText);
            // Removes spaces the translation adds around slashes: "a / b" becomes "a/ b" after the
            // first replace and "a/b" after the second.
            txt = txt.Replace(" /", "/").Replace("/ ", "/");

            var directory = Path.GetDirectoryName(toFile);
            // The target folder is created when it is missing, so writing a new language file into
            // a new folder still works.
            if (!Directory.Exists(directory))
            {
                Directory.CreateDirectory(directory);
            }

            using (var sw = new StreamWriter(toFile))
            {
                sw.Write(txt);
            }
        }

        private void TranslateContentsXML(string fromFile, string toFile)
        {
            try
            {
                //get from/to language

                string fromLanguage = ((LanguageItem)fromLanguageComboBox.SelectedItem).LangCode;
                string toLanguage = ((LanguageItem)toLanguageComboBox.SelectedItem).LangCode;

                //create translater

                var translationUtils = new TranslationUtils(fromLanguage, toLanguage);

                //open source file

                var doc = new XmlDocument() { PreserveWhitespace = true };
                doc.Load(fromFileTextBox.Text);

                // Only header attributes are translated; element text and all other attributes are
                // saved unchanged under the target path.
                TranslateContentNode(doc.ChildNodes, translationUtils);

                doc.Save(toFileTextBox.Text);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TranslateContentNode(XmlNodeList xmlNodes, TranslationUtils translationUtils)
        {
            foreach (XmlNode node in xmlNodes)
            {
                // Walks the whole tree depth first and translates a header attribute wherever one
                // appears, at any level.
                if (node.Attributes != null && node.Attributes["header"] != null)
                {
                    node.Attributes["header"].Value = translationUtils.TranslateText(node.Attributes["header"].Value);
                }

                if (node.HasChildNodes)
                {
                    TranslateContentNode(node.ChildNodes, translationUtils);
                }
            }
        }

        private void TranslateLanguageXML(string fromFile, string toFile)
        {
            try
            {
                //get from/to language

                string fromLanguage = ((LanguageItem)fromLanguageComboBox.SelectedItem).LangCode;
                string toLanguage = ((LanguageItem)toLanguageComboBox.SelectedItem).LangCode;

                //create translater

                var translationUtils = new TranslationUtils(fromLanguage, toLanguage);

                //open source file

                var doc1 = new XmlDocument() { PreserveWhitespace = true };
                doc1.Load(fromFile);

                // The maximum counts every child of the document's first node, including
                // whitespace nodes, since whitespace is preserved. The value goes up once per
                // child, whether or not that child is translated.
                progressBar.Maximum = doc1.ChildNodes[0].ChildNodes.Count;
                int progressValue = 0;
                progressBar.Visibility = Visibility.Visible;
                progressBar.Value = progressValue;

                // When the target exists, its entries are kept as they are and only keys it lacks
                // are translated and added. Otherwise the whole source is translated and saved
                // under the target path.
                if (File.Exists(toFile))
                {
                    //unmatch language
                    var doc2 = new XmlDocument() { PreserveWhitespace = true };
                    doc2.Load(toFile);
                    XmlNode parent = doc2.DocumentElement;
                    // These prefixes are the ones the XPath queries below use, bound to the same
                    // namespace URIs as the created String elements and their x:Key attributes.
                    XmlNamespaceManager namespaceManager = new XmlNamespaceManager(doc2.NameTable);
                    namespaceManager.AddNamespace("system", "clr-namespace:System;assembly=mscorlib");
                    namespaceManager.AddNamespace("x", "http://schemas.microsoft.com/winfx/2006/xaml");

                    //translate
                    string targetXPath = string.Empty;

                    foreach (XmlNode node1 in doc1.ChildNodes[0].ChildNodes)
                    {
                        progressValue++;
                        progressBar.Value = progressValue;

                        // Skips whitespace nodes and entries without attributes; the first
                        // attribute is taken as the entry's key.
                        if (string.IsNullOrWhiteSpace(node1.InnerText)
                            || node1.Attributes == null || node1.Attributes.Count == 0)
                            continue;

                        //mapping
                        string xpath2 = "system:String[@x:Key='" + node1.Attributes[0].Value + "']";

                        // Example: for source key StrPressLeft1 the query looks for
                        // system:String[@x:Key='StrPressLeft1'] in the target, and the entry is
                        // only created when that returns nothing.
                        if (parent.SelectSingleNode(xpath2, namespaceManager) == null)
                        {
                            //create attributes
                            var element2 = doc2.CreateElement("system", "String", @"clr-namespace:System;assembly=mscorlib");
                            XmlAttribute xml_X_Key = doc2.CreateAttribute("x", "Key", @"http://schemas.microsoft.com/winfx/2006/xaml");
                            xml_X_Key.Value = node1.Attributes[0].Value;
                            element2.Attributes.Append(xml_X_Key);

                            //translate
                            element2.InnerText = translationUtils.TranslateText(node1.InnerText);

                            //insert
                            var node2 = string.IsNullOrEmpty(targetXPath) ? null : parent.SelectSingleNode(targetXPath, namespaceManager);
                            // The new element goes right after the target entry for the previous
                            // source key, so added entries keep the source order. When there is no
                            // previous key, the null reference places it at the start of the
                            // parent.
                            parent.InsertAfter(element2, node2);

                            //indent
                            var indent = doc2.CreateWhitespace("\r\n\t");
                            // Inserted after the same reference node, the whitespace lands between
                            // that node and the new element, so the new entry starts on its own
                            // tab-indented line.
                            parent.InsertAfter(indent, node2);
                        }

                        // Updated for every processed source entry, whether it already existed or
                        // was just added, so the next insertion is placed after it.
                        targetXPath = xpath2;
                    }

                    doc2.Save(toFile);
                }
                else
                {
                    //all unmatch language
                    foreach (XmlNode node1 in doc1.ChildNodes[0].ChildNodes)
                    {
                        progressValue++;
                        progressBar.Value = progressValue;

                        if (string.IsNullOrWhiteSpace(node1.InnerText.Trim()))
                            continue;

                        //"StrPressLeft1，StrPressLeft2，StrPressLeft3，StrPressRight1，StrPressRight2，StrPressRight3"

                        if (node1.Attributes != null && node1.Attributes.Count > 0
                            && (node1.Attributes[0].Value.StartsWith("StrPressLeft") || node1.Attributes[0].Value.StartsWith("StrPressRight")))
                        {
                            // For the press-left and press-right strings, the word Key is swapped
                            // for a placeholder before translation and put back afterwards, so it
                            // stays untranslated. For example, "Press Key" is sent as "Press [@]".
                            var innerText = node1.InnerText.Replace("Key", "[@]");
                            node1.InnerText = translationUtils.TranslateText(innerText).Replace("[@]", "Key");
                        }
                        else
                        {
                            node1.InnerText = translationUtils.TranslateText(node1.InnerText);
                        }
                    }

                    // Saves the translated source document under the target path; the source file
                    // on disk is left as it was.
                    doc1.Save(toFile);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TranslateXML(string fromFile, string toFile)
        {
            try
            {
                //get from/to language

                string fromLanguage = ((LanguageItem)fromLanguageComboBox.SelectedItem).LangCode;
                string toLanguage = ((LanguageItem)toLanguageComboBox.SelectedItem).LangCode;

                //create translater

                var translationUtils = new TranslationUtils(fromLanguage, toLanguage);

                //open source file

                var doc = new XmlDocument() { PreserveWhitespace = true };
                doc.Load(fromFile);

                progressBar.Maximum = doc.ChildNodes[0].ChildNodes.Count;
                int progressValue = 0;
                progressBar.Visibility = Visibility.Visible;
                progressBar.Value = progressValue;

                // Translates every non-blank child in place with the same placeholder step, using
                // ### instead of [@]. The whole document is then written to the target path,
                // replacing any file already there.
                foreach (XmlNode node in doc.ChildNodes[0].ChildNodes)
                {
                    progressValue++;
                    progressBar.Value = progressValue;

                    if (string.IsNullOrWhiteSpace(node.InnerText.Trim()))
                        continue;

                    //"StrPressLeft1，StrPressLeft2，StrPressLeft3，StrPressRight1，StrPressRight2，StrPressRight3"

                    if (node.Attributes != null && node.Attributes.Count > 0
                        && (node.Attributes[0].Value.StartsWith("StrPressLeft") || node.Attributes[0].Value.StartsWith("StrPressRight")))
                    {
                        var innerText = node.InnerText.Replace("Key", "###");
                        node.InnerText = translationUtils.TranslateText(innerText).Replace("###", "Key");
                    }
                    else
                    {
                        node.InnerText = translationUtils.TranslateText(node.InnerText);
                    }
                }

                doc.Save(toFile);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #region title buttons

        private void AdjustWindowSize()
        {
            if (this.WindowState == WindowState.Maximized)
            {
                this.WindowState = WindowState.Normal;
            }
            else
            {
                this.WindowState = WindowState.Maximized;
            }
        }

        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                // A left double-click toggles maximize; a single left press drags the window.
                if (e.ClickCount == 2)
                {
                    AdjustWindowSize();
                }
                else
                {
                    DragMove();
                }
            }
        }

        private void MaximizeButton_Click(object sender, RoutedEventArgs e)
        {
            AdjustWindowSize();
        }

        private void MinimizeButton_Click(object sender, RoutedEventArgs e)
        {
            this.WindowState = WindowState.Minimized;
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
        #endregion title

        #region MenuButton_MouseUp

        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            // Opens the button's own context menu just below it; a button without one does
            // nothing.
            var contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null)
                return;

            contextMenu.Placement = PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            // Marked handled after the menu opens, so the mouse-up travels no further up the
            // element tree.
            e.Handled = true;
        }
        #endregion MenuButton_MouseUp

        private void FromFileButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var path = TypingTutor.Utils.FileUtils.GetAppPath();
                var fileDialogType = FileDialogTypes.Open;
                // The folder checkbox switches the dialog to folder selection. Otherwise it opens
                // files filtered to XAML or HTML, starting in the application folder.
                if (folderCheckBox.IsChecked == true)
                {
                    fileDialogType = FileDialogTypes.Folder;
                }
                var fileDialogItem = new FileDialogItem(fileDialogType, "XAML|*.xaml|HTML|*.html", false, path);
                var result = new FileDialogView(fileDialogItem, this).ShowDialog();
                if (result == true)
                {
                    fromFileTextBox.Text = fileDialogItem.FileName;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ToFileButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var path = TypingTutor.Utils.FileUtils.GetDesktopPath();
                // Targets are picked with a save dialog filtered to XAML, starting on the desktop.
                var fileDialogItem = new FileDialogItem(FileDialogTypes.Save, "XAML|*.xaml", false, path);
                var result = new FileDialogView(fileDialogItem, this).ShowDialog();
                if (result == true)
                {
                    toFileTextBox.Text = fileDialogItem.FileName;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OKButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The wait cursor is restored in finally, even when Translate throws.
                this.Cursor = Cursors.Wait;

                Translate();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
            finally
            {
                this.Cursor = Cursors.Arrow;
            }

        }

        private void ToLanguageComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            SetToFile();
        }

        private void AllFilesButton_Checked(object sender, RoutedEventArgs e)
        {
            // Checking collects the source folder's other files as targets. Unchecking empties the
            // list, so Translate goes back to the single to-file path.
            SetAllToFiles();
        }

        private void AllFilesButton_Unchecked(object sender, RoutedEventArgs e)
        {
            ClearAllToFiles();
        }
    }
}
