/*
 * A WPF window that edits a practice lesson's name, local name and ordered list of chapter
 * strings. The constructor only stores its arguments; Window_Loaded copies the lesson into the
 * _chapters collection, which the list box shows, so every edit works on that copy. The OK handler
 * validates the name and only then writes the name, local name and chapters back to the lesson and
 * closes with a true dialog result. One popup serves both adding and editing chapters, and
 * _editChapter and _index record which slot its text goes to. Other handlers reorder, delete,
 * import chapters from a file, strip Latin letters, translate the selected chapter and toggle
 * spell checking.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Threading;

using TypingTutor.Utils;
using TypingTutor.Controls;
using TypingTutor.Models;
using System.Windows.Markup;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for PracticeEditorView.xaml
    /// </summary>
    public partial class PracticeEditorView : Window
    {
        /// <summary>
        /// Lesson being edited; its properties change only when AddButon_Click passes validation.
        /// </summary>
        private PracticeLesson _lesson;
        /// <summary>
        /// Slot where the popup inserts a new chapter; -1 means append at the end. Only
        /// NewButton_Click sets it.
        /// </summary>
        private int _index = -1;
        /// <summary>
        /// Language tag for the chapter text box's spell checker; null, empty or whitespace turns
        /// the toggle back off.
        /// </summary>
        private string _languageCode;
        /// <summary>
        /// Working copy of the lesson's chapters, set as the list box's ItemsSource on load.
        /// </summary>
        private ObservableCollection<string> _chapters = new();
        /// <summary>
        /// Optional; when null, translation shows a hint message instead of translating.
        /// </summary>
        private TranslationUtils _translationUtils;
        /// <summary>
        /// Index of the chapter the popup replaces, or -1 when the popup adds a new one.
        /// NewButton_Click and EditButton_Click set it before opening the popup.
        /// </summary>
        private int _editChapter = -1;
        private bool _isUpdate;
        /// <summary>
        /// Default button captions, replaced by the StrAdd and StrUpdate resources when these are
        /// found.
        /// </summary>
        private string _addLabel = "Add";
        private string _updateLabel = "Update";
        /// <summary>
        /// Only stores state; the lists and labels are filled later in Window_Loaded.
        /// </summary>
        public PracticeEditorView(PracticeLesson practice, FontFamily fontFamily,
                                  string languageCode, bool isUpdate = false,
                                  TranslationUtils translationUtils = null)
        {
            InitializeComponent();
            _lesson = practice;
            localTextBox.FontFamily = fontFamily;
            chaptersListBox.FontFamily = fontFamily;
            chapterTextBox.FontFamily = fontFamily;
            _languageCode = languageCode;
            _translationUtils = translationUtils;
            _isUpdate = isUpdate;
        }

        public ObservableCollection<string> Chapers
        {
            get => _chapters;
            set => _chapters = value;
        }
        /// <summary>
        /// Runs on Window_Loaded. It clears the working copy first, so chapters are never
        /// duplicated, then refills it from the lesson. The OK button shows the update caption only
        /// when the window was opened with isUpdate set.
        /// </summary>
        private void InitializeProperties()
        {
            nameTextBox.Text = _lesson.LessonName;
            localTextBox.Text = _lesson.LocalName;
            Chapers.Clear();
            foreach (string? item in _lesson.Chapters)
            {
                Chapers.Add(item);
            }

            chaptersListBox.ItemsSource = Chapers;

            // TryFindResource returns null for a missing key, so the built-in caption stays.
            var ss = TryFindResource("StrUpdate");
            if (ss != null)
            {
                _updateLabel = ss.ToString();
            }
            var aa = TryFindResource("StrAdd");
            if (aa != null)
            {
                _addLabel = aa.ToString();
            }
            if (_isUpdate == true)
                okButon.Content = _updateLabel;

        }
        /// <summary>
        /// Turns on spell checking for the chapter text box in the stored language. With no
        /// language it unchecks the toggle button, which in turn raises its Unchecked handler. A
        /// malformed tag makes GetLanguage throw; the error is shown as a toast, but spell checking
        /// stays enabled.
        /// </summary>
        private void SetSpellCheck()
        {

            if (string.IsNullOrWhiteSpace(_languageCode) == false && chapterTextBox != null)
            {
                chapterTextBox.SpellCheck.IsEnabled = true;
                try
                {
                    chapterTextBox.Language = System.Windows.Markup.XmlLanguage.GetLanguage(_languageCode);
                }
                catch (Exception ex)
                {
                    Toast.Show(ex);
                }
            }
            else
            {
                spellCheckButton.IsChecked = false;
            }
        }
        private void UnSetSpellCheck()
        {

            if (chapterTextBox != null)
            {
                chapterTextBox.SpellCheck.IsEnabled = false;
            }
        }
        /// <summary>
        /// Asks for confirmation, then strips ASCII letters from every chapter in place. Assigning
        /// through the indexer replaces each item, so the list box refreshes without being rebound.
        /// </summary>
        private void RemoveEnglish()
        {
            string msg = AppUtils.GetLocalString("StrAreYouSure", "Are you sure");
            msg = msg + " " + AppUtils.GetLocalString("StrDeleteItem", "Are you sure you want to delete") +
                    " English " + AppUtils.GetLocalString("StrWords", "Words") + "?";
            // Chapters are changed only when the dialog result is Yes. Any other result
            // cancels.
            if (MessageView.Show(this, msg, MessageTypes.Question) != MessageResults.Yes)
            {
                return;
            }
            for (int i = 0; i < _chapters.Count; i++)
            {
                // Each chapter is judged on its own, so a chapter that is mostly English is kept
                // and reported while the others are still stripped.
                _chapters[i] = RemoveEnglishText(_chapters[i]);
            }
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);

        }
        /// <summary>
        /// Counts ASCII letters and, if they make up at least half the text, returns it unchanged.
        /// Otherwise it deletes every run of them and leaves spaces and other characters in place.
        /// </summary>
        private string RemoveEnglishText(string text)
        {
            // The lazy quantifier makes each match exactly one letter, so the match count equals
            // the number of letters.
            string key = "[a-z]+?";
            // Integer division: for "ab дежз" (length 7) max is 3 and n is 2, so "ab" is removed
            // and " дежз" is returned; for "abc де" (length 6) n equals max 3 and the text is
            // kept. Empty text gives 0 >= 0 and also returns early.
            int max = text.Length / 2;
            int n = Regex.Matches(text, key, RegexOptions.IgnoreCase | RegexOptions.Singleline).Count;
            if (n >= max)
            {
                Toast.Show("Looks like this is a English lesson", false);
                return text;
            }
            key = @"[a-z]+";
            return Regex.Replace(text, key, "", RegexOptions.IgnoreCase | RegexOptions.Singleline);

        }
        /// <summary>
        /// Replaces the selected chapter with its translation, trimmed, at the same index. With
        /// keys true it uses TranslateKeyText, otherwise TranslateText.
        /// </summary>
        private void TranslateText(bool keys = false)
        {
            if (chaptersListBox.SelectedItem == null)
            {
                return;
            }
            Cursor = Cursors.Wait;
            try
            {
                // This return happens inside the try block, so the finally block still restores
                // the cursor.
                if (_translationUtils == null)
                {
                    string msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");

                    msg = msg + " " + AppUtils.GetLocalString("StrFrom", "From");
                    msg = msg + " " + AppUtils.GetLocalString("StrCourse", "Course");
                    msg = msg + " " + AppUtils.GetLocalString("StrWindow", "Window");
                    MessageView.Show(this, msg, MessageTypes.Message);
                    return;
                }

                if (keys == true)
                {
                    _editChapter = chaptersListBox.SelectedIndex;
                    var key = chaptersListBox.SelectedItem.ToString();
                    string text = _translationUtils.TranslateKeyText(key);
                    // RemoveAt followed by Insert puts the new text at the same position in the
                    // list.
                    Chapers.RemoveAt(_editChapter);
                    Chapers.Insert(_editChapter, text.Trim());
                }
                else
                {
                    _editChapter = chaptersListBox.SelectedIndex;
                    var key = chaptersListBox.SelectedItem.ToString();
                    string text = _translationUtils.TranslateText(key);
                    Chapers.RemoveAt(_editChapter);
                    Chapers.Insert(_editChapter, text.Trim());
                }
            }
            catch (Exception ex)
            {
                // Translation errors are shown as a message; the chapter keeps its old text
                // because the collection changes only after translation succeeds.
                MessageView.Show(this, ex.Message, MessageTypes.Message);
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }
        /// <summary>
        /// Toggles between the maximized and normal states.
        /// </summary>
        private void AdjustWindowSize()
        {
            if (WindowState == WindowState.Maximized)
            {
                WindowState = WindowState.Normal;
                return;
            }
            WindowState = WindowState.Maximized;
        }
        #region Event handlres
        /// <summary>
        /// Only the left button acts: a double-click toggles maximize, and a single press starts
        /// DragMove, which needs the left button to be held down.
        /// </summary>
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == System.Windows.Input.MouseButton.Left)
            {
                if (e.ClickCount == 2)
                {
                    AdjustWindowSize();
                    return;
                }
                DragMove();
            }
        }
        private void MaximizeButton_Click(object sender, RoutedEventArgs e)
        {
            AdjustWindowSize();
        }
        private void MinimizeButton_Click(object sender, RoutedEventArgs e)
        {
            WindowState = WindowState.Minimized;
        }
        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }
        /// <summary>
        /// Opens the context menu attached to the clicked element at the mouse pointer.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            ContextMenu menu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (menu != null)
            {
                menu.Placement = System.Windows.Controls.Primitives.PlacementMode.MousePoint;
                menu.PlacementTarget = sender as UIElement;
                menu.IsOpen = true;
            }

        }
        /// <summary>
        /// Marking the event handled stops the mouse-up from bubbling further after the menu opens.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }
        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                HelpView.ShowHelp("Practice Editor");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// OK handler. An empty or whitespace-only name is rejected. Non-ASCII characters are
        /// rejected next. Then the name may hold only ASCII letters, whitespace and underscores, so
        /// "Home Row" passes and "Row-2" fails; both checks show the same message.
        /// </summary>
        private void AddButon_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(nameTextBox.Text))
                {
                    var msg = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
                    MessageView.Show(this, msg, Utils.MessageTypes.Message);
                    return;
                }
                if (Regex.IsMatch(nameTextBox.Text, @"[^\x00-\x7F]+", RegexOptions.IgnoreCase))
                {
                    var msg = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
                    MessageView.Show(this, msg, MessageTypes.Message);
                    return;
                }
                if (Regex.IsMatch(nameTextBox.Text, @"^[a-zA-Z\s_]+$") == false)
                {
                    var msg = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
                    MessageView.Show(this, msg, MessageTypes.Message);
                    return;
                }

                // Trimming happens after validation, so "  Home Row " is accepted and stored as
                // "Home Row". The local name is not validated.
                _lesson.LessonName = nameTextBox.Text.Trim();
                _lesson.LocalName = localTextBox.Text.Trim();
                // The lesson's chapter list is refilled rather than replaced, so it keeps the same
                // list object.
                _lesson.Chapters.Clear();
                foreach (string? item in _chapters)
                {
                    _lesson.Chapters.Add(item);
                }
                DialogResult = true;
                Close();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Shared by the new and insert commands. Only the insert menu records the selected index;
        /// with nothing selected that index is -1, so the chapter is appended.
        /// </summary>
        private void NewButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _editChapter = -1;
                _index = -1;
                if (sender == insertMenu)
                {
                    _index = chaptersListBox.SelectedIndex;
                }

                chapterTextBox.Text = string.Empty;
                // The caption is reset on each opening because EditButton_Click sets the same
                // button to the update caption.
                addChapterButton.Content = AppUtils.GetLocalString("StrAdd", "Add");
                chapterPopup.IsOpen = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Loads the selected chapter into the popup and records its index, so
        /// AddChapterButton_Click replaces it instead of adding.
        /// </summary>
        private void EditButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (chaptersListBox.SelectedItem == null)
                {
                    return;
                }
                _editChapter = chaptersListBox.SelectedIndex;
                chapterTextBox.Text = chaptersListBox.SelectedItem.ToString();
                addChapterButton.Content = AppUtils.GetLocalString("StrUpdate", "Update");
                chapterPopup.IsOpen = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Removes the selected chapter from the working copy only; the lesson changes when OK is
        /// pressed.
        /// </summary>
        private void DeleteButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (chaptersListBox.SelectedItem == null)
                {
                    return;
                }

                Chapers.RemoveAt(chaptersListBox.SelectedIndex);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Whitespace-only text returns early and leaves the popup open. Otherwise an edit index
        /// wins over an insert index, and with neither set the text is appended. The text is stored
        /// untrimmed.
        /// </summary>
        private void AddChapterButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(chapterTextBox.Text))
                {
                    return;
                }
                if (_editChapter > -1)
                {
                    Chapers.RemoveAt(_editChapter);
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
        /// <summary>
        /// Swaps the selected chapter with the one above it and keeps it selected; the first item
        /// stays where it is.
        /// </summary>
        private void UpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (chaptersListBox.SelectedItem == null)
                {
                    return;
                }

                string? chapter = (string)chaptersListBox.SelectedItem;
                int index = chaptersListBox.SelectedIndex;
                if (index > 0)
                {
                    Chapers.RemoveAt(index);
                    Chapers.Insert(index - 1, chapter);
                    chaptersListBox.SelectedIndex = index - 1;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }

        }
        private void DownButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (chaptersListBox.SelectedItem == null)
                {
                    return;
                }

                string? chapter = (string)chaptersListBox.SelectedItem;
                int index = chaptersListBox.SelectedIndex;
                // Reaching here means an item is selected, so the index is never -1. This guard
                // only stops moving the last item.
                if (index < Chapers.Count - 1)
                {
                    Chapers.RemoveAt(index);
                    Chapers.Insert(index + 1, chapter);
                    chaptersListBox.SelectedIndex = index + 1;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Reads the chosen file whole and splits it by the delimiter from the import dialog.
        /// "Newline" and "Tab" map to those characters; any other string counts each of its
        /// characters as a separator, so ",;" splits on either character.
        /// </summary>
        private void ImportButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ImportArgs args = new();
                var import = new ImportView(args)
                {
                    Owner = this
                };

                bool? retVal = import.ShowDialog();
                if (retVal == true)
                {
                    string text;
                    string[] items;
                    using (var sr = new System.IO.StreamReader(args.ImportPath))
                    {
                        text = sr.ReadToEnd();
                    }

                    if (args.Delimiter == "Newline")
                    {
                        // Splitting on \n alone leaves \r at the ends of CRLF lines; the Trim
                        // below removes it.
                        items = text.Split("\n".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    }
                    else if (args.Delimiter == "Tab")
                    {
                        items = text.Split("\t".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    }
                    else
                    {
                        items = text.Split(args.Delimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    }

                    // Whitespace-only pieces are skipped, and the rest are trimmed and appended
                    // after the existing chapters.
                    foreach (var item in items)
                    {
                        if (!string.IsNullOrWhiteSpace(item))
                        {
                            Chapers.Add(item.Trim());
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Clears Owner while closing; any exception here is ignored so that closing goes ahead.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                if (this != null)
                {
                    Owner = null;//important for gc
                }
            }
            catch { }
        }
        /// <summary>
        /// Closes the popup without saving; _editChapter and _index stay set until the popup is
        /// opened again.
        /// </summary>
        private void ClosePopupButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                chapterPopup.IsOpen = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Wraps RemoveEnglish so that any exception is shown as a message.
        /// </summary>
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
        /// <summary>
        /// Translates the selected chapter with TranslateKeyText.
        /// </summary>
        private void TranlateKeys_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                TranslateText(true);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Translates the selected chapter with TranslateText.
        /// </summary>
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
        /// Enables spell checking when the toggle is checked; SetSpellCheck may uncheck the toggle
        /// again.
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
        /// <summary>
        /// Disables spell checking when the toggle is unchecked, which includes when SetSpellCheck
        /// unchecks it.
        /// </summary>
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
        #endregion
    }
}
