/*
 * Edits one BasicLesson: its name, local name, rich lesson text and practice text. A formatting
 * toolbar sits over the rich text box, along with tools for translating and spellchecking the
 * lesson. The constructor stores the lesson and settings, and Window_Loaded then calls
 * InitializeProperties to wire editor events and copy the lesson fields into the controls. Only
 * OKButon_Click copies the fields back into the same lesson object and sets DialogResult to true.
 * The _isChanging flag is raised whenever code sets controls itself, and most toolbar handlers
 * return early while it is set, so syncing the toolbar to the selection does not reapply
 * formatting. Translation uses the TranslationUtils passed in, working line by line over the
 * lesson text, over the whole practice text, or one matched character at a time through a popup
 * fed by a queue of regex matches.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Speech.Synthesis;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Collections.ObjectModel;
using TypingTutor.Models;
using TypingTutor.Utils;
using System.IO;
using System.Text.RegularExpressions;
using System.Runtime.CompilerServices;

using TypingTutor.Controls;
using System.Resources;

namespace TypingTutor.Views;

/// <summary>
///  View for lesson and paragraph editing
/// </summary>
public partial class LessonEditorView : Window
{
    #region "Private variables"

    /// <summary>
    /// Static, so the last fore and back colors picked are shared by every editor window in the
    /// process and are preloaded into the pickers the next time an editor loads; only SetForeColor
    /// and SetBackColor change them.
    /// </summary>
    private static Color _prevForeColor = Colors.White;
    private static Color _prevBackColor = Colors.White;
    /// <summary>
    /// Lesson being edited; it must be non-null by the time the window loads, because
    /// InitializeProperties reads its fields, and it is written to only when OK passes validation.
    /// </summary>
    private BasicLesson _lesson = null;
    /// <summary>
    /// Set while code fills or syncs controls itself; the toolbar and picker handlers that check it
    /// return at once while it is true.
    /// </summary>
    private bool _isChanging = false;
    private string _languageCode;
    /// <summary>
    /// May be null; the translate actions check it before use and show a message telling the user
    /// where to choose the keyboards.
    /// </summary>
    private TranslationUtils _translationUtils;
    private bool _isUpdate;
    /// <summary>
    /// Images offered by the link popup; AddImageLinkButton_Click inserts a token naming the chosen
    /// one into the lesson text.
    /// </summary>
    private ObservableCollection<ImageResource> _imageResources;
    /// <summary>
    /// Fallback button captions, replaced in InitializeProperties by the StrAdd and StrUpdate
    /// resources when those are found.
    /// </summary>
    string _addLabel = "Add";
    string _updateLabel = "Update";
    /// <summary>
    /// Queue for the character translation popup: the head is the current character, each apply or
    /// skip removes it, and it is refilled only when empty or on refresh. Index and Length of each
    /// match refer to the text as it was when LoadCharMatches ran.
    /// </summary>
    List<Match> _charMatches= new List<Match>();
    #endregion
    #region "Constructors"
    /// <summary>
    /// Initilize view
    /// </summary>
    public LessonEditorView(BasicLesson lesson, ObservableCollection<ImageResource> imageResources, FontFamily fontFamily, string languageCode, bool isUpdate=false, TranslationUtils translationUtils=null)
    {
        // Raised across setup so no change handler reacts to controls filled here; the finally
        // clears it even if InitializeComponent throws.
        _isChanging = true;
        try
        {
            InitializeComponent();
            _lesson = lesson;
            this.localTextBox.FontFamily = fontFamily;
            // The rich text box takes the font as a family name string, while the two plain text
            // boxes take the FontFamily object itself.
            textTextBox.FontFamily = fontFamily.Source;
            practiceTextTextBox.FontFamily = fontFamily;
            this._languageCode = languageCode;
            this._translationUtils = translationUtils;
            this._isUpdate = isUpdate;
            this._imageResources = imageResources;
            // Menu headers name the two directions between English and the lesson language; with a
            // blank code they are left as they are.
            if (!string.IsNullOrWhiteSpace(languageCode)) 
            {
                var languageName = LanguageUtils.GetLanguageName(languageCode);
                fromToBrowserMenu.Header = "English >> " + languageName;
                toFromBrowserMenu.Header = languageName + " >> English";
            }
            this.textTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical;
        }
        finally
        {
            _isChanging = false;
        }
    }
    /// <summary>
    /// Initilize controls
    /// </summary>
    private void InitializeProperties()
    {
        // Setting the picker values and loading the text below can raise the change events just
        // subscribed; the flag makes those handlers return, so restoring the previous colors does
        // not recolor the loaded text.
        _isChanging = true;
        try
        {
            this.foreColorPicker.RemoveVisibility = Visibility.Visible;
            this.foreColorPicker.ColorChanged += foreColorPicker_ColorChanged;
            this.foreColorPicker.RemoveColor += this.ForeColorPicker_RemoveColor;
            this.backColorPicker.RemoveVisibility = Visibility.Visible;
            this.backColorPicker.ColorChanged += this.BackColorPicker_ColorChanged;
            this.backColorPicker.RemoveColor += this.BackColorPicker_RemoveColor;
            this.textTextBox.SelectionChanged += this.TextTextBox_SelectionChanged;
            this.foreColorPicker.Value = _prevForeColor;
            this.backColorPicker.Value = _prevBackColor;
            this.nameTextBox.Text = _lesson.LessonName;
            this.localTextBox.Text = _lesson.LocalName;
            // If setting Rtf raises SelectionChanged, TextTextBox_SelectionChanged clears
            // _isChanging in its own finally, so the steps after this one run without the guard.
            this.textTextBox.Rtf = _lesson.LessonText;
            this.practiceTextTextBox.Text = _lesson.PracticeText;
            this.imagesListBox.ItemsSource = _imageResources;
            this.fontSizeDropdown.ItemsSource = LanguageUtils.FontSizes;

            // Localized captions come from resources when available; only the Update caption is
            // applied here, and only when the editor was opened with isUpdate true.
            var resource = this.TryFindResource("StrUpdate");
            if (resource != null) {_updateLabel = resource.ToString();}
            resource = this.TryFindResource("StrAdd");
            if (resource != null) {_addLabel = resource.ToString();}
            if (_isUpdate) {this.okButon.Content = _updateLabel;}
        }
        finally
        {
            _isChanging = false;
        }
    }
    #endregion
    #region "Private functions"
    /// <summary>
    /// Restore or maximize window
    /// </summary>
    private void AdjustWindowSize()
    {
        // A minimized window is not Maximized, so this branch test sends it to Maximized as well.
        if (WindowState == WindowState.Maximized)
        {
            WindowState = WindowState.Normal;
        }
        else
        {
            WindowState = WindowState.Maximized;
        }
    }
    /// <summary>
    /// Rich Cut
    /// </summary>
    private void Cut()
    {
        this.textTextBox.Cut();
    }
    /// <summary>
    /// Rich copy
    /// </summary>
    private void Copy()
    {
        this.textTextBox.Copy();
    }
    /// <summary>
    /// Rich paste
    /// </summary>
    private void Paste()
    {
        this.textTextBox.Paste();
    }
    /// <summary>
    /// Rich set font name
    /// </summary>
    /// <param name="fontName"></param>
    private void SetFontName(string fontName)
    {
        this.textTextBox.SelectionFontFamily = fontName;
    }
    /// <summary>
    /// Rich set font size
    /// </summary>
    /// <param name="fontSize"></param>
    private void SetFontSize(int fontSize)
    {
        this.textTextBox.SelectionFontSize = fontSize;
    }
    /// <summary>
    /// Rich set back color
    /// </summary>
    /// <param name="color"></param>
    private void SetBackColor(Color color)
    {
        // Also stores the color in the shared static so the next editor starts with it.
        this.textTextBox.SelectionBackColor = color;
        _prevBackColor = color;
    }
    /// <summary>
    /// Rich Remove back color
    /// </summary>
    private void RemoveBackColor()
    {
            this.textTextBox.RemoveBackColor();
    }
    /// <summary>
    /// Rich remove fore color
    /// </summary>
    private void RemoveForeColor()
    {
        this.textTextBox.RemoveForeColor();
    }
    /// <summary>
    /// Rich set fore color
    /// </summary>
    /// <param name="color"></param>
    private void SetForeColor(Color color)
    {
        // Same as SetBackColor: the color is remembered in the shared static for the next editor.
        this.textTextBox.SelectionColor = color;
        _prevForeColor = color;
    }
    /// <summary>
    /// Rich set bold
    /// </summary>
    /// <param name="check"></param>
    private void Bold(bool? check)
    {
        // A null state from a three-state toggle counts as off, as in the other toggle wrappers
        // below.
        this.textTextBox.SelectionFontBold = (check == true);
    }
    /// <summary>
    /// Rich set undeline
    /// </summary>
    /// <param name="check"></param>
    private void Underline(bool? check)
    {
        this.textTextBox.SelectionFontUnderline = (check == true);
    }
    /// <summary>
    /// Rich set italic
    /// </summary>
    /// <param name="check"></param>
    private void Italic(bool? check)
    {
        this.textTextBox.SelectionFontItalic = (check == true);
    }
    /// <summary>
    /// Rich indent
    /// </summary>
    private void Indent()
    {
        this.textTextBox.Indent();
    }
    /// <summary>
    /// Rich un-indent
    /// </summary>
    private void UnIndent()
    {
        this.textTextBox.UnIndent();
    }
    /// <summary>
    /// Rich set bullets
    /// </summary>
    /// <param name="check"></param>
    private void Bullet(bool? check)
    {
        // As with bold, a null check state turns bullets off.
        this.textTextBox.Bullet = (check == true);
    }
    /// <summary>
    /// Rich undo
    /// </summary>
    private void Undo()
    {
        this.textTextBox.Undo();
    }
    /// <summary>
    /// Rich redo
    /// </summary>
    private void Redo()
    {
        this.textTextBox.Redo();
    }
    /// <summary>
    /// Rich align left
    /// </summary>
    /// <param name="check"></param>
    private void AlignLeft(bool? check)
    {
        // Sets the flag from the button, then SetAlignButtons re-reads all three alignment flags
        // from the text box, so the buttons show what the control reports after the change rather
        // than what was clicked.
        this.textTextBox.SelectionLeftAlign = (check == true);
        this.SetAlignButtons();
    }
    /// <summary>
    /// Rich align center
    /// </summary>
    /// <param name="check"></param>
    private void AlignCenter(bool? check)
    {
        this.textTextBox.SelectionCenterAlign = (check == true);
        this.SetAlignButtons();
    }
    /// <summary>
    /// Rich align right
    /// </summary>
    /// <param name="check"></param>
    private void AlignRight(bool? check)
    {
        this.textTextBox.SelectionRightAlign = (check == true);
        this.SetAlignButtons();
    }
    /// <summary>
    /// Rich set align controls
    /// </summary>
    private void SetAlignButtons()
    {
        // Raises the guard without try/finally and always clears it at the end, so a caller that
        // still needs the guard afterwards must not call this midway; TextTextBox_SelectionChanged
        // calls it as its last step.
        this._isChanging = true;
        alighnLeftButton.IsChecked = this.textTextBox.SelectionLeftAlign;
        alighnCenterButton.IsChecked = this.textTextBox.SelectionCenterAlign;
        alighnRightButton.IsChecked = this.textTextBox.SelectionRightAlign;
        this._isChanging = false;
    }
    /// <summary>
    /// Translate Keys    
    /// </summary>
    private void TranslateKeys()
    {

        // Replaces the whole practice text with its key translation. The click handler tests the
        // lesson text rather than this one, so this check is what leaves an empty practice text
        // alone.
        if (string.IsNullOrEmpty(this.practiceTextTextBox.Text)) {return;}
        var text = this.practiceTextTextBox.Text;
        if (!string.IsNullOrEmpty(text))
        {
            var result = this._translationUtils.TranslateKeyText(text);
            this.practiceTextTextBox.Text = result;
        }
    }
    /// <summary>
    ///  Translate Lesson
    /// </summary>
    private void TranslateLesson()
    {
        // Returns before the wait cursor is set when the lesson text is empty.
        if (string.IsNullOrEmpty(this.textTextBox.Text)) {return;}
        this.Cursor = Cursors.Wait;
        try
        {
            if (this._translationUtils == null)
            {
                // Builds the prompt from four localized fragments joined by spaces, each with an
                // English fallback.
                string msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                msg = msg + " " + AppUtils.GetLocalString("StrFrom", "From");
                msg = msg + " " + AppUtils.GetLocalString("StrCourse", "Course");
                msg = msg + " " + AppUtils.GetLocalString("StrWindow", "Window");
                MessageView.Show(this, msg);
                return;
            }
            var text = this.textTextBox.Text;
            if (!string.IsNullOrEmpty(this.textTextBox.Text))
            {
                try
                {
                    // Saves the wrap setting so the finally can restore it whatever happens in the
                    // loop.
                    var wraping = this.textTextBox.RTFBox.WordWrap;
                    try
                    {
                        //temporarily turn off word wrap for select translator
                        this.textTextBox.RTFBox.WordWrap = false;
                        // With wrap off, each display line is one hard line, so the line numbers
                        // taken by GetFirstCharIndexFromLine line up with the entries of Lines.
                        var start = 0;
                        var length = 0;
                        for (int ln = 0; ln < this.textTextBox.RTFBox.Lines.Length; ln++)
                        {
                            start = this.textTextBox.RTFBox.GetFirstCharIndexFromLine(ln);
                            length = this.textTextBox.RTFBox.Lines[ln].Length;
                            this.textTextBox.RTFBox.Select(start, length);
                            string stext = this.textTextBox.RTFBox.SelectedText;
                            // Blank lines and any line containing an image link token are left
                            // untouched, so the token is never sent for translation.
                            if (!string.IsNullOrWhiteSpace(stext) && (stext.IndexOf("<IMG_LINK:")) < 0)
                            {
                                // Every right single quotation mark is removed from the line
                                // before it is translated.
                                stext = stext.Replace("’", "");
                                var transLineText = this._translationUtils.TranslateText( stext);
                                // Writing SelectedText replaces only this line's characters, in
                                // place.
                                this.textTextBox.RTFBox.SelectedText = transLineText;
                            }
                        }
                    }
                    finally
                    {
                        this.textTextBox.RTFBox.WordWrap = wraping;
                    }
                }
                catch(Exception ex)
                {
                    // An error in the loop stops it after word wrap is restored and is shown here,
                    // and the Done toast below still appears afterwards.
                    MessageView.Show(this, ex.Message);
                }
        }
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }
        catch (Exception exp)
        {
            MessageView.Show(this, exp.Message);
        }
        finally
        {
            // The cursor is restored on every path, including the early return when no translator
            // is set.
            this.Cursor = Cursors.Arrow;
        }

    }

    #endregion
    #region "Event Handlers"
    #region "TitleBar" 
    // TileBar MouseDown event
    private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
    {
        //MouseLeftButton Down
        if (e.ChangedButton == MouseButton.Left)
        {
            //Double click Maximize Or Restore window
            if (e.ClickCount == 2)
            {
                // A double click toggles maximized and normal; a single left press drags the
                // window, which DragMove allows only while the left button is down.
                this.AdjustWindowSize();
            }
            else
            {
                // Drag window by title bar area
                this.DragMove();
            }
        }
    }
    // Maximize button event
    private void MaximizeButton_Click(object sender, RoutedEventArgs e)
    {
        this.AdjustWindowSize();
    }
    // Mnize button event
    private void MinimizeButton_Click(object sender, RoutedEventArgs e)
    {
        WindowState = WindowState.Minimized;
    }
    // Close button event
    private void CloseButton_Click(object sender, RoutedEventArgs e)
    {
        //Cancel Dialog result
        this.DialogResult = false;
        //Close window
        this.Close();
    }
    // Help button event
    private void HelpButton_Click(object sender, RoutedEventArgs e)
    {
        HelpView.ShowHelp("Lesson Editor");
    }
    // Window loaded event
    private void Window_Loaded(object sender, RoutedEventArgs e)
    {
        // Fields are loaded and editor events wired only once the window has loaded, not in the
        // constructor.
        this.InitializeProperties();
    }
    // Show popup context menu with left click
    private void MenuButton_Click(object sender, RoutedEventArgs e)
    {
        // Opens the sender's own context menu below it; a sender without one does nothing.
        if (!(ContextMenuService.GetContextMenu(sender as DependencyObject) is ContextMenu contextMenu))
        {
            return;
        }
        contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
        contextMenu.PlacementTarget = sender as UIElement;
        contextMenu.IsOpen = true;
    }
    // Show popup context menu with left or right mouse button up
    private void MenuButton_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
    {
        this.MenuButton_Click(sender, e);
        // Marks the routed event handled so it does not bubble further up the element tree.
        e.Handled = true;
    }
    /// <summary>
    /// Ok button event
    /// </summary>
    private void OKButon_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        // Checks run in order: local name, then name and lesson RTF, then the characters of the
        // name. Each failure shows a message and keeps the window open with the lesson unchanged.
        if (string.IsNullOrWhiteSpace(this.localTextBox.Text))
        {
            string msg = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
            MessageView.Show(this, msg);
            return;
        }

        if (string.IsNullOrWhiteSpace(this.nameTextBox.Text) || string.IsNullOrWhiteSpace(this.textTextBox.Rtf))
        {
            string msg = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
            MessageView.Show(this, msg);
            return;
        }
        // Rejects any character above 0x7F, which also catches Unicode whitespace such as a
        // no-break space that the \s in the next check would accept.
        if (Regex.IsMatch(this.nameTextBox.Text, "[^\x00-\x7F]+", RegexOptions.IgnoreCase))
        {
            string msg = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
            MessageView.Show(this, msg);
            return;
        }

        // Only ASCII letters, digits, whitespace and underscores may remain; for example "Lesson
        // 1_a" passes and "Lesson-1" fails on the hyphen. The check runs on untrimmed text and the
        // trim happens when the name is stored, so leading or trailing spaces pass and are then
        // removed.
        if (!Regex.IsMatch(this.nameTextBox.Text, @"^[a-zA-Z0-9\s_]+$"))
        {
            string msg = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
            MessageView.Show(this, msg);
            return;
        }
        // Fields are written back only here, into the caller's own lesson object; the caller
        // learns of it through DialogResult being true.
        this._lesson.LessonName = this.nameTextBox.Text.Trim();
        this._lesson.LocalName = this.localTextBox.Text.Trim();
        this._lesson.LessonText = this.textTextBox.Rtf;
        this._lesson.PracticeText = this.practiceTextTextBox.Text;
        //Set Dialog result true for OKButton_Click
        this.DialogResult = true;
        //Close window
        this.Close();
    }
    /// <summary>
    /// Show image selector
    /// </summary>
    private void LinkImageButton_Click(object sender, RoutedEventArgs e)
    {
        this.imagePopup.IsOpen = true;
    }
    /// <summary>
    /// Add image link
    /// </summary>
    private void AddImageLinkButton_Click(object sender, RoutedEventArgs e)
    {
        // With no image chosen the popup stays open and nothing is inserted.
        if (this.imagesListBox.SelectedItem == null){return;}
        var image = (ImageResource)this.imagesListBox.SelectedItem;
        // Replaces the current selection with a text token naming the image; TranslateLesson skips
        // any line containing this token.
        this.textTextBox.SelectedText = "<IMG_LINK:" + image.ImageName + ">";
        this.imagePopup.IsOpen = false;
    }
    /// <summary>
    /// Close image selector
    /// </summary>
    private void CloseImagePopupButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        this.imagePopup.IsOpen = false;
    }
    /// <summary>
    /// Import file
    /// </summary>
    private void ImportButton_Click(object sender, RoutedEventArgs e)
    {
        // Only a file name ending in "rtf", in any case, is read as RTF; a .btf or any other file
        // goes in as plain text. Either way the whole lesson text is replaced.
        var item = new FileDialogItem(FileDialogTypes.Open, "RTF|*.rtf|BTF|*.btf|ALL|*.*", false, "");
        var openDialog = new FileDialogView(item, this);
        if (openDialog.ShowDialog() == true)
        {
            // The using declaration closes the reader at the end of this if block.
            using var sr = new StreamReader(item.FileName);
            if (item.FileName.ToLower().EndsWith("rtf"))
            {
                this.textTextBox.Rtf = sr.ReadToEnd();
            }
            else
            {
                this.textTextBox.Text = sr.ReadToEnd();
            }
        }
    }
    /// <summary>
    /// Insert image
    /// </summary>
    private void insertImageButton_Click(object sender, RoutedEventArgs e)
    {
        // Unlike the link token, this puts the picture file itself into the rich text through the
        // control.
        var item = new FileDialogItem(FileDialogTypes.Open, "PNG|*.png|JPG|*.jpg", false, "");
        var openDialog = new FileDialogView(item, this);
        if (openDialog.ShowDialog() == true)
        {
            this.textTextBox.InsertImage(item.FileName);
        }
    }
    /// <summary>
    /// Closing window event
    /// </summary>
    private void Window_Closing(object? sender, CancelEventArgs e)
    {
        try
        {
            // Detaches the owner while closing; the empty catch means a failure here does not stop
            // the window from closing.
            if (this != null)
            {
                //Removw relation from parent window
                this.Owner = null;
            }
        }
        catch
        {
        }
}

    /*Toolbar events Start*/
    /// <summary>
    /// Text "Cut" event
    /// </summary>
    private void cutImageButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        Cut();
    }
    /// <summary>
    /// Text "Copy" event
    /// </summary>
    private void copyImageButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        Copy();
    }
    /// <summary>
    /// Text "Paste" event
    /// </summary>
    private void pasteImageButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        Paste();
    }
    /// <summary>
    /// Set font name "fontDropdown_SelectionChanged" event
    /// </summary>
    private void fontDropdown_SelectionChanged(object? sender, System.Windows.Controls.SelectionChangedEventArgs e)
    {
        // Returns while the toolbar is being synced to the selection, so showing the font of the
        // selection does not apply it back to the text.
        if (_isChanging) { return; }
        SetFontName(this.fontDropdown.SelectedItem.ToString());
    }
    /// <summary>
    /// Set font size "fontSizeDropdown_SelectionChanged" event
    /// </summary>
    private void fontSizeDropdown_SelectionChanged(object? sender, System.Windows.Controls.SelectionChangedEventArgs e)
    {
        if (_isChanging) { return; }
        // The chosen item from LanguageUtils.FontSizes is turned into an int through its string
        // form.
        SetFontSize(int.Parse(this.fontSizeDropdown.SelectedItem.ToString()));
    }
    /// <summary>
    /// Set fore color "ForeColorPicker_ColorChanged" event
    /// </summary>
    private void foreColorPicker_ColorChanged(object? sender, Color e)
    {
        if (_isChanging)
        {
            return;
        }
        // Applies the picked color to the selection and remembers it for later editors.
        SetForeColor(e);
    }
    /// <summary>
    /// Set back color "BackColorPicker_ColorChanged" event
    /// </summary>
    private void BackColorPicker_ColorChanged(object? sender, Color e)
    {
        if (_isChanging)
        {
            return;
        }
        SetBackColor(e);
    }
    /// <summary>
    /// Remove back color "BackColorPicker_RemoveColor" event
    /// </summary>
    private void BackColorPicker_RemoveColor(object? sender, EventArgs e)
    {
        if (_isChanging)
        {
            return;
        }
        // Triggered by the picker's remove action rather than a color choice; it clears the back
        // color of the selection.
        RemoveBackColor();
    }
    /// <summary>
    /// Remove fore color "ForeColorPicker_RemoveColor" event
    /// </summary>
    private void ForeColorPicker_RemoveColor(object? sender, EventArgs e)
    {
        if (_isChanging)
        {
            return;
        }
        RemoveForeColor();
    }
    /// <summary>
    /// Set bold "boldButton_Click" event
    /// </summary>
    private void boldButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        this.Bold(this.boldButton.IsChecked);
    }
    /// <summary>
    /// Set italic "italicButton_Click" event
    /// </summary>
    private void italicButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        this.Italic(this.italicButton.IsChecked);
    }
    /// <summary>
    /// Set undeline "underlineButton_Click" event
    /// </summary>
    private void underlineButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        this.Underline(this.underlineButton.IsChecked);
    }
    /// <summary>
    /// Indent Text"indentButton_Click" event
    /// </summary>
    private void indentButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        Indent();
    }
    /// <summary>
    /// Unindent Text"unIndentButton_Click" event
    /// </summary>
    private void unIndentButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        UnIndent();
    }
    /// <summary>
    /// Add bullets "bulletButton_Click" event
    /// </summary>
    private void bulletButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        this.Bullet(this.bulletButton.IsChecked);
    }
    /// <summary>
    /// UnDo "undoButton_Click" event
    /// </summary>
    private void undoButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        this.Undo();
    }
    /// <summary>
    /// Redo "redoButton_Click" event
    /// </summary>
    private void redoButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        this.Redo();
    }
    /// <summary>
    /// Set controls of text "textTextBox_SelectionChanged" event
    /// </summary>
    private void TextTextBox_SelectionChanged(object? sender, EventArgs e)
    {
        // Copies the formatting of the new selection into the toolbar under the guard, so none of
        // the guarded toolbar handlers write it back to the text.
        this._isChanging = true;
        try
        {
            this.underlineButton.IsChecked = this.textTextBox.SelectionFontUnderline;
            this.boldButton.IsChecked = this.textTextBox.SelectionFontBold;
            this.italicButton.IsChecked = this.textTextBox.SelectionFontItalic;
            this.fontDropdown.SelectedValue = this.textTextBox.SelectionFontFamily;
            // The cast drops any fraction, so a selection at size 10.5 selects 10 in the list.
            this.fontSizeDropdown.SelectedItem = (int)this.textTextBox.SelectionFontSize;
            SetAlignButtons();
        }
        finally
        {
            this._isChanging = false;
        }
    }
    /// <summary>
    /// Set copyFormat "copyFormatButton_Click" event
    /// </summary>
    private void copyFormatButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        // Not guarded by _isChanging, unlike most of the other toolbar actions.
        this.textTextBox.CopyFormat();
    }
    /// <summary>
    /// Set align button "alignLeftButton_Click" event
    /// </summary>
    private void alignLeftButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        AlignLeft(this.alighnLeftButton.IsChecked);
    }
    /// <summary>
    /// Set align button "alignCenterButton_Click" event
    /// </summary>
    private void alignCenterButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        AlignCenter(this.alighnCenterButton.IsChecked);
    }
    /// <summary>
    /// Set align button "alignRightButton_Click" event
    /// </summary>
    private void alignRightButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        if (_isChanging) { return; }
        AlignRight(this.alighnRightButton.IsChecked);
    }
    /// <summary>
    /// Open lesson text translation in browser
    /// </summary>
    private void OpenTranslationinBrowser(bool reverse = false)
    {
        // Builds a fresh TranslationUtils for the language pair instead of using
        // _translationUtils, so it works even when none was passed in. With reverse true the text
        // goes from the lesson language to English; otherwise it goes from English to the lesson
        // language. The whole plain lesson text is sent.
        if (reverse)
        {
            var transUtils = new TranslationUtils(_languageCode, "en");
            transUtils.OpenTranslationinBrowser(this.textTextBox.Text);
        }
        else
        {
            var transUtils = new TranslationUtils("en", _languageCode);
            transUtils.OpenTranslationinBrowser(this.textTextBox.Text);
        }
    }
    /// <summary>
    /// Translate text value
    /// </summary>
    private void TranlateText_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            // Checks the lesson text and the translator before calling TranslateLesson, which
            // repeats both checks itself.
            if (string.IsNullOrWhiteSpace(this.textTextBox.Text)) { return; }
            if (this._translationUtils == null)
            {
                string msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                msg = msg + " " + AppUtils.GetLocalString("StrFrom", "From");
                msg = msg + " " + AppUtils.GetLocalString("StrCourse", "Course");
                msg = msg + " " + AppUtils.GetLocalString("StrWindow", "Window");
                MessageView.Show(this, msg);
                return;
            }
            TranslateLesson();
        }
        catch (Exception s)
        {
            MessageView.Show(this, s);
        }
    }
    /// <summary>
    /// translate keys value
    /// </summary>
    private void TranlateKeys_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            // Tests the lesson text, not the practice text that TranslateKeys works on.
            if (string.IsNullOrWhiteSpace(this.textTextBox.Text)) { return; }
            if (this._translationUtils == null)
            {
                string msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                msg = msg + " " + AppUtils.GetLocalString("StrFrom", "From");
                msg = msg + " " + AppUtils.GetLocalString("StrCourse", "Course");
                msg = msg + " " + AppUtils.GetLocalString("StrWindow", "Window");
                MessageView.Show(this, msg);
                return;
            }
            TranslateKeys();
        }
        catch (Exception s)
        {
            MessageView.Show(this, s);
        }

        }
    /// <summary>
    /// Translate Chars
    /// </summary>
    private void TranlateChars_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            if (string.IsNullOrWhiteSpace(this.textTextBox.Text)) { return; }
            if (this._translationUtils == null)
            {
                string msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                msg = msg + " " + AppUtils.GetLocalString("StrFrom", "From");
                msg = msg + " " + AppUtils.GetLocalString("StrCourse", "Course");
                msg = msg + " " + AppUtils.GetLocalString("StrWindow", "Window");
                MessageView.Show(this, msg);
                return;
            }
            // The queue is built only when empty, so reopening the popup after closing it resumes
            // at the first character not yet applied or skipped; the refresh button rebuilds it.
            if (this._charMatches.Count < 1) { this.LoadCharMatches(); }
            if(this._charMatches.Count > 0) {
                this.translateCharsPopup.IsOpen= true;
                this.SetTranslateChars();
            }
        }
        catch (Exception s)
        {
            MessageView.Show(this, s);
        }

    }

    /// <summary>
    /// Load the single characters of the lesson text to translate
    /// </summary>
    private void LoadCharMatches()
    {
        this._charMatches.Clear();
        // Matches a single ASCII letter with a word boundary on each side (a one-letter word), one
        // of ; . - , / \ with a word character directly on each side, or any semicolon. For "a cat
        // x.y" the matches are "a", "x", "." and "y"; a comma followed by a space does not match.
        var pattern = @"((?=(\s|\b))[a-zA-Z\;\.\-\,/\\](?<=(\s|\b|\()))|(;)";
        // Runs over the plain Text of the box; the match positions are later used as selection
        // positions in RTFBox.
        var matches = Regex.Matches(this.textTextBox.Text, pattern);
        if (matches != null && matches.Count > 0){
            foreach(Match m in matches) {
                this._charMatches.Add(m);
            }
        }

    }

    /// <summary>
    /// Apply or skip the current character translation and move to the next one
    /// </summary>
    private void NextTranlateChars(bool apply)
    {
            if (this._charMatches == null ||  this._charMatches.Count < 1){
                    this.translateCharsPopup.IsOpen = false;
                    return;
            }
            // Applying selects the current match again, sets the replacement color from the
            // picker, then writes the translation shown in the popup over it; skipping leaves the
            // text alone. Either way the head is dropped and the next one shown, and an empty
            // queue closes the popup.
            if (apply){
                 this.textTextBox.RTFBox.Select(this._charMatches[0].Index, this._charMatches[0].Length);
                 this.textTextBox.SelectionColor = this.repaceRoreColorPicker.Value;
                 this.textTextBox.RTFBox.SelectedText = toCharTextBlock.Text;
            }
            this._charMatches.RemoveAt(0);
            this.SetTranslateChars();
    }

    /// <summary>
    /// Select the current character and show its translation
    /// </summary>
    private void SetTranslateChars()
    {
            if (this._charMatches == null || this._charMatches.Count < 1)
            {
                    this.translateCharsPopup.IsOpen = false;
                    return;
            }
            // Selecting the match marks where it is in the text while the popup shows its
            // translation.
            this.textTextBox.RTFBox.Select(this._charMatches[0].Index, this._charMatches[0].Length);
            this.fromCharTextBlock.Text = this._charMatches[0].Value;
            this.toCharTextBlock.Text = this._translationUtils.TranslateCharText(this.fromCharTextBlock.Text);
            // The translation is uppercased when the source is unchanged by ToUpper, as for "A". A
            // punctuation match such as "." is also unchanged by ToUpper, so its translation is
            // uppercased as well.
            if (this.fromCharTextBlock.Text == this.fromCharTextBlock.Text.ToUpper())
            {
                this.toCharTextBlock.Text = this.toCharTextBlock.Text.ToUpper();
            }

    }

    /// <summary>
    /// Show popup context menu with left click
    /// </summary>
    private void TranslateCharsPopupButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            if (string.IsNullOrWhiteSpace(this.textTextBox.Text)) { return; }
            if (this._translationUtils == null)
            {
                string msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                msg = msg + " " + AppUtils.GetLocalString("StrFrom", "From");
                msg = msg + " " + AppUtils.GetLocalString("StrCourse", "Course");
                msg = msg + " " + AppUtils.GetLocalString("StrWindow", "Window");
                MessageView.Show(this, msg);
                return;
            }
            // Only opens the button's context menu; nothing happens if it has none.
            if (this.translateCharsPopupButton.ContextMenu == null) { return; }
             this.translateCharsPopupButton.ContextMenu.IsOpen = true;
        }
        catch (System.Exception s)
        {
            MessageView.Show(this, s);
        }
        
    }
    // Translate chars button event
    private void TranslateCharsButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            this.NextTranlateChars(true);
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }
    // Translate next chars button event
    private void NextCharsButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            this.NextTranlateChars(false);
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }
    // Translate refresh matches button event
    private void RefreshlateCharsPopupButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            // Rebuilds the queue from the current text, dropping any remaining matches, then shows
            // the first match or closes the popup when there is none.
            this.LoadCharMatches();
            this.SetTranslateChars();
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }
    // Close translate chars button event
    private void CloseTranslateCharsPopupButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            // Closing keeps the queue, so the next translate chars click resumes where it stopped.
            this.translateCharsPopup.IsOpen = false;
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }



    /// <summary>
    /// Open Spellcheck/Translate
    /// </summary>
    private void OpenSpellcheck()
    {
        // Modal; while it is open, it drives selection and replacement in the lesson text through
        // SpellcheckChange. It gets the plain text, so Start and Length are positions in that
        // text.
        var view = new SpellcheckView(this.textTextBox.Text, this._languageCode);
        view.SpellcheckChange += this.SpellcheckView_SpellcheckChange;
        view.Owner = this;
        view.ShowDialog();
    }
    /// <summary>
    /// The "SpellcheckView_SpellcheckChange" event.
    /// </summary>
    private void SpellcheckView_SpellcheckChange(object? sender, SpellcheckEventArg e)
    {
        // Select only highlights the range; Replace selects the same range and writes the
        // suggested word over it. Any other type is ignored.
        if (e.SpeccheckType == SpeccheckTypes.Select)
        {
            this.textTextBox.Select(e.Start, e.Length);
        }
        else if (e.SpeccheckType == SpeccheckTypes.Replace)
        {
            this.textTextBox.Select(e.Start, e.Length);
            this.textTextBox.SelectedText = e.ReplaceWord;
        }
    }
    /// <summary>
    /// The "SpellcheckButton_Click" event.
    /// </summary>
    private void SpellcheckButton_Click(object? sender, System.Windows.RoutedEventArgs e)
    {
        OpenSpellcheck();
    }
    /// <summary>
    /// The "OpenLangToEngBrowser_Click" event.
    /// </summary>
    private void OpenLangToEngBrowser_Click(object sender, RoutedEventArgs e)
    {
        // Calls with reverse false, so the lesson text is sent from English to the lesson
        // language.
        this.OpenTranslationinBrowser();
    }
    /// <summary>
    /// The "OpenEngToLangBrowser_Click" event.
    /// </summary>
    private void OpenEngToLangBrowser_Click(object sender, RoutedEventArgs e)
    {
        // Calls with reverse true, so the lesson text is sent from the lesson language to English.
        this.OpenTranslationinBrowser(true);
    }
    /*Toolbar events End*/
    #endregion
    #endregion
}
