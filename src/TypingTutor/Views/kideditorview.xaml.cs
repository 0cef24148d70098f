/*
 * A WPF window edits a kids lesson: its name, its local name and an ordered list of chapters, each
 * holding text and an optional image picked from a shared image list. When the window loads, the
 * lesson's chapters are passed through Clone into a working collection bound to the list box, and
 * all list edits act on that collection. The lesson's own name fields and chapter list are
 * rewritten only when the add/update button passes validation, which also closes the window with
 * DialogResult true. A popup edits one chapter at a time, using the fields _chapter, _index and
 * _editChapterIndex that the new, insert and edit handlers set and AddChapterButton_Click reads.
 * Other tools import chapters from a delimited file, strip Latin letters, translate through
 * TranslationUtils and toggle spell check by language code.
 */
using System.Collections.ObjectModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Text.RegularExpressions;
using System;
using System.Linq;
using TypingTutor.Utils;
using TypingTutor.Models;
using MessageBox = System.Windows.MessageBox;

namespace TypingTutor.Views;

public partial class KidEditorView
{
    /// <summary>
    /// Lesson being edited; it is written back only in AddButon_Click.
    /// </summary>
    KidLesson? _lesson;
    /// <summary>
    /// Chapter open in the popup for updating; null means the popup's add button creates a new
    /// chapter.
    /// </summary>
    KidChapter? _chapter;
    /// <summary>
    /// Position where a new chapter is inserted; -1 appends it at the end.
    /// </summary>
    int _index = -1;
    /// <summary>
    /// Working chapter list shown by chaptersListBox.
    /// </summary>
    ObservableCollection<KidChapter> _chapters = new ObservableCollection<KidChapter>();
    string _languageCode;
    TranslationUtils _translationUtils;
    /// <summary>
    /// Fallback labels, replaced in InitializeProperties when the StrAdd and StrUpdate resources
    /// are found.
    /// </summary>
    string _addLabel = "Add";
    string _updateLabel = "Update";
    ObservableCollection<ImageResource> _imageSources;
    /// <summary>
    /// Index of the chapter being updated; AddChapterButton_Click replaces the item at this index.
    /// </summary>
    int _editChapterIndex = -1;
    /// <summary>
    /// When true, the OK button shows the update label instead of its default content.
    /// </summary>
    bool _isUpdate = false;
    
    /// <summary>
    /// translationUtils may be null; TranslateText then shows a message instead of translating.
    /// _languageCode is assigned before the spell check button is checked because checking it can
    /// raise Checked, whose handler reads the language code.
    /// </summary>
    public KidEditorView(KidLesson kidsLesson,
        ObservableCollection<ImageResource> imageSources,
        System.Windows.Media.FontFamily fontFamily, string languageCode, 
        bool isUpdate = false, TranslationUtils? translationUtils = null)
    {
        InitializeComponent();
        _lesson = kidsLesson;
        localTextBox.FontFamily = fontFamily;
        chaptersListBox.FontFamily = fontFamily;
        _languageCode = languageCode;
        spellCheckButton.IsChecked = true;
        _translationUtils = translationUtils;
        _imageSources = imageSources;
        _isUpdate = isUpdate;
    }

    /// <summary>
    /// Exposes the working chapter list; the list box is bound to it once, in InitializeProperties.
    /// </summary>
    public ObservableCollection<KidChapter> Chapers
    {
        get { return _chapters; }
        set { _chapters = value; }
    }

