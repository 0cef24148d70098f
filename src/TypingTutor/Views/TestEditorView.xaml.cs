/*
 * A WPF dialog for editing a TestLesson's names and its ordered list of chapter strings. On Loaded
 * it copies the lesson into an observable collection bound to the list box, and every later edit
 * (popup add, insert or update, delete, reorder, file import, translation, Latin-letter stripping)
 * changes only that copy. Clicking the OK button validates the names and writes the copy back to
 * the lesson before closing with DialogResult true; other ways of closing leave the lesson
 * unchanged. The chapter popup shares _editChapter and _index with the handlers that open it, and
 * these decide where its text lands.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using TypingTutor.Models;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for TestEditorView.xaml
    /// </summary>
    public partial class TestEditorView : Window
    {
        /// <summary>
        /// Written to only by AddButon_Click after validation, so the caller's lesson stays
        /// untouched until then.
        /// </summary>
        TestLesson _lesson;
        /// <summary>
        /// Working copy of the lesson's chapters, bound as the list box's ItemsSource; reordering
        /// and editing happen here.
        /// </summary>
        ObservableCollection<string> _chapters = new();
        /// <summary>
        /// Index of the chapter the popup is updating, or -1 when the popup adds a new one;
        /// AddChapterButton_Click checks it before _index.
        /// </summary>
        int _editChapter = -1;
        /// <summary>
        /// Insert position for a new chapter, set only when the popup was opened from insertMenu;
        /// -1 means append.
        /// </summary>
        int _index = -1;
        string? _languageCode;
        TranslationUtils? _translationUtils = null;

        /// <summary>
        /// Default button captions, replaced by the StrAdd and StrUpdate resources in
        /// InitializeProperties when those exist.
        /// </summary>
        string _addLabel = "Add";
        string _updateLabel = "Update";
        bool _isUpdate;

        public TestEditorView(TestLesson testLesson, System.Windows.Media.FontFamily fontFamily,
                              string languageCode, bool isUpdate = false, TranslationUtils? translationUtils = null)
        {
            InitializeComponent();
            _lesson = testLesson;
            localTextBox.FontFamily = fontFamily;
            chaptersListBox.FontFamily = fontFamily;
            chapterTextBox.FontFamily = fontFamily;
            // Must be assigned before the next line, because checking the toggle raises its
            // Checked handler, which reads the language code.
            _languageCode = languageCode;
            spellCheckButton.IsChecked = true;
            _translationUtils = translationUtils;
            _isUpdate = isUpdate;
        }

        /// <summary>
        /// Hands out the same collection the list box shows; assigning a new one after Loaded does
        /// not rebind the list box.
        /// </summary>
        public ObservableCollection<string> Chapers { get => _chapters; set => _chapters = value; }

        /// <summary>
        /// Runs from Window_Loaded, copies the lesson's names and chapters into the controls,
        /// resolves the localized captions and labels the OK button Update or Add from the
        /// constructor flag.
        /// </summary>
        void InitializeProperties()
        {
            nameTextBox.Text = _lesson.LessonName;
            localTextBox.Text = _lesson.LocalName;
            // Cleared first so a repeated Loaded does not duplicate chapters.
            Chapers.Clear();
            foreach (var lesson in _lesson.Chapters)
            {
                Chapers.Add(lesson);
            }

            chaptersListBox.ItemsSource = Chapers;

            object? lbl = TryFindResource("StrUpdate");
            if (lbl != null)
            {
                _updateLabel = lbl.ToString() ?? "Update";
            }

            lbl = TryFindResource("StrAdd");
            if (lbl != null)
            {
                _addLabel = lbl.ToString() ?? "Add";
            }

            if (_isUpdate)
            {
                okButon.Content = _updateLabel;
            }
            else
            {
                okButon.Content = _addLabel;
            }
        }

        /// <summary>
        /// Enables WPF spell checking on the chapter text box with the language given to the
        /// constructor.
        /// </summary>
        void SetSpellCheck()
        {
            if (!string.IsNullOrWhiteSpace(_languageCode) && chapterTextBox != null)
            {

                chapterTextBox.SpellCheck.IsEnabled = true;
                try
                {
                    // GetLanguage rejects a malformed language tag; the exception is only shown as
                    // a toast and spell checking stays enabled.
                    chapterTextBox.Language =
                        System.Windows.Markup.XmlLanguage.GetLanguage(_languageCode);
                }
                catch (Exception ex) { Toast.Show(ex); }
                return;
            }
            // With no language code the toggle is reset, which raises its Unchecked handler and
            // disables spell checking again.
            this.spellCheckButton.IsChecked = false;
        }

        void UnSetSpellCheck()
        {
            if (chapterTextBox != null)
            {
                chapterTextBox.SpellCheck.IsEnabled = false;
            }
        }

        /// <summary>
        /// Asks for confirmation and then removes Latin letters from every chapter in the working
        /// copy, in place.
        /// </summary>
        void RemoveEnglish()
        {
            string s;

            s = AppUtils.GetLocalString("StrAreYouSure", "Are you sure");
            s += " " + AppUtils.GetLocalString("StrDeleteItem", "Are you sure you want to delete") + " English" + " " +
                AppUtils.GetLocalString("StrWords", "Words") + "?";

            MessageResults rv = MessageView.Show(this, s, MessageTypes.Question);

            if (rv != MessageResults.Yes)
            {
                return;
            }

            for (int i = 0; i < _chapters.Count; i++)
            {
                // Assigning by index raises a replace notification, so the list box shows the new
                // text.
                _chapters[i] = RemoveEnglishText(_chapters[i]);
            }

            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }

        /// <summary>
        /// Removes Latin letters from one chapter unless they make up at least half its length. The
        /// lazy pattern matches one letter at a time, so the match count equals the letter count.
        /// Example: a 10-character text with 3 letters gives tsl 5, 3 &lt; 5, and the letters are
        /// removed; "abcd" gives tsl 2 and 4 matches, so it comes back unchanged. An empty string
        /// gives 0 ≥ 0 and is also returned as is.
        /// </summary>
        string RemoveEnglishText(string text)
        {
            string pattern = @"[a-z]+?"; // English[a-z]
            int tsl = text.Length / 2; // Half text length

            var matches = System.Text.RegularExpressions.Regex.Matches(text, pattern,
                          System.Text.RegularExpressions.RegexOptions.IgnoreCase |
                          System.Text.RegularExpressions.RegexOptions.Singleline);
            if (matches.Count >= tsl) // If English characters are appear half or more
            {
                Toast.Show("Looks like this is a English lesson", false);
                return text;
            }

            // Greedy here so each run of letters goes in one replacement; IgnoreCase also removes
            // upper-case letters.
            pattern = "[a-z]+";
            return System.Text.RegularExpressions.Regex.Replace(text, pattern, "", // Replace one or more English lowercase
                       System.Text.RegularExpressions.RegexOptions.IgnoreCase |
                       System.Text.RegularExpressions.RegexOptions.Singleline);
        }

        /// <summary>
        /// Replaces the selected chapter with its translation, using the TranslationUtils passed to
        /// the constructor; without one it only shows a message.
        /// </summary>
        void TranslateText()
        {
            if (chaptersListBox.SelectedItem == null)
            {
                return;
            }
            this.Cursor = Cursors.Wait;
            try
            {
                if (_translationUtils == null)
                {
                    string s = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                    s += " " + AppUtils.GetLocalString("StrFrom", "From");
                    s += " " + AppUtils.GetLocalString("StrCourse", "Course");
                    s += " " + AppUtils.GetLocalString("StrWindow", "Window");
                    MessageView.Show(this, s);
                    return;
                }
                // Read before the list is modified, because removing the selected item clears the
                // selection.
                _editChapter = chaptersListBox.SelectedIndex;
                string text = chaptersListBox.SelectedItem.ToString() ?? string.Empty;
                string trans = _translationUtils.TranslateText(text);
             
                Chapers.RemoveAt(_editChapter);
                // The translation goes back at the same index, so the chapter keeps its position.
                Chapers.Insert(_editChapter, trans.Trim());
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex.Message);
            }
            finally
            {
                // In finally so the wait cursor is reset even after an early return or an error.
                this.Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Toggles between maximized and normal for the custom title bar.
        /// </summary>
        void AdjustWindowSize()
        {
            if (this.WindowState == WindowState.Maximized)
            {
                this.WindowState = WindowState.Normal;
                return;
            }
            this.WindowState = WindowState.Maximized;
        }

        // Title bar related EVENT HANDLERS ///////////////////

        //-----
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                // A double click toggles maximize; a single press starts a window drag, and
                // DragMove needs the left button to be down.
                if (e.ClickCount == 2)
                {
                    AdjustWindowSize();
                }
                else
                {
                    this.DragMove();
                }
            }
        }

        //-----
        private void MaximizeButton_Click(object sender, RoutedEventArgs e)
        {
            AdjustWindowSize();
        }

        //-----
        private void MinimizeButton_Click(object sender, RoutedEventArgs e)
        {
            this.WindowState = WindowState.Minimized;
        }

        //-----
        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
        // Other EVENT HANDLERS ///////////////////

        //-----
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            this.InitializeProperties();
        }

        //-----
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            // The menu is attached to the button itself, so it is looked up on the sender.
            ContextMenu? menu = ContextMenuService.GetContextMenu(sender as DependencyObject);

            if (menu == null)
            {
                return;
            }
            menu.Placement = System.Windows.Controls.Primitives.PlacementMode.MousePoint; // Open near mouse position
            menu.PlacementTarget = sender as UIElement;
            menu.IsOpen = true;
        }

        //-----
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {

            MenuButton_Click(sender, e);

            // Marked handled so the mouse-up does not travel further up the element tree after the
            // menu opens.
            e.Handled = true;

        }

        //-----
        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                HelpView.ShowHelp("Tests Editor");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        //-----
        private void AddButon_Click(object sender, RoutedEventArgs e)
        {
            // Validates and commits the edits. Both names must be non-blank, and the lesson name
            // may hold only ASCII letters, digits, whitespace and underscores.
            try
            {
                if (string.IsNullOrWhiteSpace(this.localTextBox.Text))
                {
                    string s = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
                    MessageView.Show(this, s);
                    return;
                }
                if (string.IsNullOrWhiteSpace(this.nameTextBox.Text))
                {
                    string s = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
                    MessageView.Show(this, s);
                    return;
                }
                if (System.Text.RegularExpressions.Regex.IsMatch(nameTextBox.Text, // Allow only English chars
                                 @"[^\x00-\x7F]+", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
                {
                    string s = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
                    MessageView.Show(this, s);
                    return;
                }
                // Anchored, so a single other character anywhere in the name rejects it.
                if (!System.Text.RegularExpressions.Regex.IsMatch(this.nameTextBox.Text, @"^[a-zA-Z0-9\s_]+$"))
                {
                    string s = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
                    MessageView.Show(this, s);
                    return;
                }
                _lesson.LessonName = this.nameTextBox.Text.Trim();
                _lesson.LocalName = this.localTextBox.Text.Trim();
                // The lesson's chapter list is cleared and refilled instead of replaced, so it
                // keeps the same list instance.
                _lesson.Chapters.Clear();
                foreach (string wrd in _chapters)
                {
                    _lesson.Chapters.Add(wrd);
                }
                // Setting DialogResult ends ShowDialog and returns true to the caller.
                this.DialogResult = true;
                this.Close();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        //-----
        private void NewButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Both indexes are reset so that state left by an earlier edit, insert or
                // translation cannot redirect the new chapter.
                _editChapter = -1;
                _index = -1;
                if (sender == insertMenu)
                {
                    // With nothing selected this is -1, and the chapter is appended instead.
                    _index = chaptersListBox.SelectedIndex;
                }

                chapterTextBox.Text = string.Empty;
                addChapterButton.Content = _addLabel;
                chapterPopup.IsOpen = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        //-----
        private void EditButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (chaptersListBox.SelectedItem == null)
                {
                    return;
                }
                // _index is not reset here; AddChapterButton_Click tests _editChapter first, so an
                // update still replaces this entry.
                _editChapter = chaptersListBox.SelectedIndex;
                chapterTextBox.Text = chaptersListBox.SelectedItem.ToString();
                addChapterButton.Content = _updateLabel;
                chapterPopup.IsOpen = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        //-----
        private void DeleteButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (chaptersListBox.SelectedItem == null)
                {
                    return;
                }
                // Removing the selected item also clears the list box selection.
                Chapers.RemoveAt(chaptersListBox.SelectedIndex);
                
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        //-----
        private void AddChapterButton_Click(object sender, RoutedEventArgs e)
        {
            // Puts the popup text into the working list: it replaces the entry at _editChapter,
            // inserts it at _index, or appends it, in that order of precedence. Blank text leaves
            // the popup open and changes nothing.
            try
            {
                if (string.IsNullOrWhiteSpace(chapterTextBox.Text))
                {
                    return;
                }
                if (_editChapter > -1)
                {
                    Chapers.RemoveAt(_editChapter);
                    // Remove then insert at the same index keeps the edited chapter in place.
                    Chapers.Insert(_editChapter, chapterTextBox.Text);
                }
                else if (_index >= 0)
                {
                    Chapers.Insert(_index, chapterTextBox.Text);
                }
                else
                {
                    Chapers.Add(chapterTextBox.Text);
                }
                chapterPopup.IsOpen = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        //-----
        private void UpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Moves the selected chapter one place toward the start; the first item stays put.
                if (chaptersListBox.SelectedItem == null)
                {
                    return;
                }
                string s = (string)chaptersListBox.SelectedItem;
                int i = chaptersListBox.SelectedIndex;
                if (i > 0)
                {
                    Chapers.RemoveAt(i);
                    Chapers.Insert(i - 1, s);
                    // Reselected because the removal cleared the selection, so repeated clicks
                    // keep moving the same chapter.
                    chaptersListBox.SelectedIndex = i - 1;
                }
                
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        //-----
        private void DownButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Mirror of UpButton_Click; the last item stays put.
                if (chaptersListBox.SelectedItem == null)
                {
                    return;
                }
                string s = (string)chaptersListBox.SelectedItem;
                int i = chaptersListBox.SelectedIndex;
                if (i < Chapers.Count - 1)
                {
                    Chapers.RemoveAt(i);
                    Chapers.Insert(i + 1, s);
                    chaptersListBox.SelectedIndex = i + 1;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        //-----
        private void ImportButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The ImportView dialog fills importArgs with a path and a delimiter. Each
                // non-blank piece of the file is trimmed and appended to the chapters.
                ImportArgs importArgs = new();
                ImportView importView = new(importArgs)
                {
                    Owner = this
                };
                bool? result = importView.ShowDialog();
                if (result == true)
                {
                    string s;
                    using (System.IO.StreamReader sr = new(importArgs.ImportPath))
                    {
                        s = sr.ReadToEnd();
                    }
                    string[] tokens;

                    if (importArgs.Delimiter == "Newline")
                    {
                        // Only '\n' is split on; the trailing '\r' of Windows line endings is
                        // removed by the Trim below.
                        tokens = s.Split("\n".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    }
                    else if (importArgs.Delimiter == "Tab")
                    {
                        tokens = s.Split("\t".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    }
                    else
                    {
                        // Any other delimiter string is used as a set of single-character
                        // separators, so each of its characters splits on its own.
                        tokens = s.Split(importArgs.Delimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    }
                    foreach (string tk in tokens)
                    {
                        // RemoveEmptyEntries drops empty pieces only; pieces of pure whitespace
                        // are skipped here.
                        if (!string.IsNullOrWhiteSpace(tk))
                        {
                            Chapers.Add(tk.Trim());
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {// Prevent the minimized window appearing in the TaskBar during the next usage
            try
            {
                if (this != null)
                {
                    // Clearing Owner detaches this window from its owner before it closes.
                    this.Owner = null;
                }
            }
            catch { }
        }

        private void ClosePopupButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Closing the popup leaves _editChapter and _index as they are; the next handler
                // that opens it sets them again.
                chapterPopup.IsOpen = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void RemoveEnglishButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                RemoveEnglish();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TranlateText_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                TranslateText();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Raised by the constructor setting IsChecked as well as by the user.
        /// </summary>
        private void SpellCheckButton_Checked(object sender, RoutedEventArgs e)
        {
            try
            {
                SetSpellCheck();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void SpellCheckButton_Unchecked(object sender, RoutedEventArgs e)
        {
            try
            {
                UnSetSpellCheck();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
    }
}
