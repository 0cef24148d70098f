/*
 * A dialog for editing a game lesson's name, local name and text. The constructor stores the
 * lesson and options, and Window_Loaded copies the lesson into the text boxes. The lesson is
 * written back only when Add passes validation, and then DialogResult is set to true. The side
 * tools change only the text box: importing a file, stripping letters a to z, translating through
 * the given TranslationUtils, and toggling spell checking for the language code.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media;

using TypingTutor.Models;
using TypingTutor.Utils;

namespace TypingTutor.Views
  {
  public partial class GameEditorView : Window
    {
    private GameLesson _lesson;
    /// <summary>
    /// Null means no translation was set up, and TranslateText then shows a message instead of
    /// translating.
    /// </summary>
    private TranslationUtils? _translationUtils;
    /// <summary>
    /// Fallback captions, replaced by the StrAdd and StrUpdate resources when those exist.
    /// </summary>
    private string _addLabel = "Add";
    private string _updateLabel = "Update";
    private string _languageCode;
    private bool _isUpdate;

    public GameEditorView (GameLesson lesson, FontFamily fontFamily,
      string languageCode, bool isUpdate = false, TranslationUtils? translationUtils = null)
      {
      InitializeComponent();

      // Set References
      _lesson = lesson;
      this.localTextBox.FontFamily = fontFamily;
      this.textTextBox.FontFamily = fontFamily;
      _languageCode = languageCode;
      // Starts with spell checking on; SetSpellCheck unchecks the toggle again whenever it runs
      // without a language code.
      this.spellCheckButton.IsChecked = true;
      _isUpdate = isUpdate;
      _translationUtils = translationUtils;
      }//end constructor

    /// <summary>
    /// Initialize Properties.
    /// </summary>
    private void InitializeProperties()
      {
      // Called from Window_Loaded. Edits made in these boxes reach the lesson only through Add.
      // Only update mode replaces the button caption, and otherwise the caption from the markup
      // stays.
      this.nameTextBox.Text = _lesson.LessonName;
      this.localTextBox.Text = _lesson.LocalName;
      this.textTextBox.Text = _lesson.LessonText;

      // Get local labels
      var obj = this.TryFindResource("StrUpdate");
      if (obj != null)
        _updateLabel = obj.ToString();

      obj = this.TryFindResource("StrAdd");
      if (obj != null)
        _addLabel = obj.ToString();

      // Set Button label
      if (_isUpdate)
        this.okButon.Content = _updateLabel;
      }//end InitializeProperties

    /// <summary>
    /// Set SpellCheck
    /// </summary>
    private void SetSpellCheck()
      {
      // Needs a non-blank language code. An invalid tag makes GetLanguage throw, which is shown as
      // a toast while spell checking stays enabled.
      if (!string.IsNullOrWhiteSpace(_languageCode) && this.textTextBox != null)
        {
        this.textTextBox.SpellCheck.IsEnabled = true;
        try
          {
          this.textTextBox.Language = System.Windows.Markup.XmlLanguage.GetLanguage(_languageCode);
          }
        catch (Exception ex)
          {
          Toast.Show(ex);
          }
        }
      else
        this.spellCheckButton.IsChecked = false; // No language specified
      }//end SetSpellCheck

    /// <summary>
    /// UnSet SpellCheck
    /// </summary>
    private void UnSetSpellCheck()
      {
      if (this.textTextBox != null)
        this.textTextBox.SpellCheck.IsEnabled = false;
      }//end UnSetSpellCheck

    /// <summary>
    /// Remove English.
    /// </summary>
    private void RemoveEnglish()
      {
      // Check for English
      var s = AppUtils.GetLocalString("StrAreYouSure", "Are you sure");
      s += " " + AppUtils.GetLocalString("StrDeleteItem",
        "Are you sure you want to delete") + " English " + AppUtils.GetLocalString("StrWords", "Words") + "?";

      // Any answer other than Yes cancels.
      if (MessageView.Show(this, s, MessageTypes.Question) != MessageResults.Yes)
        return;

      // Rewrites the text box, which Add stores in the lesson.
      this.textTextBox.Text = RemoveEnglishText(this.textTextBox.Text);
      Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
      }//end RemoveEnglish

    /// <summary>
    /// Remove English text.
    /// </summary>
    /// <param name="text">Text to remove English text from.</param>
    /// <returns>Updated text.</returns>
    private string RemoveEnglishText(string text)
      {
      // Check for English
      var patt = @"[a-z]+?";
      // The lazy pattern matches one letter at a time, so the count equals the number of letters a
      // to z. If they are at least half the length (integer division), the text counts as English
      // and is returned unchanged. For example, "abc12" has 3 letters against 5/2 = 2. Empty text
      // gives 0 >= 0 and also takes this path.
      int cnt = text.Length / 2;
      if (Regex.Matches(text, patt, RegexOptions.IgnoreCase | RegexOptions.Singleline).Count >= cnt)
        {
        Toast.Show("Looks like this is a English lesson", false);
        return text;
        }

      // Remove English test.
      patt = @"[a-z]+";

      // Removes every run of letters a to z in either case but keeps spaces, digits and
      // punctuation. For example, "ab 1234567" has 2 letters, below 10/2 = 5, and becomes "
      // 1234567".
      var newText = Regex.Replace(text, patt, "", RegexOptions.IgnoreCase | RegexOptions.Singleline);
      return newText;
      }//end RemoveEnglishText

    /// <summary>
    /// Translate Text.
    /// </summary>
    private void TranslateText()
      {
      if (this.textTextBox.Text is null)
        return;

      // The finally block restores the arrow cursor, and it also covers the early return below.
      this.Cursor = Cursors.Wait;

      try
        {
        if (_translationUtils is null)
          {
          var s = AppUtils.GetLocalString("StrSelectTranslation",
            "Please select translation from and to keyboards")+" "+AppUtils.GetLocalString("StrFrom", "From");
          s+=" "+AppUtils.GetLocalString("StrCourse", "Course")+" "+AppUtils.GetLocalString("StrWindow", "Window");
          MessageView.Show(this, s, MessageTypes.Message);
          return;
          }
          
        var text = this.textTextBox.Text;
        // The result replaces the box text; on an exception the text stays as it was and the
        // message is shown.
        var newText = this._translationUtils.TranslateText(text);

        this.textTextBox.Text = newText;
        }
      catch (Exception ex)
        {
        MessageView.Show(this, ex.Message, MessageTypes.Message);
        }
      finally
        {
        this.Cursor = Cursors.Arrow;
        }
      }//end TranslateText

    private void AdjustWindowSize()
      {
      if (WindowState == WindowState.Maximized)
        WindowState = WindowState.Normal;
      else
        WindowState = WindowState.Maximized;
      }// end AdjustWindowSize

    private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
      {
      if (e.ChangedButton == MouseButton.Left)
        {
        // DragMove needs the left button held, hence the check above; a double click toggles
        // maximize instead.
        if (e.ClickCount == 2)
          AdjustWindowSize();
        else
          DragMove();
        }
      }//end TitleBar_MouseDown

    private void MaximizeButton_Click(object sender, RoutedEventArgs e)
      {
      AdjustWindowSize();
      }//end MaximizeButton_Click

    private void MinimizeButton_Click(object sender, RoutedEventArgs e)
      {
      this.WindowState = System.Windows.WindowState.Minimized;
      }//end MinimizeButton_Click

    private void CloseButton_Click(object sender, RoutedEventArgs e)
      {
      // ShowDialog then returns false, and the lesson is left unchanged because only Add writes to
      // it.
      this.DialogResult = false;
      Close();
      }//end CloseButton_Click

    private void MenuButton_Click(object sender, RoutedEventArgs e)
      {
      // Opens the menu button's context menu to its right, or does nothing when there is none.
      var menu = ContextMenuService.GetContextMenu(sender as DependencyObject);
      if (menu is null)
        return;

      menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Right;
      menu.PlacementTarget = sender as UIElement;
      menu.IsOpen = true;
      }//end MenuButton_Click

    private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
      {
      MenuButton_Click(sender, e);
      // Marking the event handled stops it from routing further.
      e.Handled = true;
      }//end MenuButton_MouseUp

    private void Window_Closing(object sender, CancelEventArgs e)
      {
      try
        {
        // Detaches the window from its owner before closing, and any failure is ignored so closing
        // goes on.
        if (this is not null)  
          this.Owner = null;
        }
      catch
        {
        // ignore
        }
      }//end Window_Closing

    private void Window_Loaded(object sender, RoutedEventArgs e)
      {
      InitializeProperties();
      }//end Window_Loaded

    private void HelpButton_Click(object sender, RoutedEventArgs e)
      {
      try
        {
        HelpView.ShowHelp("Game Editor");
        }
      catch (Exception ex)
        {
        MessageView.Show(this, ex);
        }
      }//end HelpButton_Click

    private void AddButon_Click(object sender, RoutedEventArgs e)
      {
      // The checks run in order. Each failure shows a message and returns, leaving the lesson
      // untouched; only blank text returns without a message.
      try
        {
        // validate if we have a local name
        if (string.IsNullOrWhiteSpace(this.localTextBox.Text))
          {
          var msg = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
          MessageView.Show(this, msg, MessageTypes.Message);
          return;
          }

        if (string.IsNullOrWhiteSpace(this.nameTextBox.Text))
          {
          var msg = AppUtils.GetLocalString("StrEnterNameAndText", "Enter name and text");
          MessageView.Show(this, msg, MessageTypes.Message);
          return;
          }

        // validate if we have English name
        if (Regex.IsMatch(this.nameTextBox.Text, @"[^\x00-\x7F]+", RegexOptions.IgnoreCase))
          {
          // Any character outside ASCII is rejected here.
          var msg = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
          MessageView.Show(this, msg, MessageTypes.Message);
          return;
          }

        // Validate Name
        if (!Regex.IsMatch(this.nameTextBox.Text, @"^[a-zA-Z0-9\s_]+$"))
          {
          // Invalid chars
          var msg = AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
          // Together with the check above, the name may hold only ASCII letters, digits,
          // whitespace and underscores. For example, "Lesson_2 Greek" passes but "Lesson-2" fails.
          MessageView.Show(this, msg, MessageTypes.Message);
          return;
          }

        // Validate Text
        if (string.IsNullOrWhiteSpace(this.textTextBox.Text))
          return;

        // Name and local name are trimmed, while the text is stored exactly as typed.
        this._lesson.LessonName = this.nameTextBox.Text.Trim();
        this._lesson.LocalName = this.localTextBox.Text.Trim();
        this._lesson.LessonText = this.textTextBox.Text;

        // ShowDialog returns true to the caller only on this path, after the lesson fields have
        // been overwritten.
        this.DialogResult = true;
        Close();
        }

      catch (Exception ex)
        {
        MessageView.Show(this, ex);
        }
      }// end AddButon_Click

    private void ImportButton_Click(object sender, RoutedEventArgs e)
      {
      try
        {
        // An open dialog for one file of any type, with no start folder set.
        var fileItem = new FileDialogItem(FileDialogTypes.Open, "ALL|*.*", false, "");

        var dlg = new FileDialogView(fileItem, this);
        // The path is read back from the same FileDialogItem handed to the dialog. The whole file
        // replaces the text box content, and any read error is shown as a message.
        if (dlg.ShowDialog() == true)
          {
          // Text from file name.
          using (var sr = new System.IO.StreamReader(fileItem.FileName))
            {
            this.textTextBox.Text = sr.ReadToEnd();
            }
          }
        }
      catch (Exception ex)
        {
        MessageView.Show(this, ex);
        }
      }//end ImportButton_Click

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
      }//end RemoveEnglishButton_Click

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
      }//end TranlateText_Click

    private void SpellCheckButton_Checked(object sender, RoutedEventArgs e)
      {
      try
        {
        // Checking the toggle enables spell checking with the language code, and unchecking only
        // disables it.
        SetSpellCheck();
        }
      catch (Exception ex)
        {
        MessageView.Show(this, ex);
        }
      }//end SpellCheckButton_Checked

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
      }//end SpellCheckButton_Unchecked
    }//end class
  }//end namespace
