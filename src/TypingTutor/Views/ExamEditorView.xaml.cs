/*
 * Provides a WPF window for creating, opening, editing and saving typing exams stored as .typeexam
 * files. PopulateFields copies an Exam object into the form controls, and PopulateExam copies the
 * controls back just before Exam.Save writes the file at _filePath. Edit handlers set the shared
 * _isChanged flag. CheckChanges reads that flag before New, Open and window closing, and offers to
 * save, discard or cancel. Keyboard shortcuts are bound only once the window has loaded, and the
 * menu and edit handlers report failures through MessageView instead of letting them escape.
 */
using Microsoft.Win32;
using System;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Imaging;
using TypingTutor.Models;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    public partial class ExamEditorView : Window
    {
        /// <summary>
        /// Path of the exam file being edited. Save asks for a new path whenever it is null or
        /// empty, so clearing it turns the next save into a save-as.
        /// </summary>
        private string _filePath = "";
        /// <summary>
        /// Set only by New or Open. PopulateFields reads it into the controls and PopulateExam
        /// writes the controls back into it.
        /// </summary>
        private Exam _exam;
        /// <summary>
        /// Set by every edit handler and by LoadPicture. Cleared after a successful save and after
        /// New, Open and initial setup.
        /// </summary>
        private bool _isChanged;
        public ExamEditorView ()
        {
            // Only the XAML is built here. The rest of the setup waits for Window_Loaded, when the
            // named controls exist.
            InitializeComponent ();
        }
        //----------------------------------------------
    private void InitializeProperties ()
        {
            LoadLogo ();
            languageComboBox.ItemsSource = LanguageUtils.AllLanguages;
            InitializeShortcutKeys ();
            // Reset after the controls are set up, so the window starts with no pending edits.
            _isChanged = false;
        }
        //----------------------------------------------
        private void SetSpellCheck ()
        {
            // Without a selected language the toggle is switched back off instead of turning spell
            // checking on.
            if (languageComboBox.SelectedItem != null && textTextBox != null)
            {
                var item = (LanguageItem)languageComboBox.SelectedItem;
                textTextBox.SpellCheck.IsEnabled = true;
                try
                {
                    // XmlLanguage.GetLanguage throws for a malformed language tag. Spell checking
                    // is then left enabled with the previous language, and the error appears as a
                    // toast.
                    textTextBox.Language = System.Windows.Markup.XmlLanguage.GetLanguage (item.LangCode);
                }
                catch (Exception ex)
                {
                    Toast.Show (ex);
                }
            }
            else
            {
                spellButton.IsChecked = false;
            }
        }
        //----------------------------------------------
        private void UnSetSpellCheck ()
        {
            if (textTextBox != null)
            {
                textTextBox.SpellCheck.IsEnabled = false;
            }
        }
        //----------------------------------------------
        private void LoadLogo ()
        {
            // Any failure here is swallowed, so the default logo and text stay in place.
            try
            {
                // Custom logo text from the settings replaces the default only when it is not
                // blank.
                if (!string.IsNullOrWhiteSpace (Properties.Settings.Default.LogoText))
                {
                    logoTextBlock.Text = Properties.Settings.Default.LogoText;
                }
                // A user-supplied Logo.png under the app-data Resources/Images folder is shown
                // unless the DeleteLogo setting is on.
                var mytypingtutorpath = Path.Combine (FileUtils.GetAppDataPath (), "Resources", "Images", "Logo.png");
                if (File.Exists (mytypingtutorpath) && (!Properties.Settings.Default.DeleteLogo))
                {
                    BitmapImage image = new (new Uri (mytypingtutorpath));
                    logoImage.Source = image;
                }
            }
            catch
            {
            }
        }
        //----------------------------------------------
        private void InitializeShortcutKeys () 
        {
            // Cleared first so that running this again does not stack duplicate bindings. Open
            // gets no shortcut in the list below.
            CommandBindings.Clear();
            AddShorcut ("Help", HelpButton, HelpButton_Click);
            AddShorcut ("New", NewButton, NewButton_Click);
            AddShorcut ("Clone", CloneButton, CloneButton_Click);
            AddShorcut ("Save", SaveButton, SaveButton_Click);
        }
        //----------------------------------------------
        private void AddShorcut (string shortcut, Button button, ExecutedRoutedEventHandler executed)
        {
            try
            {
                // When no gesture is configured under this name, the action gets no binding and
                // its tooltip stays unchanged.
                if (ShortcutUtils.GetGesture (shortcut) != null)
                {
                    KeyGesture keyGesture = ShortcutUtils.GetGesture (shortcut);
                    RoutedCommand routedCommand = new ();
                    routedCommand.InputGestures.Add (keyGesture);
                    // The shortcut follows its button's IsEnabled, so a disabled button cannot be
                    // triggered from the keyboard either.
                    CanExecuteRoutedEventHandler canExecuteRoutedEventHandler = (sender, e) =>
                    {
                        e.CanExecute = button.IsEnabled;
                    };
                    CommandBindings.Add (new CommandBinding (routedCommand, executed, canExecuteRoutedEventHandler));
                    // Appends the key text to the tooltip. For example, a tooltip "Save" with a
                    // Ctrl+S gesture becomes "Save Ctrl+S".
                    button.ToolTip = $"{button.ToolTip} {keyGesture.GetDisplayStringForCulture (System.Globalization.CultureInfo.CurrentCulture)}";
                }
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //---------------------------------------------
        private void PopulateFields ()
        {
            idTextBox.Text = _exam.Id;
            examTitleTextBox.Text = _exam.Title;
            // Selection is made by value, so the combo items must expose values matching
            // Exam.Language.
            languageComboBox.SelectedValue =  _exam.Language;
            // Minutes are shown in the hh:mm form the duration combo holds. For example, 90
            // minutes becomes "01:30".
            durationComboBox.SelectedValue = TimeSpan.FromMinutes (_exam.Duration).ToString ("hh\\:mm");
            wpmNumericControl.Value = _exam.WPM;
            accuracyNumericControl.Value = _exam.Accuracy;
            certificateCheckBox.IsChecked = _exam.Certificate;
            photoCheckBox.IsChecked = _exam.PhotoRequired;
            certificateTitleTextBox.Text = _exam.CertificateTitle;
            // With no logo of its own, the exam shows the built-in certificate logo. PopulateExam
            // later stores whatever image is shown, so saving writes this default image as the
            // exam's logo.
            if (_exam.Logo == null)
            {
                BitmapImage image = new (new Uri ("pack://application:,,,/TypingTutor;component/Images/General/CertificateLogo.png"));
                certificateLogoImage.Source = image;
            }
            else
            {
                certificateLogoImage.Source = _exam.Logo;
            }
            textTextBox.Text = _exam.Text;
        }
        //---------------------------------------------
        private void New ()
        {
            // A cancelled save prompt leaves the current exam untouched.
            if (!CheckChanges ())
            {
                return;
            }
            // The editing tabs become usable only once an exam exists.
            tabControl.IsEnabled = true;
            _filePath = "";
            _exam = new Exam();
            PopulateFields ();
            SaveButton.IsEnabled = true;
            _isChanged = false;
        }
        //---------------------------------------------
        private void Open ()
        {
            if (!CheckChanges ())
            {
                return;
            }
            FileDialogItem item = new (FileDialogTypes.Open, "Exam file|*.typeexam", false, "");
            if (new FileDialogView (item, this).ShowDialog() == true)
            {
                // Load runs on a new instance, so _exam and _filePath are replaced only after Load
                // returns.
                Exam exam = new ();
                exam.Load (item.FileName);
                _filePath = item.FileName;
                _exam = exam;
                tabControl.IsEnabled = true;
                PopulateFields ();
                // This runs only when a file was loaded, and it undoes the flags that
                // PopulateFields raised.
                _isChanged = false;
            }
            // These run even when the open dialog is cancelled.
            SaveButton.IsEnabled = true;
            CloneButton.IsEnabled = true;
        }
        //-----------------------------------------
        private void Clone ()
        {
            // Only the path is forgotten; the form keeps the current exam. The next Save therefore
            // asks for a new file and writes a copy, and nothing is written at this point.
            _filePath = null;
            Toast.Show (AppUtils.GetLocalString ("StrDone", "Done"), false);
        }
        //------------------------------------------
        private bool Validate ()
        {
            string strErrorText;
            // Id, title, duration, a WPM and accuracy of at least 1, and a certificate title when
            // a certificate is requested are all required.
            if (string.IsNullOrWhiteSpace (idTextBox.Text) ||
                string.IsNullOrWhiteSpace (examTitleTextBox.Text) ||
                durationComboBox.SelectedValue == null ||
                wpmNumericControl.Value < 1 ||
                accuracyNumericControl.Value < 1 ||
                (certificateCheckBox.IsChecked == true && string.IsNullOrWhiteSpace (certificateTitleTextBox.Text)))
            {
                strErrorText = AppUtils.GetLocalString ("StrEnterMandatoryFields", "Please enter mandatory fields");
                MessageView.Show (this, strErrorText, MessageTypes.Message);
                return false;
            }
            // Checked separately so the second tab can be brought forward to show the empty exam
            // text.
            if (string.IsNullOrWhiteSpace (textTextBox.Text))
            {
                strErrorText = AppUtils.GetLocalString ("StrEnterMandatoryFields", "Please enter mandatory fields");
                MessageView.Show (this, strErrorText, MessageTypes.Message);
                tabControl.SelectedIndex = 1;
                return false;
            }
            return true;
        }
        //-----------------------------------
        private void PopulateExam ()
        {
            // Relies on Validate having passed, in particular that a duration is selected.
            _exam.Id = idTextBox.Text.Trim ();
            _exam.Title = examTitleTextBox.Text.Trim ();
            // Splits the hh:mm text back into hours and minutes. For example, "01:30" gives ["01",
            // "30"], and the Duration line below computes 1 * 60 + 30 = 90 minutes, the reverse of
            // PopulateFields.
            var dt = durationComboBox.SelectedValue.ToString ().Split (":".ToCharArray (), StringSplitOptions.RemoveEmptyEntries);
            _exam.Language = languageComboBox.SelectedValue.ToString ();
            _exam.Duration = int.Parse (dt[0]) * 60 + int.Parse (dt[1]);
            _exam.WPM = wpmNumericControl.Value;
            _exam.Accuracy = accuracyNumericControl.Value;
            _exam.Certificate = certificateCheckBox.IsChecked == true;
            _exam.PhotoRequired = photoCheckBox.IsChecked == true;
            _exam.CertificateTitle = certificateTitleTextBox.Text;
            // An image source that is not a BitmapImage is stored as null, and PopulateFields then
            // shows the default logo for it.
            _exam.Logo = certificateLogoImage.Source as BitmapImage;
            _exam.Text = textTextBox.Text;
        }
        //----------------------------------------------
        private bool CheckChanges ()
        {
            // Returns true when the caller may discard the current exam. Any error shows its
            // message and returns false, which blocks the New, Open or close.
            try
            {
                if (_isChanged)
                {
                    var strMessageText = $"{AppUtils.GetLocalString ("StrSaveChange", "Do you want to save the changes")}?";
                    var result = MessageView.Show (this, strMessageText, MessageTypes.Options);
                    // Cancel returns false, which makes Window_Closing keep the window open. No
                    // lets the close go on, and Yes does so only when the save succeeds.
                    if (result == MessageResults.Cancel)
                    {
                        return false;
                    }
                    if (result == MessageResults.Yes)
                    {
                        Save ();
                        // Save leaves _isChanged set when validation fails or the file dialog is
                        // cancelled. In those cases this returns false and the pending action
                        // stops.
                        return !_isChanged;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex.Message, MessageTypes.Message);
                return false;
            }
            return true;
        }
        //----------------------------------------------
        private void Save ()
        {
            // Form values reach _exam only after validation passes, so an invalid form never
            // changes the exam object.
            if (!Validate ())
            {
                return;
            }
            PopulateExam ();
            // A new or cloned exam has no path, so the user picks one here.
            if (string.IsNullOrEmpty (_filePath))
            {
                FileDialogItem item = new (FileDialogTypes.Save, "Exam file|*.typeexam", false, "");
                if (new FileDialogView (item, this).ShowDialog() == true)
                {
                    _filePath = item.FileName;
                }
            }
            // If the dialog was cancelled the path stays empty, nothing is written, and _isChanged
            // stays set.
            if (!string.IsNullOrWhiteSpace (_filePath))
            {
                _exam.Save (_filePath);
                _isChanged = false;
                Toast.Show (AppUtils.GetLocalString ("StrDone", "Done"), false);
            }
        }
        //--------------------------------------------
        private void LoadPicture ()
        {
            FileDialogItem item = new (FileDialogTypes.Open, "PNG JPEG|*.png;*.jpg;*.jpeg", false, "");
            if (new FileDialogView (item, this).ShowDialog () == true)
            {
                // The image is loaded straight from the chosen file's URI and only marks the exam
                // as changed. It reaches the exam only at the next Save.
                BitmapImage image = new (new Uri (item.FileName));
                certificateLogoImage.Source = image;
                _isChanged = true;
            }
        }
        //------------------------------------------
        private void Import ()
        {
            FileDialogItem item = new (FileDialogTypes.Open, "Text File|*.txt|All|*.*", false, "");
            if (new FileDialogView (item, this).ShowDialog() == true)
            {
                // Replaces the exam text with the whole file. StreamReader detects the encoding
                // from a byte-order mark and otherwise reads UTF-8.
                using var reader = new StreamReader (item.FileName);
                textTextBox.Text = reader.ReadToEnd ();
            }
        }
        //------------------------------------------
        private void ShowCount ()
        {
            // The character count includes spaces and line breaks. Words are runs of
            // non-whitespace: for example, "Hello,  world\n!" counts 15 characters and 3 words.
            charactersTextBlock.Text = textTextBox.Text.Length.ToString ();
            var matches = Regex.Matches (textTextBox.Text, "\\S+", RegexOptions.Singleline | RegexOptions.IgnoreCase);
            if (matches != null)
            {
                wordsTextBlock.Text = matches.Count.ToString ();
            }
            else
            {
                wordsTextBlock.Text = "0";
            }
        }
        //-------------------------------------------
        private void AdjustWindowSize ()
        {
            // Toggles between maximized and normal for both the title-bar double-click and the
            // maximize button.
            if ((WindowState == WindowState.Maximized))
            {
                WindowState = WindowState.Normal;
            }
            else
            {
                WindowState = WindowState.Maximized;
            }
        }
        #region TitleBar Events
        private void TitleBar_MouseDown (object sender, MouseButtonEventArgs e)
        {
            // DragMove needs the left button held down, which is why only left-button presses
            // reach it. A double-click resizes instead of dragging.
            if (e.ChangedButton == MouseButton.Left)
            {
                if (e.ClickCount == 2)
                {
                    AdjustWindowSize ();
                }
                else
                {
                    DragMove ();
                }
            }
        }
        //-------------------------------------------------
        private void MaximizeButton_Click (object sender, RoutedEventArgs e)
        {
            AdjustWindowSize ();
        }
        //-------------------------------------------------
        private void MinimizeButton_Click (object sender, RoutedEventArgs e)
        {
            WindowState = WindowState.Minimized;
        }
        //-------------------------------------------------
        private void CloseButton_Click (object sender, RoutedEventArgs e)
        {
            Close ();
        }
        //-------------------------------------------------
        private void MenuButton_Click (object sender, RoutedEventArgs e)
        {
            // Opens the button's attached context menu below the button. A button without a
            // context menu does nothing.
            if (ContextMenuService.GetContextMenu (sender as DependencyObject) is not ContextMenu contextMenu)
            {
                return;
            }
            contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }
        //-------------------------------------------------
        private void MenuButton_MouseUp (object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click (sender, e);
            // Marked handled so the mouse-up does not travel further once the menu is open.
            e.Handled = true;
        }
        #endregion TitleBar Events
        #region Window Events
        private void Window_Closing (object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                // A refused or failed change check cancels the close and keeps the window open.
                if (!CheckChanges ())
                {
                    e.Cancel = true;
                    return;
                }
                if (this != null)
                {
                    // Removes the shortcut bindings and detaches from the owner window as it
                    // closes.
                    CommandBindings.Clear();
                    Owner = null;
                }
            }
            catch
            {}
        }
        //-------------------------------------------------
        private void Window_Loaded (object sender, RoutedEventArgs e)
        {
            // Setup runs here rather than in the constructor so that settings, the logo and
            // shortcuts are applied to loaded controls.
            InitializeProperties ();
        }
        #endregion Window Events
        #region Menu Events
        //-------------------------------------------------
        private void HelpButton_Click (object sender, RoutedEventArgs e)
        {
            // Opens the help topic for exam design.
            HelpView.ShowHelp ("Design Exam");
        }
        //-------------------------------------------------
        private void NewButton_Click (object sender, RoutedEventArgs e)
        {
            try
            {
                // Errors from New, including those from its save prompt, are shown rather than
                // thrown.
                New ();
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void OpenButton_Click (object sender, RoutedEventArgs e)
        {
            try
            {
                Open ();
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void SaveButton_Click (object sender, RoutedEventArgs e)
        {
            try
            {
                Save ();
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void LogoButton_Click (object sender, RoutedEventArgs e)
        {
            try
            {
                LoadPicture ();
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void ImportButton_Click (object sender, RoutedEventArgs e)
        {
            try
            {
                Import ();
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void CloneButton_Click (object sender, RoutedEventArgs e)
        {
            try
            {
                Clone ();
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void TextTextBox_TextChanged (object sender, TextChangedEventArgs e)
        {
            try
            {
                // The counts are refreshed on every edit of the exam text, and the edit also marks
                // the exam as changed.
                ShowCount ();
                _isChanged = true;
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void SpellCheckButton_Checked (object sender, RoutedEventArgs e)
        {
            try
            {
                SetSpellCheck ();
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void SpellCheckButton_Unchecked (object sender, RoutedEventArgs e)
        {
            try
            {
                UnSetSpellCheck ();
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void TextBox_TextChanged (object sender, TextChangedEventArgs e)
        {
            try
            {
                // Shared by the other text boxes: any edit marks the exam as changed.
                _isChanged = true;
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        //-------------------------------------------------
        private void ComboBox_SelectionChanged (object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // Any change of a combo selection, such as language or duration, marks the exam as
                // changed.
                _isChanged = true;
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }      
        }
        //-------------------------------------------------
        private void CheckBox_Checked (object sender, RoutedEventArgs e)
        {
            try
            {
                // Checking a box marks the exam as changed.
                _isChanged = true;
            }
            catch (Exception ex)
            {
                MessageView.Show (this, ex);
            }
        }
        #endregion Menu Events
    }
}