    /// <summary>
    /// Runs from Window_Loaded, so it fills the controls only after they exist. A chapter's image
    /// URI is set only when its image name is in the image list and the file is on disk. Resource
    /// labels that can't be found leave the defaults in place.
    /// </summary>
    private void InitializeProperties()
    {
        nameTextBox.Text = _lesson.LessonName;
        localTextBox.Text = _lesson.LocalName;
        Chapers.Clear();
        foreach (var _chapter in _lesson.Chapters)
        {
            var chapter = _chapter.Clone();
            var imageInfo = _imageSources.FirstOrDefault(q => q.ImageName == chapter.ImageName);
            if(imageInfo != null && File.Exists(imageInfo.ImagePath))
            {
                chapter.ImageUri = chapter.GetImageUri(imageInfo.ImagePath);
            }
            Chapers.Add(chapter);
        }
        chaptersListBox.ItemsSource = Chapers;
        imageComboBox.ItemsSource = _imageSources;
        var title = TryFindResource("StrUpdate");
        if (title != null)
            _updateLabel = title.ToString();
        var label = TryFindResource("StrAdd");
        if(label != null)
            _addLabel = label.ToString();
        if(_isUpdate)
        {
            okButon.Content = _updateLabel;
        }
    }

    /// <summary>
    /// Needs a non-blank language code. An invalid code makes GetLanguage throw, which is shown as
    /// a toast while spell check stays enabled. With no code, the button is unchecked again, which
    /// runs UnSetSpellCheck through the Unchecked handler.
    /// </summary>
    private void SetSpellCheck()
    {
        if (!string.IsNullOrWhiteSpace(_languageCode) &&
            chapterTextBox != null)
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
    /// Sets the chapter's ImageUri and returns it. Unlike InitializeProperties, it does not check
    /// that the file exists. It returns null when no image has a matching name, including when
    /// ImageName is null.
    /// </summary>
    private Uri GetImageUri(KidChapter chapter)
    {
        var imageInfo = _imageSources.FirstOrDefault(q => q.ImageName == chapter.ImageName);
        if (imageInfo != null)
        {
            return chapter.ImageUri = chapter.GetImageUri(imageInfo.ImagePath);
        }
        return null;
    }

    /// <summary>
    /// Asks for confirmation, then strips letters from every chapter's text in place.
    /// </summary>
    private void RemoveEnglish()
    {
        string message = AppUtils.GetLocalString("StrAreYouSure", "Are you sure");
        message = message + " " + AppUtils.GetLocalString("StrDeleteItem", "Are you sure you want to delete") + " English " + AppUtils.GetLocalString("StrWords", "Words") + "?";
        var mRes = MessageView.Show(this, message, MessageTypes.Question);
        if (mRes != MessageResults.Yes)
            return;

        for (var i = 0; i < _chapters.Count; i++)
        {
            _chapters[i].Text = RemoveEnglishText(_chapters[i].Text);
        }

        Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
    }

    /// <summary>
    /// The lazy pattern matches one letter at a time, so the count is the number of ASCII letters
    /// in either case. If that count reaches half the text length, the text is treated as English
    /// and returned unchanged. For example, "Hello" has length 5, so the threshold is 2, and 5
    /// letters meets it. Empty text gives 0 against 0, so it is also returned unchanged. Otherwise
    /// all runs of letters are deleted, and the spaces and other characters around them are kept.
    /// </summary>
    private string RemoveEnglishText(string text)
    {
        string regexPattern = @"[a-z]+?";
        int wordCount = text.Length / 2; // rough estimate of no of words in text/
        if(Regex.Matches(text, regexPattern, RegexOptions.Singleline | RegexOptions.IgnoreCase).Count >= wordCount)
        {
            Toast.Show("Looks like this is a English lesson", false);
            return text;
        }
        regexPattern = @"[a-z]+";
        var res = Regex.Replace(text, regexPattern, "", RegexOptions.Singleline | RegexOptions.IgnoreCase);

        return res;
    }

    /// <summary>
    /// Works only on the selected chapter and shows a wait cursor until the work ends. Errors are
    /// shown as a message rather than thrown.
    /// </summary>
    private void TranslateText()
    {
        if (chaptersListBox.SelectedItem == null)
            return;
        Cursor = Cursors.Wait;
        try
        {
            if (_translationUtils == null)
            {
                string message = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                message = message + " " + AppUtils.GetLocalString("StrFrom", "From");
                message = message + " " + AppUtils.GetLocalString("StrCourse", "Course");
                message = message + " " + AppUtils.GetLocalString("StrWindow", "Window");
                MessageView.Show(this, message, MessageTypes.Message);
                return;
            }
            // The translated chapter is removed and reinserted at the same index so the collection
            // raises change events and the list box redraws it. The selection is then restored.
            _editChapterIndex = chaptersListBox.SelectedIndex;
            var _chapter = (KidChapter)chaptersListBox.SelectedItem;
            var origLang = _chapter.Text;
            var translatedText = _translationUtils.TranslateText(origLang);
            _chapter.Text = translatedText;
            var index = Chapers.IndexOf(_chapter);
            if (index >= 0)
            {
                Chapers.Remove(_chapter);
                Chapers.Insert(index, _chapter);
                chaptersListBox.SelectedIndex = index;
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex.Message, MessageTypes.Message);
        }
        finally
        {
            Cursor = Cursors.Arrow;
        }
    }

    /// <summary>
    /// Toggles between maximized and normal.
    /// </summary>
    void AdjustWindowSize()
    {
        if (WindowState == WindowState.Maximized)
        {
            WindowState = WindowState.Normal;
        }
        else
        {
            WindowState = WindowState.Maximized;
        }
    }
    #region EventHandlers
    /// <summary>
    /// A double left-click toggles maximize; a single left-press drags the window.
    /// </summary>
    void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
    {
        if (e.ChangedButton == MouseButton.Left)
        {
            if (e.ClickCount == 2)
                AdjustWindowSize();
            else
                DragMove();
        }
    }
    void MaximizeButton_Click(object sender, RoutedEventArgs e)
    {
        AdjustWindowSize();
    }

    void MinimizeButton_Click(object sender, RoutedEventArgs e)
    {
        WindowState = WindowState.Minimized;
    }

    void CloseButton_Click(object sender, RoutedEventArgs e)
    {
        Close();
    }

    /// <summary>
    /// Opens the button's attached context menu below the button itself.
    /// </summary>
    private void MenuButton_Click(object sender, RoutedEventArgs e)
    {
        var menu = ContextMenuService.GetContextMenu(sender as DependencyObject);
        if (menu == null)
            return;

        menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
        menu.PlacementTarget = sender as UIElement;
        menu.IsOpen = true;
    }

    /// <summary>
    /// Marks the event handled so the mouse-up does not travel further after the menu opens.
    /// </summary>
    private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
    {
        MenuButton_Click(sender, e);
        e.Handled = true;
    }

    private void Window_Loaded(object sender, RoutedEventArgs e)
    {
        InitializeProperties();
    }

   private void HelpButton_Click(object sender, RoutedEventArgs e)
   {
        try
        {
            HelpView.ShowHelp("Kids Editor");
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
   }
    #endregion

    #region ButtonEvents
    /// <summary>
    /// Both names are required. The lesson name may contain only ASCII letters, digits, whitespace
    /// and underscores, so "Fruits 2" passes while "Fruits-2" or a non-ASCII name is rejected. Only
    /// after the checks pass are the name fields and the working chapter list copied into the
    /// lesson, in the current list order.
    /// </summary>
    private void AddButon_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            if (string.IsNullOrWhiteSpace(localTextBox.Text))
            {
                string message = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
                MessageView.Show(this, message, MessageTypes.Message);
                return;
            }
            if (string.IsNullOrWhiteSpace(nameTextBox.Text))
            {
                string message = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
                MessageView.Show(this, message, MessageTypes.Message);
                return;
            }
            if (Regex.IsMatch(nameTextBox.Text, @"[^\x00-\x7F]+", RegexOptions.IgnoreCase))
            {
                string message = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
                MessageView.Show(this, message, MessageTypes.Message);
                return;
            }
            if(!Regex.IsMatch(nameTextBox.Text, @"^[a-zA-Z0-9\s_]+$"))
            {
                string message = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
                MessageView.Show(this, message, MessageTypes.Message);
                return;
            }
            _lesson.LessonName = nameTextBox.Text;
            _lesson.LocalName = localTextBox.Text;
            _lesson.Chapters.Clear();
            foreach (var item in _chapters)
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
    /// Resets the popup for a new chapter. When opened from the insert menu, _index takes the
    /// selected index, so the new chapter goes before the selected one. With nothing selected the
    /// index is -1, so the chapter is appended.
    /// </summary>
    private void NewButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            _chapter = null;
            _index = -1;
            _editChapterIndex = -1;
            if (sender == insertMenu)
            {
                _index = chaptersListBox.SelectedIndex;
            }
            chapterTextBox.Text = string.Empty;
            addChapterButton.Content = AppUtils.GetLocalString("StrAdd", "Add");
            chapterPopup.IsOpen = true;
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// The local _chapter shadows the field; it is copied to this._chapter so
    /// AddChapterButton_Click takes the update path at _editChapterIndex.
    /// </summary>
    private void EditButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            if (chaptersListBox.SelectedItem == null)
                return;
            _editChapterIndex = chaptersListBox.SelectedIndex;
            var _chapter = (KidChapter)chaptersListBox.SelectedItem;
            chapterTextBox.Text = _chapter.Text;
            imageComboBox.SelectedValue = _chapter.ImageName;
            addChapterButton.Content = AppUtils.GetLocalString("StrUpdate", "Update");
            this._chapter = _chapter;
            chapterPopup.IsOpen = true;
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Removes the selected chapter from the working list only; the lesson changes only if the
    /// window is confirmed.
    /// </summary>
    private void DeleteButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            if (chaptersListBox.SelectedItem == null)
                return;
            Chapers.Remove((KidChapter)chaptersListBox.SelectedItem);
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Moves the selected chapter one place earlier and keeps it selected. The first item stays
    /// where it is.
    /// </summary>
    private void UpButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            if (chaptersListBox.SelectedItem == null)
                return;
            var _chapter = (KidChapter)chaptersListBox.SelectedItem;
            var index = Chapers.IndexOf(_chapter);
            if (index > 0)
            {
                Chapers.Remove(_chapter);
                Chapers.Insert(index - 1, _chapter);
                chaptersListBox.SelectedIndex = index - 1;
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Moves the selected chapter one place later. For example, with three chapters, index 1 moves
    /// to 2, while index 2 is already last and stays.
    /// </summary>
    private void DownButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            if (chaptersListBox.SelectedItem == null)
                return;
            var _chapter = (KidChapter)chaptersListBox.SelectedItem;
            var index = Chapers.IndexOf(_chapter);
            if (index < Chapers.Count - 1)
            {
                Chapers.Remove(_chapter);
                Chapers.Insert(index + 1, _chapter);
                chaptersListBox.SelectedIndex = index + 1;
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Blank text does nothing and leaves the popup open.
    /// </summary>
    private void AddChapterButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            if (string.IsNullOrWhiteSpace(chapterTextBox.Text))
                return;
            // Update path: with no image selected, the image name is cleared. The chapter is
            // removed and reinserted at the same index so the list refreshes.
            if (_chapter != null)
            {
                _chapter.Text = chapterTextBox.Text;
                if (imageComboBox.SelectedItem != null)
                {
                    _chapter.ImageName = ((ImageResource)imageComboBox.SelectedItem).ImageName;
                }
                else
                {
                    _chapter.ImageName = null;
                }
                _chapter.ImageUri = GetImageUri(_chapter);
                Chapers.RemoveAt(_editChapterIndex);
                Chapers.Insert(_editChapterIndex, _chapter);
            }
            else
            {
                // Add path: the chapter is inserted at _index when it was set from the insert
                // menu, and appended otherwise.
                var chapter = new KidChapter(chapterTextBox.Text, "");
                if (imageComboBox.SelectedItem != null)
                {
                    chapter.ImageName = ((ImageResource)imageComboBox.SelectedItem).ImageName;
                }
                chapter.ImageUri = GetImageUri(chapter);
                if(_index >= 0)
                {
                    Chapers.Insert(_index, chapter);
                }
                else
                {
                    Chapers.Add(chapter);
                }
            }
            chapterPopup.IsOpen = false;
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Reads the whole chosen file. The delimiter "Newline" splits on \n only, and the \r left
    /// behind is removed by Trim. "Tab" splits on tabs. Any other delimiter splits on each of its
    /// characters, so ", " splits on both commas and spaces. Each non-blank piece is appended as a
    /// chapter with no image.
    /// </summary>
    private void ImportButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            var args = new ImportArgs();
            var res = new ImportView(args) { Owner = this }.ShowDialog();
            if (res == true)
            {
                string content;
                using (var stream = new StreamReader(args.ImportPath))
                {
                    content = stream.ReadToEnd();
                }
                string[] word_split;
                if (args.Delimiter == "Newline")
                {
                    word_split = content.Split(new string[] { "\n" }, StringSplitOptions.RemoveEmptyEntries);
                }
                else if (args.Delimiter == "Tab")
                {
                    word_split = content.Split(new string[] { "\t" }, StringSplitOptions.RemoveEmptyEntries);
                }
                else
                {
                    word_split = content.Split(args.Delimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                }
                foreach (var word in word_split)
                {
                    if (!string.IsNullOrWhiteSpace(word))
                    { 
                        Chapers.Add(new KidChapter(word.Trim(), ""));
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
    /// Detaches the window from its owner while closing; any exception this raises is ignored.
    /// </summary>
    private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
    {
        try
        {
            Owner = null;
        }
        catch
        {
        }
    }

    /// <summary>
    /// Selects the image whose name, without its extension, equals the chapter text. The first pass
    /// needs an exact match; the second ignores case and surrounding spaces. For example, "Apple"
    /// matches "Apple.png" in the first pass, and " apple" matches it in the second. A name whose
    /// only dot is its first character keeps its full name. With no match, the selection is left
    /// unchanged.
    /// </summary>
    private void FindResourceButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            bool found = false;
            foreach (var objvalue in imageComboBox.Items)
            {
                var op = (ImageResource)objvalue;
                var imageName = op.ImageName;
                if (op.ImageName.LastIndexOf('.') > 0)
                {
                    imageName = op.ImageName.Substring(0, op.ImageName.LastIndexOf('.'));
                }
                if (imageName == chapterTextBox.Text)
                {
                    imageComboBox.SelectedItem = objvalue;
                    found = true;
                    break;
                }
            }
            if (found == false)
            {
                foreach (var objvalue in imageComboBox.Items)
                {
                    var op = (ImageResource)objvalue;
                    var imageName = op.ImageName;
                    if (op.ImageName.LastIndexOf('.') > 0)
                    {
                        imageName = op.ImageName.Substring(0, op.ImageName.LastIndexOf('.'));
                    }
                    if (imageName.Trim().ToLower() == chapterTextBox.Text.Trim().ToLower())
                    {
                        imageComboBox.SelectedItem = objvalue;
                        break;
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
    /// Looks for the alternate image named after the text plus "1", ignoring case, so "apple"
    /// selects "Apple1.jpg".
    /// </summary>
    private void FindAltResourceButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            foreach (var objvalue in imageComboBox.Items)
            {
                var op = (ImageResource)objvalue;
                var imageName = op.ImageName;
                if (op.ImageName.LastIndexOf('.') > 0)
                {
                    imageName = op.ImageName.Substring(0, op.ImageName.LastIndexOf('.'));
                }
                if (imageName.Trim().ToLower() == chapterTextBox.Text.Trim().ToLower() + "1")
                {
                    imageComboBox.SelectedItem = objvalue;
                    break;
                }
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Clears the image selection, so the next update removes the chapter's image.
    /// </summary>
    private void DeleteResourceButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            imageComboBox.SelectedIndex = -1;
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Closes the popup without applying the text or image.
    /// </summary>
    private void PopupCloseButton_Click(object sender, RoutedEventArgs e)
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
    /// Spell check errors are shown rather than thrown.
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
    #endregion
}
