/*
 * A WPF dialog that edits a numeric lesson's name, local name and ordered list of chapter strings.
 * The constructor stores the lesson and options, and on Loaded InitializeProperties copies the
 * lesson into the text boxes and into an observable chapter list bound to the list box. The
 * chapter buttons, the popup, translation and import all change that list, not the lesson. Only a
 * valid click on the Add/Update button writes the name, local name and chapters back into the
 * lesson and sets DialogResult to true. _index and _editChapterIndex carry the target position
 * from the button that opens the popup to the popup's confirm handler.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using TypingTutor.Models;
using TypingTutor.Utils;

namespace TypingTutor.Views;

/// <summary>
/// Interaction logic for NumericEditorView.xaml
/// </summary>
public partial class NumericEditorView : Window
{
    /// <summary>
    /// The lesson being edited; of the handlers shown, only AddButon_Click writes to it.
    /// </summary>
    private NumericLesson _lesson;

    /// <summary>
    /// May be null, in which case TranslateText shows a message instead of translating.
    /// </summary>
    private TranslationUtils _translationUtils;

    /// <summary>
    /// Insert position for a new chapter, set only when the insert menu opened the popup; -1 means
    /// append.
    /// </summary>
    private int _index = -1;

    /// <summary>
    /// When true, InitializeProperties puts the update label on the OK button.
    /// </summary>
    private bool _isUpdate;

    /// <summary>
    /// Working copy of the chapters, shown by chaptersListBox and copied into the lesson only on
    /// confirm.
    /// </summary>
    private ObservableCollection<string> _chapters = new ObservableCollection<string>();

    /// <summary>
    /// Default label, replaced by the StrAdd resource when that resource is found.
    /// </summary>
    private string _addLabel = "Add";

    private string _updateLabel = "Update";

    /// <summary>
    /// Position of the chapter that the popup replaces; -1 means the popup adds a new chapter
    /// instead.
    /// </summary>
    private int _editChapterIndex = -1;

    /// <summary>
    /// The font goes to the local name, the chapter list and the chapter box, not to nameTextBox,
    /// which accepts only ASCII.
    /// </summary>
    public NumericEditorView(NumericLesson numeric, FontFamily fontFamily,
        bool isUpdate = false, TranslationUtils translationUtils = null)
    {
        InitializeComponent();

        _lesson = numeric;
        localTextBox.FontFamily = fontFamily;
        chaptersListBox.FontFamily = fontFamily;
        chapterTextBox.FontFamily = fontFamily;
        _translationUtils = translationUtils;
        _isUpdate = isUpdate;
    }

    public ObservableCollection<string> Chapers {
        get { return _chapters; }

        set { _chapters = value; }
    }

    private void InitializeProperties()
    {
        nameTextBox.Text = _lesson.LessonName;
        localTextBox.Text = _lesson.LocalName;

        // Clearing first means a second run reloads the chapters instead of appending duplicates.
        Chapers.Clear();

        foreach (string chaptder in _lesson.Chapters) {
            Chapers.Add(chaptder);
        }

        chaptersListBox.ItemsSource = Chapers;

        // TryFindResource returns null for a missing key, so the default label stays.
        object resource = TryFindResource("StrUpdate");
        if (resource != null) {
            _updateLabel = resource.ToString();
        }

        resource = TryFindResource("StrAdd");
        if (resource != null) {
            _addLabel = resource.ToString();
        }

        if (_isUpdate) {
            okButon.Content = _updateLabel;
        }
    }

    private void AdjustWindowSize()
    {
        if (WindowState == WindowState.Maximized) {
            WindowState = WindowState.Normal;
        }
        else {
            WindowState = WindowState.Maximized;
        }
    }

    private void TranslateText()
    {
        if (chaptersListBox.SelectedItem == null) {
            return;
        }

        Cursor = Cursors.Wait;

        try {
            if (_translationUtils == null) {
                string text =
                    AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                text += " " + AppUtils.GetLocalString("StrFrom", "From");
                text += " " + AppUtils.GetLocalString("StrCourse", "Course");
                text += " " + AppUtils.GetLocalString("StrWindow", "Window");
                MessageView.Show(this, text, MessageTypes.Message);
                return;
            }

            // Also recorded in _editChapterIndex, as an edit through the popup would do.
            _editChapterIndex = chaptersListBox.SelectedIndex;
            string fromText = chaptersListBox.SelectedItem.ToString();
            string toText = _translationUtils.TranslateText(fromText);

            // Removing and then inserting at the same index replaces the chapter in place and
            // keeps the order of the rest.
            Chapers.RemoveAt(_editChapterIndex);
            Chapers.Insert(_editChapterIndex, toText.Trim());
        }
        catch(Exception ex) {
            // Any failure during translation is shown as a message, and the finally block restores
            // the cursor.
            MessageView.Show(this, ex.Message, MessageTypes.Message);
        }
        finally {
            Cursor = Cursors.Arrow;
        }
    }


    /// <summary>
    /// A left double-click toggles maximize, and a single left press drags the borderless window.
    /// </summary>
    private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
    {
        if (e.ChangedButton == MouseButton.Left) {
            if (e.ClickCount == 2) {
                AdjustWindowSize();
            }
            else {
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
        WindowState = WindowState.Minimized;
    }

    private void CloseButton_Click(object sender, RoutedEventArgs e)
    {
        Close();
    }

    private void MenuButton_Click(object sender, RoutedEventArgs e)
    {
        var contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);

        if (contextMenu == null) {
            return;
        }

        // Opens the button's own context menu directly below the button.
        contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
        contextMenu.PlacementTarget = sender as UIElement;
        contextMenu.IsOpen = true;
    }

    private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
    {
        MenuButton_Click(sender, e);
        // Forwards the event to the click logic and marks it handled so it stops routing.
        e.Handled = true;
    }

    private void HelpButton_Click(object sender, RoutedEventArgs e)
    {
        HelpView.ShowHelp("Numeric Editor");
    }

    private void AddButon_Click(object sender, RoutedEventArgs e)
    {
        // Both text boxes must hold non-whitespace text before any name check runs.
        if (string.IsNullOrWhiteSpace(localTextBox.Text)) {
            string text = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
            MessageView.Show(this, text, MessageTypes.Message);
            return;
        }

        if (string.IsNullOrWhiteSpace(nameTextBox.Text)) {
            string text = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
            MessageView.Show(this, text, MessageTypes.Message);
            return;
        }

        // The first check rejects non-ASCII names, and the second allows only letters, digits,
        // whitespace and underscores. For example, "Lesson_1" passes, "Lesson-1" fails the second
        // check and "Leçon" fails the first.
        if (Regex.IsMatch(nameTextBox.Text, @"[^\x00-\x7F]+", RegexOptions.IgnoreCase)) {
            string text = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
            MessageView.Show(this, text, MessageTypes.Message);
            return;
        }

        if (!Regex.IsMatch(nameTextBox.Text, @"^[a-zA-Z0-9\s_]+$")) {
            string text = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
            MessageView.Show(this, text, MessageTypes.Message);
            return;
        }

        _lesson.LessonName = nameTextBox.Text.Trim();
        _lesson.LocalName = localTextBox.Text.Trim();
        // Clearing and then copying makes the lesson's chapters match the list exactly, in its
        // order.
        _lesson.Chapters.Clear();

        foreach (string chater in _chapters) {
            _lesson.Chapters.Add(chater);
        }

        DialogResult = true;
        Close();
    }

    private void NewButton_Click(object sender, RoutedEventArgs e)
    {
        _editChapterIndex = -1;
        _index = -1;

        // The same handler serves both New and Insert; only the insert menu records a position.
        if (sender == insertMenu) {
            // With nothing selected this is -1, so AddChapterButton_Click falls back to appending.
            _index = chaptersListBox.SelectedIndex;
        }

        chapterTextBox.Text = string.Empty;
        addChapterButton.Content = AppUtils.GetLocalString("StrAdd", "Add");
        chapterPopup.IsOpen = true;
    }

    private void EditButton_Click(object sender, RoutedEventArgs e)
    {
        if (chaptersListBox.SelectedItem == null) {
            return;
        }

        // The index is stored so the popup's confirm replaces this entry instead of adding one.
        _editChapterIndex = chaptersListBox.SelectedIndex;
        chapterTextBox.Text = chaptersListBox.SelectedItem.ToString();
        addChapterButton.Content = AppUtils.GetLocalString("StrUpdate", "Update");
        chapterPopup.IsOpen = true;
    }

    private void DeleteButton_Click(object sender, RoutedEventArgs e)
    {
        if (chaptersListBox.SelectedItem == null) {
            return;
        }

        Chapers.RemoveAt(chaptersListBox.SelectedIndex);
    }

    private void UpButton_Click(object sender, RoutedEventArgs e)
    {
        if (chaptersListBox.SelectedItem == null) {
            return;
        }

        string chapeter = (string)chaptersListBox.SelectedItem;
        int index = chaptersListBox.SelectedIndex;

        // Example: the item at index 2 is removed, reinserted at 1 and stays selected; the first
        // item does not move.
        if (index > 0) {
            Chapers.RemoveAt(index);
            Chapers.Insert(index - 1, chapeter);
            chaptersListBox.SelectedIndex = index - 1;
        }
    }

    private void DownButton_Click(object sender, RoutedEventArgs e)
    {
        if (chaptersListBox.SelectedItem == null) {
            return;
        }

        string chapeter = (string)chaptersListBox.SelectedItem;
        int index = chaptersListBox.SelectedIndex;

        // The last item cannot move down; otherwise it is swapped with the next one and the
        // selection follows it.
        if (index < Chapers.Count - 1) {
            Chapers.RemoveAt(index);
            Chapers.Insert(index + 1, chapeter);
            chaptersListBox.SelectedIndex = index + 1;
        }
    }

    private void AddChapterButton_Click(object sender, RoutedEventArgs e)
    {
        // Whitespace-only input is ignored and the popup stays open.
        if (string.IsNullOrWhiteSpace(chapterTextBox.Text)) {
            return;
        }

        // An edit index takes priority over an insert index. Text is stored untrimmed here, unlike
        // translated or imported text.
        if (_editChapterIndex > -1) {
            Chapers.RemoveAt(_editChapterIndex);
            Chapers.Insert(_editChapterIndex, chapterTextBox.Text);
        }
        else if (_index >= 0) {
            Chapers.Insert(_index, chapterTextBox.Text);
        }
        else {
            Chapers.Add(chapterTextBox.Text);
        }

        chapterPopup.IsOpen = false;
    }

    private void ImportButton_Click(object sender, RoutedEventArgs e)
    {
        var import = new ImportArgs();
        var view = new ImportView(import) { Owner = this };
        var result = view.ShowDialog();

        if (result == true) {
            string text;
            string[] lines;

            // Reads the whole chosen file at once.
            using(var reader = new StreamReader(import.ImportPath)) {
                text = reader.ReadToEnd();
            }

            // The names "Newline" and "Tab" map to their characters. Any other delimiter is split
            // on each of its characters, so ";," splits on both ';' and ','. Splitting on '\n'
            // leaves a trailing '\r' on CRLF lines, which Trim removes.
            if(import.Delimiter == "Newline") {
                lines = text.Split("\n".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
            }
            else if(import.Delimiter == "Tab") {
                lines = text.Split("\t".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
            }
            else {
                lines = text.Split(import.Delimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
            }

            foreach(var line in lines) {
                // Whitespace-only pieces are skipped, and imported chapters are always appended at
                // the end.
                if (!string.IsNullOrWhiteSpace(line)) {
                    Chapers.Add(line.Trim());
                }
            }
        }
    }

    private void Window_Closing(object sender, CancelEventArgs e)
    {
        try {
            if (this != null) {
                // Detaches the owner window as this one closes; any exception is swallowed so
                // closing is not blocked.
                Owner = null;
            }
        }
        catch { }
    }

    private void Window_Loaded(object sender, RoutedEventArgs e)
    {
        // The lesson is loaded into the controls only once the window has loaded.
        InitializeProperties();
    }

    private void ClosePopupButton_Click(object sender, RoutedEventArgs e)
    {
        // Closes the popup without changing the list.
        chapterPopup.IsOpen = false;
    }
}
