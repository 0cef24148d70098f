/*
 * Loads the application's settings into the controls of a multi-tab options window, checks the
 * user's choices, and writes them back to Settings.Default when OK is pressed. Window_Loaded calls
 * InitializeProperties, which fills the shared lists and then runs one Initialize method per tab.
 * OKButton_Click calls SaveProperties, which runs Validated, then SetProperties with its matching
 * Set method per tab, then Settings.Default.Save, and closes with DialogResult true. Some state
 * lives in fields between those calls: the picked logo image, the input language seen at load
 * time, and cloned shortcut items that are copied back to ShortcutUtils only on save. The Advanced
 * tab's user, measure and log actions take effect as soon as their buttons are clicked; a factory
 * reset needs a long press on its button.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Resources;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Imaging;
using TypingTutor.Controls;
using TypingTutor.Properties;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for OptionsView.xaml
    /// </summary>
    public partial class OptionsView : Window
    {
        #region fields
        /// <summary>
        /// Set when the user picks a file in OpenLogoImage and cleared by DeleteLogoImage.
        /// SaveImage writes this image as Logo.png only when it is not null, so a logo reaches the
        /// disk only after a new pick followed by OK.
        /// </summary>
        private BitmapImage _logoImage;
        /// <summary>
        /// Name of the input language that was active when the window loaded. SetGeneralPropertoes
        /// compares the chosen language with it, so LanguageUtils.SetInputLanguage runs only when
        /// the user actually picks a different one.
        /// </summary>
        private string _inputLanguageName;
        /// <summary>
        /// Time of the mouse-down on the factory reset radio button. The mouse-up handler subtracts
        /// it from the current time to measure how long the button was held.
        /// </summary>
        private DateTime _resetStartTime;
        /// <summary>
        /// One list instance serves as the items of the move-next combo boxes on the Lessons,
        /// Practice, Tests and Numeric tabs. In each pair the first string is fixed text and the
        /// second is the text localized through AppUtils.GetLocalString.
        /// </summary>
        private List<KeyValuePair<string, string>> _moveNextItems = new List<KeyValuePair<string, string>>();
        /// <summary>
        /// Logo text as it stood after loading. If the LogoText setting was blank, the text box
        /// keeps its markup default and that default is recorded here, so LogoText is saved only
        /// when the user edits the text.
        /// </summary>
        private string _logoTitle = string.Empty;
        /// <summary>
        /// Working copies of the application's shortcuts, shown in shortcutsListBox.
        /// ValidateShortcuts checks these edits before saving and SetShortcuts commits them, so
        /// closing without OK leaves the live shortcuts unchanged.
        /// </summary>
        private ObservableCollection<ShortcutItem> _shortcutItems = new ObservableCollection<ShortcutItem>();
        #endregion fields

        #region constructor

        /// <summary>
        /// An index of zero or more collapses every other tab and selects the tab at that index, so
        /// the window shows a single page. The default of -1 shows all tabs. Settings are not read
        /// here; that waits for Window_Loaded.
        /// </summary>
        public OptionsView(int index = -1)
        {
            InitializeComponent();

            //show only selected tab
            if (index >= 0)
            {
                // Collapsed tabs stay in tabControl.Items. ResizeTabItems divides the width by the
                // full item count, so hidden tabs still take their share.
                foreach (TabItem item in tabControl.Items)
                {
                    if (tabControl.Items.IndexOf(item) != index)
                        item.Visibility = Visibility.Collapsed;
                }
                //
                tabControl.SelectedIndex = index;
            }
        }
        #endregion constructor

        #region private
        /// <summary>
        /// Runs from Window_Loaded. The move-next pairs, themes and finger types are filled before
        /// the per-tab methods because those methods bind combo boxes to these lists.
        /// ResizeTabItems runs last because it needs the window loaded and its layout measured.
        /// </summary>
        private void InitializeProperties()
        {
            // Hide translateButton for users  
            try
            {
                // The translate button stays visible only when AppUtils.IsDebug reports true. A
                // failure here is only logged, so loading the settings continues.
                if (!AppUtils.IsDebug() && translateButton != null)
                    translateButton.Visibility = Visibility.Collapsed;
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
            }
            //
            PopulateMoveNext();
            // These calls fill AppUtils.Themes and KeyboardUtils.FingerTypes, which themeComboBox
            // and the finger-type combo boxes read as item sources below.
            AppUtils.PopulateThemes();
            KeyboardUtils.LoadFingerTypes();
            //
            InitializGeneralPeroperties();
            InitializLessonsPeroperties();
            InitializePracticeProperties();
            InitializeTestsProperties();
            InitializeGamesProperties();
            InitializeKidsProperties();
            InitializeNumericProperties();
            InitializeBlindfoldProperties();
            InitializeOtherProperties();
            InitializeAdvancedProperties();
            //
            ResizeTabItems();
        }
        /// <summary>
        /// Copies each tab's controls into Settings.Default in a fixed order. The general and other
        /// tabs catch their own errors, so a failure there is shown and the later tabs still run.
        /// An exception from any other tab ends the sequence at that point and is shown without
        /// being rethrown, so SaveProperties still saves whatever was copied before it.
        /// </summary>
        private void SetProperties()
        {
            try
            {
                SetGeneralPropertoes();
                SetLessonsPeroperties();
                SetPracticeProperties();
                SetTestsProperties();
                SetGamesProperties();
                SetKidsProperties();
                SetNumericProperties();
                SetBlindfoldProperties();
                SetOtherProperties();
                SetAdvancedProperties();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Clears the list first so that a second call does not duplicate the three entries: on
        /// complete, on space key and on return key. Each display text falls back to its English
        /// form when no localized string is found.
        /// </summary>
        private void PopulateMoveNext()
        {
            _moveNextItems.Clear();
            _moveNextItems.Add(new KeyValuePair<string, string>("On Complete", AppUtils.GetLocalString("StrOnComplete", "On Complete")));
            _moveNextItems.Add(new KeyValuePair<string, string>("On Space Key", AppUtils.GetLocalString("StrOnSpaceKey", "On Space Key")));
            _moveNextItems.Add(new KeyValuePair<string, string>("On Return Key", AppUtils.GetLocalString("StrOnReturnKey", "On Return Key")));
        }

        /// <summary>
        /// Blocking checks come first: a course and a keyboard must be selected, and their
        /// languages must match. A keyboard that differs from the input language asks the user to
        /// confirm. A voice or course language that differs from the UI language only shows a
        /// toast. The shortcut check runs last, and the method returns true only if every blocking
        /// check passes.
        /// </summary>
        private bool Validated()
        {
            if (coursesComboBox.SelectedItem == null)
            {
                // Please select course
                //
                string message = AppUtils.GetLocalString("StrSelectCourse", "Please select course");
                MessageView.Show(this, message, MessageTypes.Message);
                return false;
            }
            if (keyboardsComboBox.SelectedItem == null)
            {
                // Please select Keyboard
                //
                string message = AppUtils.GetLocalString("StrSelectKeyboard", "Please select Keyboard");
                MessageView.Show(this, message, MessageTypes.Message);
                return false;
            }
            // Optional lists fall back to their first entry, so the casts below read an item
            // instead of requiring a selection from the user.
            if (languageComboBox.SelectedItem == null)
                languageComboBox.SelectedIndex = 0;
            if (voiceComboBox.SelectedItem == null)
                voiceComboBox.SelectedIndex = 0;
            if (inputLanguageComboBox.SelectedItem == null)
                inputLanguageComboBox.SelectedIndex = 0;

            //
            CourseItem scourseItem = (CourseItem)coursesComboBox.SelectedItem;
            KeyboardItem keyboard = (KeyboardItem)keyboardsComboBox.SelectedItem;
            LanguageItem uiLanguage = (LanguageItem)languageComboBox.SelectedItem;
            VoiceItem voice = (VoiceItem)voiceComboBox.SelectedItem;
            LanguageItem inputLanguage = (LanguageItem)inputLanguageComboBox.SelectedItem;
            //
            if (scourseItem.Language != keyboard.Language)
            {
                // Course and keyboard languages are compared as plain values. If they differ, an
                // alert is shown and the save stops, and the window stays open for the user to
                // correct the choice.
                string message = AppUtils.GetLocalString("StrCourseKeyboardLanguagesDiffrent", "Course and keyboard languages are different");
                message += Environment.NewLine + AppUtils.GetLocalString("StrSelectCorrectKeyboard", "Select correct keyboard for the course course");
                //
                MessageView.Show(this, message, MessageTypes.Alert);
                return false;
            }
            // A keyboard and input language mismatch only asks for confirmation. MessageView.Show
            // returns MessageResults.Yes for agreement, so any other result cancels the save.
            if (keyboard.Language != LanguageUtils.GetLanguageName(inputLanguage.Culture))
            {
                string message = AppUtils.GetLocalString("StrKeyboardInputLanguagesDiffrent", "Keyboard and Input languages are different");
                message += Environment.NewLine + AppUtils.GetLocalString("StrSureContinue", "Are you sure you want to continue") + "?";
                //
                if (MessageView.Show(this, message, MessageTypes.Question) != MessageResults.Yes)
                {
                    return false;
                }
            }
            //
            if (uiLanguage.Name != voice.Language)
            {
                // Only one language toast can appear. The voice mismatch is checked first, and the
                // course mismatch is reported only when the voice matches. For example, with an
                // English UI, a French voice and a German course, only the voice toast is shown.
                Toast.Show(AppUtils.GetLocalString("StrAppSpeechLanguagesDiffrent", "Application and voice languages are different"), false);
            }
            else if (scourseItem.Language != uiLanguage.Name)
            {
                Toast.Show(AppUtils.GetLocalString("StrAppCourseLanguagesDiffrent", "Application and course languages are different"), false);
            }
            //
            if (!ValidateShortcuts())
            {
                return false;
            }
            //
            return true;
        }
        /// <summary>
        /// A shortcut counts as invalid when GetGesture throws. The loop stops at the first bad
        /// item and names only that one, so the user fixes shortcuts one at a time.
        /// </summary>
        private bool ValidateShortcuts()
        {
            foreach (ShortcutItem shortcut in _shortcutItems)
            {
                try
                {
                    shortcut.GetGesture();
                }
                catch
                {
                    // Shortcut key Invalid value
                    //
                    string message = AppUtils.GetLocalString("StrShortcuts", "Shortcut Keys");
                    message += " " + shortcut.Name;
                    message += " " + AppUtils.GetLocalString("StrInvalidValue", "Invalid value");
                    MessageView.Show(this, message, MessageTypes.Alert);
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Binds each general combo box to its source list and selects the stored value. It also
        /// restores the logo text and image and records the starting input language for
        /// SetGeneralPropertoes.
        /// </summary>
        private void InitializGeneralPeroperties()
        {
            // Add items to Language ComboBox
            languageComboBox.ItemsSource = LanguageUtils.AppLanguages;
            // Set selected item of Language ComboBox
            languageComboBox.SelectedValue = Settings.Default.Language;

            // Add items to Voice ComboBox
            voiceComboBox.ItemsSource = SpeechUtils.VoicesItems;
            // Set selected item of Voice ComboBox
            if (!string.IsNullOrWhiteSpace(Settings.Default.Voice))
            {
                // A blank Voice setting leaves the combo box without a stored choice. Validated
                // then selects the first voice when the user saves.
                voiceComboBox.SelectedValue = Settings.Default.Voice;
            }
            // Add items to Theme ComboBox
            themeComboBox.ItemsSource = AppUtils.Themes;
            // Set selected item of Theme ComboBox
            string _theme = Settings.Default.SelectedTheme;
            themeComboBox.SelectedValue = _theme;

            // Set text in logoLableTextBox
            if (!string.IsNullOrWhiteSpace(Settings.Default.LogoText))
            {
                logoTextBox.Text = Settings.Default.LogoText;
            }
            _logoTitle = logoTextBox.Text;

            // Set image on logoImage
            string filePath = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");
            // The saved logo is used only if the file exists and DeleteLogo is false.
            // DeleteLogoImage sets that flag when it cannot remove the file, so a logo the user
            // asked to delete is not shown again.
            if (File.Exists(filePath) && !Settings.Default.DeleteLogo)
            {
                BitmapImage _logoImage = new BitmapImage();
                _logoImage.BeginInit();
                // With OnLoad the whole image is read into memory at EndInit and the file is
                // released, so Logo.png can later be overwritten or deleted while the image is
                // still on screen.
                _logoImage.CacheOption = BitmapCacheOption.OnLoad;
                _logoImage.UriSource = new Uri(filePath);
                _logoImage.EndInit();
                logoImage.Source = _logoImage;
            }

            // Add items to Courses ComboBox
            coursesComboBox.ItemsSource = CourseUtils.Courses;
            // Set selected item of Courses ComboBox
            coursesComboBox.SelectedItem = CourseUtils.SelectedCourse;

            // Add items to Keyboards ComboBox
            keyboardsComboBox.ItemsSource = KeyboardUtils.Keyboards;
            // Set selected item of Keyboards ComboBox
            keyboardsComboBox.SelectedItem = KeyboardUtils.SelectedKeyboard;

            ///////////////////////////////////////
            // Populate Input Language

            // Add items to InputLanguages ComboBox
            inputLanguageComboBox.ItemsSource = LanguageUtils.InputLanguages;
            // Set Current Input Language
            _inputLanguageName = LanguageUtils.CurrentInputLanguage.Name;
            // Set selected item of InputLanguages ComboBox
            inputLanguageComboBox.SelectedItem = LanguageUtils.CurrentInputLanguage;
        }
        /// <summary>
        /// Writes the general choices to Settings.Default. Its own catch shows an error and skips
        /// the remaining general fields after the failing line, but SetProperties still runs the
        /// other tabs.
        /// </summary>
        private void SetGeneralPropertoes()
        {
            try
            {
                // SelectedValue.ToString() throws if nothing is selected. The catch below reports
                // that instead of crashing the save.
                Settings.Default.Language = languageComboBox.SelectedValue.ToString();
                // Voice
                if (voiceComboBox.SelectedValue != null)
                {
                    Settings.Default.Voice = voiceComboBox.SelectedValue.ToString();
                }
                // Theme
                Settings.Default.SelectedTheme = themeComboBox.SelectedValue.ToString();
                // LogoText
                if (_logoTitle != logoTextBox.Text)
                    Settings.Default.LogoText = logoTextBox.Text;
                //Logo Image
                string filePath = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");
                // SaveImage writes only when a new logo was picked in this session and no deletion
                // is pending, so an untouched logo is not re-encoded.
                SaveImage(filePath);
                // Courses
                Settings.Default.SelectedCourse = coursesComboBox.SelectedValue.ToString();
                // Keyboards
                Settings.Default.SelectedKeyboard = keyboardsComboBox.SelectedValue.ToString();
                //
                LanguageItem _selectedInputLanguage = (LanguageItem)inputLanguageComboBox.SelectedItem;
                // Comparing names avoids switching the system input language when the user leaves
                // the selection unchanged.
                if (_selectedInputLanguage.Name != _inputLanguageName)
                {
                    LanguageUtils.SetInputLanguage(_selectedInputLanguage.Name);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Restores the Lessons tab from settings. The audio and video radio buttons are only ever
        /// set to checked. When both settings are false, the buttons keep their state from markup;
        /// when both are true, video is set last.
        /// </summary>
        private void InitializLessonsPeroperties()
        {
            lessonKeysSoundCheckBox.IsChecked = Settings.Default.LessonTypeSound;
            lessonErrorSoundCheckBox.IsChecked = Settings.Default.LessonErrorSound;
            lessonSpeechCheckBox.IsChecked = Settings.Default.LessonSpeech;
            lessonInstrSpeechCheckBox.IsChecked = Settings.Default.LessonTypeInstruct;
            lessonKeyPreviewCheckBox.IsChecked = Settings.Default.LessonKeyPreview;
            //
            lessonFingerTypeComboBox.ItemsSource = KeyboardUtils.FingerTypes;
            // Selection is made by value from KeyboardUtils.FingerTypes. If the stored value
            // matches no item, the combo box stays empty, and the later SelectedValue.ToString()
            // in SetLessonsPeroperties throws.
            lessonFingerTypeComboBox.SelectedValue = Settings.Default.LessonFingerPreviewType;
            //
            lessonKeysColorsCheckBox.IsChecked = Settings.Default.LessonKeyboardColors;
            lessonFingerColorsCheckBox.IsChecked = Settings.Default.LessonKeyboardFingerLines;
            //
            if (Settings.Default.LessonAudio)
                lessonAudioRadioButton.IsChecked = true;
            if (Settings.Default.LessonVideo)
                lessonVideoRadioButton.IsChecked = true;
            //
            lessonNextComboBox.ItemsSource = _moveNextItems;
            lessonNextComboBox.SelectedValue = Settings.Default.LessonMoveNext;
            //
            lessonBackKeyCheckBox.IsChecked = Settings.Default.LessonBackKey;
            lessonErrorStayCheckBox.IsChecked = Settings.Default.LessonErrorStay;
        }
        /// <summary>
        /// AppUtils.GetCheckedValue turns each check box or radio button into a bool. Both combo
        /// boxes are read with SelectedValue.ToString(), so an empty selection throws and
        /// SetProperties skips the remaining tabs.
        /// </summary>
        private void SetLessonsPeroperties()
        {
            Settings.Default.LessonTypeSound = AppUtils.GetCheckedValue(lessonKeysSoundCheckBox);
            Settings.Default.LessonErrorSound = AppUtils.GetCheckedValue(lessonErrorSoundCheckBox);
            Settings.Default.LessonSpeech = AppUtils.GetCheckedValue(lessonSpeechCheckBox);
            Settings.Default.LessonTypeInstruct = AppUtils.GetCheckedValue(lessonInstrSpeechCheckBox);
            Settings.Default.LessonKeyPreview = AppUtils.GetCheckedValue(lessonKeyPreviewCheckBox);
            Settings.Default.LessonFingerPreviewType = lessonFingerTypeComboBox.SelectedValue.ToString();
            Settings.Default.LessonKeyboardColors = AppUtils.GetCheckedValue(lessonKeysColorsCheckBox);
            Settings.Default.LessonKeyboardFingerLines = AppUtils.GetCheckedValue(lessonFingerColorsCheckBox);
            // The two radio buttons are saved to separate settings rather than to one choice
            // value.
            Settings.Default.LessonAudio = AppUtils.GetCheckedValue(lessonAudioRadioButton);
            Settings.Default.LessonVideo = AppUtils.GetCheckedValue(lessonVideoRadioButton);
            // Move Next
            Settings.Default.LessonMoveNext = lessonNextComboBox.SelectedValue.ToString();
            Settings.Default.LessonBackKey = AppUtils.GetCheckedValue(lessonBackKeyCheckBox);
            Settings.Default.LessonErrorStay = AppUtils.GetCheckedValue(lessonErrorStayCheckBox);
        }
        /// <summary>
        /// Restores the Practice tab: sound, speech and display check boxes, the repeat count, the
        /// move-next choice and the timed-practice thresholds for minimum WPM and accuracy.
        /// </summary>
        private void InitializePracticeProperties()
        {
            // Initialize checkboxes
            practiceKeysSoundCheckBox.IsChecked = Settings.Default.PracticeTypeSound;
            practiceErrorSoundCheckBox.IsChecked = Settings.Default.PracticeErrorSound;
            practiceSpeechCheckBox.IsChecked = Settings.Default.PracticeSpeech;
            practiceInstrSpeechCheckBox.IsChecked = Settings.Default.PracticeTypeInstruct;
            practiceBackKeyCheckBox.IsChecked = Settings.Default.PracticeBackKey;
            practiceKeyPreviewCheckBox.IsChecked = Settings.Default.PracticeKeyPreview;

            practiceFingerTypeComboBox.ItemsSource = KeyboardUtils.FingerTypes;
            practiceFingerTypeComboBox.SelectedValue = Settings.Default.PracticeFingerPreviewType;
            practiceHandsCheckBox.IsChecked = Settings.Default.PracticeHands;
            practiceKeysColorsCheckBox.IsChecked = Settings.Default.PracticeKeyboardColors;
            practiceFingerColorsCheckBox.IsChecked = Settings.Default.PracticeKeyboardFingerLines;
            practiceEditTextCheckBox.IsChecked = Settings.Default.PracticeTextEditable;
            practiceRuntimeMeasuresCheckBox.IsChecked = Settings.Default.PracticeRuntimeMeasures;

            // Number control Count
            practiceTryCountNumericControl.Value = Settings.Default.PracticeRepeatCount;
            // Move Next
            practiceNextComboBox.ItemsSource = _moveNextItems;
            // Uses the shared move-next pairs. The stored value must match an item's value for a
            // selection to appear.
            practiceNextComboBox.SelectedValue = Settings.Default.PracticeMoveNext;
            // Timed Practice
            // Initialize Number Controls
            practiceMinWPMNumericControl.Value = Settings.Default.PracticeMinWPM;
            practiceMinAccNumericControl.Value = Settings.Default.PracticeMinAccuracy;
            practiceErrorStayCheckBox.IsChecked = Settings.Default.PracticeErrorStay;
        }
        /// <summary>
        /// Mirrors InitializePracticeProperties field by field. The numeric controls' Value is
        /// stored directly, with no range check here.
        /// </summary>
        private void SetPracticeProperties()
        {
            Settings.Default.PracticeTypeSound = AppUtils.GetCheckedValue(practiceKeysSoundCheckBox);
            Settings.Default.PracticeErrorSound = AppUtils.GetCheckedValue(practiceErrorSoundCheckBox);
            Settings.Default.PracticeSpeech = AppUtils.GetCheckedValue(practiceSpeechCheckBox);
            Settings.Default.PracticeTypeInstruct = AppUtils.GetCheckedValue(practiceInstrSpeechCheckBox);
            Settings.Default.PracticeBackKey = AppUtils.GetCheckedValue(practiceBackKeyCheckBox);
            Settings.Default.PracticeKeyPreview = AppUtils.GetCheckedValue(practiceKeyPreviewCheckBox);
            Settings.Default.PracticeFingerPreviewType = practiceFingerTypeComboBox.SelectedValue.ToString();
            Settings.Default.PracticeHands = AppUtils.GetCheckedValue(practiceHandsCheckBox);
            Settings.Default.PracticeKeyboardColors = AppUtils.GetCheckedValue(practiceKeysColorsCheckBox);
            Settings.Default.PracticeKeyboardFingerLines = AppUtils.GetCheckedValue(practiceFingerColorsCheckBox);
            Settings.Default.PracticeTextEditable = AppUtils.GetCheckedValue(practiceEditTextCheckBox);
            Settings.Default.PracticeRuntimeMeasures = AppUtils.GetCheckedValue(practiceRuntimeMeasuresCheckBox);
            Settings.Default.PracticeRepeatCount = practiceTryCountNumericControl.Value;
            Settings.Default.PracticeMoveNext = practiceNextComboBox.SelectedValue.ToString();
            Settings.Default.PracticeMinWPM = practiceMinWPMNumericControl.Value;
            Settings.Default.PracticeMinAccuracy = practiceMinAccNumericControl.Value;
            Settings.Default.PracticeErrorStay = AppUtils.GetCheckedValue(practiceErrorStayCheckBox);
        }
        /// <summary>
        /// Restores game sound and runtime-score options, and selects the typing font size from the
        /// shared LanguageUtils.FontSizes list.
        /// </summary>
        private void InitializeGamesProperties()
        {
            gamesKeysSoundCheckBox.IsChecked = Settings.Default.GamesTypeSound;
            gamesRuntimeScoresCheckBox.IsChecked = Settings.Default.GamesRuntimeMeasures;
            // Set font size combo boxes
            gamesFontSizeComboBox.ItemsSource = LanguageUtils.FontSizes;
            gamesFontSizeComboBox.SelectedValue = Settings.Default.GamesTypingFontSize;
        }
        /// <summary>
        /// Font size is stored only when an item is selected. Otherwise the previous setting stays.
        /// </summary>
        private void SetGamesProperties()
        {
            Settings.Default.GamesTypeSound = AppUtils.GetCheckedValue(gamesKeysSoundCheckBox);
            Settings.Default.GamesRuntimeMeasures = AppUtils.GetCheckedValue(gamesRuntimeScoresCheckBox);
            // Font Size
            if (gamesFontSizeComboBox.SelectedItem != null)
            {
                // The selected item is converted to text and parsed, so an item of 24 becomes "24"
                // and then the integer 24. Text that is not a number throws int.Parse's
                // FormatException, which SetProperties reports.
                Settings.Default.GamesTypingFontSize = int.Parse(gamesFontSizeComboBox.SelectedItem.ToString());
            }
        }
        /// <summary>
        /// Restores the Kids tab. Unlike the other typing tabs, it has no repeat count, move-next
        /// choice or WPM thresholds, but it adds the speak-word option.
        /// </summary>
        private void InitializeKidsProperties()
        {
            // Initialize checkboxes
            kidsKeysSoundCheckBox.IsChecked = Settings.Default.KidsTypeSound;
            kidsErrorSoundCheckBox.IsChecked = Settings.Default.KidsErrorSound;
            kidsSpeechCheckBox.IsChecked = Settings.Default.KidsSpeech;
            kidsSayWordCheckBox.IsChecked = Settings.Default.KidsSpeakWord;
            kidsInstrSpeechCheckBox.IsChecked = Settings.Default.KidsTypeInstruct;
            kidsKeyPreviewCheckBox.IsChecked = Settings.Default.KidsKeyPreview;
            kidsFingerTypeComboBox.ItemsSource = KeyboardUtils.FingerTypes;
            kidsFingerTypeComboBox.SelectedValue = Settings.Default.KidsFingerPreviewType;
            kidsHandsCheckBox.IsChecked = Settings.Default.KidsHands;
            kidsKeysColorsCheckBox.IsChecked = Settings.Default.KidsKeyboardColors;
            kidsFingerColorsCheckBox.IsChecked = Settings.Default.KidsKeyboardFingerLines;
            kidsRuntimeMeasuresCheckBox.IsChecked = Settings.Default.KidsRuntimeMeasures;
            kidsErrorStayCheckBox.IsChecked = Settings.Default.KidsErrorStay;
        }
        /// <summary>
        /// Mirrors InitializeKidsProperties. The finger-type combo box needs a selection, or
        /// ToString on null throws.
        /// </summary>
        private void SetKidsProperties()
        {
            Settings.Default.KidsTypeSound = AppUtils.GetCheckedValue(kidsKeysSoundCheckBox);
            Settings.Default.KidsErrorSound = AppUtils.GetCheckedValue(kidsErrorSoundCheckBox);
            Settings.Default.KidsSpeech = AppUtils.GetCheckedValue(kidsSpeechCheckBox);
            Settings.Default.KidsSpeakWord = AppUtils.GetCheckedValue(kidsSayWordCheckBox);
            Settings.Default.KidsTypeInstruct = AppUtils.GetCheckedValue(kidsInstrSpeechCheckBox);
            Settings.Default.KidsKeyPreview = AppUtils.GetCheckedValue(kidsKeyPreviewCheckBox);
            Settings.Default.KidsFingerPreviewType = kidsFingerTypeComboBox.SelectedValue.ToString();
            Settings.Default.KidsHands = AppUtils.GetCheckedValue(kidsHandsCheckBox);
            Settings.Default.KidsKeyboardColors = AppUtils.GetCheckedValue(kidsKeysColorsCheckBox);
            Settings.Default.KidsKeyboardFingerLines = AppUtils.GetCheckedValue(kidsFingerColorsCheckBox);
            Settings.Default.KidsRuntimeMeasures = AppUtils.GetCheckedValue(kidsRuntimeMeasuresCheckBox);
            Settings.Default.KidsErrorStay = AppUtils.GetCheckedValue(kidsErrorStayCheckBox);
        }
        /// <summary>
        /// Restores the Tests tab, which has the same count, move-next and threshold controls as
        /// Practice but no error-stay check box.
        /// </summary>
        private void InitializeTestsProperties()
        {
            // Initialize checkboxes
            testsKeysSoundCheckBox.IsChecked = Settings.Default.TestsTypeSound;
            testsErrorSoundCheckBox.IsChecked = Settings.Default.TestsErrorSound;
            testsSpeechCheckBox.IsChecked = Settings.Default.TestsSpeech;
            testsEditTextCheckBox.IsChecked = Settings.Default.TestsTextEditable;
            testsRuntimeMeasuresCheckBox.IsChecked = Settings.Default.TestsRuntimeMeasures;

            // Number control Count
            testsTryCountNumericControl.Value = Settings.Default.TestsRepeatCount;
            // Move Next
            testsNextComboBox.ItemsSource = _moveNextItems;
            testsNextComboBox.SelectedValue = Settings.Default.TestsMoveNext;
            // Timed Practice
            // Initialize Number Controls
            testsMinWPMNumericControl.Value = Settings.Default.TestsMinWPM;
            testsMinAccNumericControl.Value = Settings.Default.TestsMinAccuracy;
        }
        /// <summary>
        /// Mirrors InitializeTestsProperties.
        /// </summary>
        private void SetTestsProperties()
        {
            Settings.Default.TestsTypeSound = AppUtils.GetCheckedValue(testsKeysSoundCheckBox);
            Settings.Default.TestsErrorSound = AppUtils.GetCheckedValue(testsErrorSoundCheckBox);
            Settings.Default.TestsSpeech = AppUtils.GetCheckedValue(testsSpeechCheckBox);
            Settings.Default.TestsTextEditable = AppUtils.GetCheckedValue(testsEditTextCheckBox);
            Settings.Default.TestsRuntimeMeasures = AppUtils.GetCheckedValue(testsRuntimeMeasuresCheckBox);
            Settings.Default.TestsRepeatCount = testsTryCountNumericControl.Value;
            Settings.Default.TestsMoveNext = testsNextComboBox.SelectedValue.ToString();
            Settings.Default.TestsMinWPM = testsMinWPMNumericControl.Value;
            Settings.Default.TestsMinAccuracy = testsMinAccNumericControl.Value;
        }
        /// <summary>
        /// Restores the Numeric tab, which has the same layout as Practice without the key preview,
        /// hands and keyboard color options.
        /// </summary>
        private void InitializeNumericProperties()
        {
            // Initialize checkboxes
            numericKeysSoundCheckBox.IsChecked = Settings.Default.NumericTypeSound;
            numericErrorSoundCheckBox.IsChecked = Settings.Default.NumericErrorSound;
            numericSpeechCheckBox.IsChecked = Settings.Default.NumericSpeech;
            numericEditTextCheckBox.IsChecked = Settings.Default.NumericTextEditable;
            numericRuntimeMeasuresCheckBox.IsChecked = Settings.Default.NumericRuntimeMeasures;

            // Number control Count
            numericTryCountNumericControl.Value = Settings.Default.NumericRepeatCount;
            // Move Next
            numericNextComboBox.ItemsSource = _moveNextItems;
            numericNextComboBox.SelectedValue = Settings.Default.NumericMoveNext;
            // Timed Practice
            // Initialize Number Controls
            numericMinWPMNumericControl.Value = Settings.Default.NumericMinWPM;
            numericMinAccNumericControl.Value = Settings.Default.NumericMinAccuracy;
            numericErrorStayCheckBox.IsChecked = Settings.Default.NumericErrorStay;
        }
        /// <summary>
        /// Mirrors InitializeNumericProperties.
        /// </summary>
        private void SetNumericProperties()
        {
            Settings.Default.NumericTypeSound = AppUtils.GetCheckedValue(numericKeysSoundCheckBox);
            Settings.Default.NumericErrorSound = AppUtils.GetCheckedValue(numericErrorSoundCheckBox);
            Settings.Default.NumericSpeech = AppUtils.GetCheckedValue(numericSpeechCheckBox);
            Settings.Default.NumericTextEditable = AppUtils.GetCheckedValue(numericEditTextCheckBox);
            Settings.Default.NumericRuntimeMeasures = AppUtils.GetCheckedValue(numericRuntimeMeasuresCheckBox);
            Settings.Default.NumericRepeatCount = numericTryCountNumericControl.Value;
            Settings.Default.NumericMoveNext = numericNextComboBox.SelectedValue.ToString();
            Settings.Default.NumericMinWPM = numericMinWPMNumericControl.Value;
            Settings.Default.NumericMinAccuracy = numericMinAccNumericControl.Value;
            Settings.Default.NumericErrorStay = AppUtils.GetCheckedValue(numericErrorStayCheckBox);
        }
        /// <summary>
        /// One string setting chooses which of five instruction check boxes is ticked. Any other
        /// value leaves all five in their markup state.
        /// </summary>
        private void InitializeBlindfoldProperties()
        {
            blindfoldKeysSoundCheckBox.IsChecked = Settings.Default.BlindfoldTypeSound;
            blindfoldErrorSoundCheckBox.IsChecked = Settings.Default.BlindfoldErrorSound;
            if (Settings.Default.BlindFoldInstruction == "Instruction")
                instructionCheckBox.IsChecked = true;
            else if (Settings.Default.BlindFoldInstruction == "Key")
                keyCheckBox.IsChecked = true;
            else if (Settings.Default.BlindFoldInstruction == "Letter")
                letterCheckBox.IsChecked = true;
            else if (Settings.Default.BlindFoldInstruction == "Word")
                wordCheckBox.IsChecked = true;
            else if (Settings.Default.BlindFoldInstruction == "Sentence")
                sentenceheckBox.IsChecked = true;
        }
        /// <summary>
        /// The five instruction check boxes are read in a fixed order and the first ticked one
        /// wins. For example, with both Key and Word ticked, "Key" is stored. With none ticked,
        /// BlindFoldInstruction keeps its old value.
        /// </summary>
        private void SetBlindfoldProperties()
        {
            // A null IsChecked, the third state of a three-state box, counts as false.
            Settings.Default.BlindfoldTypeSound = blindfoldKeysSoundCheckBox.IsChecked != null && blindfoldKeysSoundCheckBox.IsChecked.Value;
            Settings.Default.BlindfoldErrorSound = blindfoldErrorSoundCheckBox.IsChecked != null && blindfoldErrorSoundCheckBox.IsChecked.Value;
            if (instructionCheckBox.IsChecked == true)
            {
                Settings.Default.BlindFoldInstruction = "Instruction";
            }
            else if (keyCheckBox.IsChecked == true)
            {
                Settings.Default.BlindFoldInstruction = "Key";
            }
            else if (letterCheckBox.IsChecked == true)
            {
                Settings.Default.BlindFoldInstruction = "Letter";
            }
            else if (wordCheckBox.IsChecked == true)
            {
                Settings.Default.BlindFoldInstruction = "Word";
            }
            else if (sentenceheckBox.IsChecked == true)
            {
                Settings.Default.BlindFoldInstruction = "Sentence";
            }
        }
        /// <summary>
        /// Restores the button-sound, designer-visibility, typewriter, virtual font size and
        /// welcome options, then loads the editable shortcut copies.
        /// </summary>
        private void InitializeOtherProperties()
        {
            buttonSoundsCheckBox.IsChecked = Settings.Default.FocusSound;
            examDesignerCheckBox.IsChecked = Settings.Default.ExamDesignerVisible;
            courseDesignerCheckBox.IsChecked = Settings.Default.CourseDesignerVisible;
            keyboardDesignerCheckBox.IsChecked = Settings.Default.KeyboardDesignerVisible;
            typewriterPowerOnCheckBox.IsChecked = Settings.Default.TypewriterPowerOn;
            // Set font size combo boxes
            vrtualFontSizeComboBox.ItemsSource = LanguageUtils.FontSizes;
            // Unlike the games combo box, selection here is by item, so the stored integer must
            // equal an item in FontSizes for one to be selected.
            vrtualFontSizeComboBox.SelectedItem = Settings.Default.VirtualFontSize;
            //
            welcomeCheckBox.IsChecked = Settings.Default.ShowWelcomeAtStartup;
            //
            InitializeShortcuts();
        }
        /// <summary>
        /// Besides copying the check boxes and font size, this commits the shortcut copies through
        /// SetShortcuts. That saves the shortcuts on their own, before Settings.Default.Save runs.
        /// </summary>
        private void SetOtherProperties()
        {
            try
            {
                Settings.Default.FocusSound = buttonSoundsCheckBox.IsChecked != null && buttonSoundsCheckBox.IsChecked.Value;
                Settings.Default.ExamDesignerVisible = examDesignerCheckBox.IsChecked != null && examDesignerCheckBox.IsChecked.Value;
                Settings.Default.CourseDesignerVisible = courseDesignerCheckBox.IsChecked != null && courseDesignerCheckBox.IsChecked.Value;
                Settings.Default.KeyboardDesignerVisible = keyboardDesignerCheckBox.IsChecked != null && keyboardDesignerCheckBox.IsChecked.Value;
                // Checking == true gives the same result as the null check on the lines above:
                // only a ticked box is true.
                Settings.Default.TypewriterPowerOn = typewriterPowerOnCheckBox.IsChecked == true;
                //font Size
                if (vrtualFontSizeComboBox.SelectedItem != null)
                {
                    Settings.Default.VirtualFontSize = int.Parse(vrtualFontSizeComboBox.SelectedItem.ToString());
                }
                Settings.Default.ShowWelcomeAtStartup = welcomeCheckBox.IsChecked != null && welcomeCheckBox.IsChecked.Value;
                //
                SetShortcuts();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Fills the user list and the log file list. An error is shown but does not stop the rest
        /// of loading.
        /// </summary>
        private void InitializeAdvancedProperties()
        {
            try
            {
                SetUsers();
                logListBox.ItemsSource = LogUtils.GetLogs();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// The Advanced tab's actions take effect at once through their buttons, so nothing is
        /// copied here on save.
        /// </summary>
        private void SetAdvancedProperties()
        {

        }
        /// <summary>
        /// Resetting ItemsSource to null first makes the combo box rebuild its items even if
        /// UserUtils.Users returns the same collection instance after a change.
        /// </summary>
        private void SetUsers()
        {
            userComboBox.ItemsSource = null;
            userComboBox.ItemsSource = UserUtils.Users;
        }
        /// <summary>
        /// Restores every setting to its default and saves that at once. It then sets
        /// AppUtils.IsReset and closes with DialogResult true, so the caller can tell that a reset
        /// happened.
        /// </summary>
        private void FactoryReSet()
        {
            try
            {
                Settings.Default.Reset();
                Settings.Default.Save();
                AppUtils.IsReset = true;

                // exit 
                DialogResult = true;
                Close();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Each shortcut is cloned, so editing in the list box changes only these copies. The live
        /// ShortcutUtils entries change only in SetShortcuts.
        /// </summary>
        private void InitializeShortcuts()
        {
            _shortcutItems.Clear();

            foreach (ShortcutItem item in ShortcutUtils.Shortcuts.Values)
            {
                _shortcutItems.Add(item.Clone());
            }
            //
            shortcutsListBox.ItemsSource = _shortcutItems;
        }
        /// <summary>
        /// Replaces the whole shortcut set: it clears it, adds each edited copy, then persists it.
        /// Because the clear comes first, any shortcut missing from _shortcutItems is dropped.
        /// </summary>
        private void SetShortcuts()
        {
            ShortcutUtils.Clear();

            foreach (var item in _shortcutItems)
            {
                ShortcutUtils.Add(item);
            }
            ShortcutUtils.Save();
        }
        /// <summary>
        /// When validation fails, the method returns and the window stays open for corrections.
        /// Otherwise the finally block closes the window with DialogResult true even when saving
        /// threw, after the error has been shown.
        /// </summary>
        private void SaveProperties()
        {
            if (!Validated())
                return;

            try
            {
                SetProperties();
                Settings.Default.Save();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
            finally
            {
                DialogResult = true;
                Close();
            }
        }
        /// <summary>
        /// Clears _logoImage so that SaveImage writes nothing. On success the file is removed and
        /// DeleteLogo is cleared. If File.Delete fails, DeleteLogo is set so that loading ignores
        /// the leftover file. If the file is absent, the flag is left as it was. The flag is saved
        /// with the other settings on OK.
        /// </summary>
        private void DeleteLogoImage()
        {
            _logoImage = null;
            var filePath = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");
            if (File.Exists(filePath))
            {
                try
                {
                    File.Delete(filePath);
                    Settings.Default.DeleteLogo = false;
                }
                catch
                {
                    Settings.Default.DeleteLogo = true;
                }
            }

            // Set logo image
            object imgLogo = TryFindResource("ImgYourLogo");
            // TryFindResource returns null when no ImgYourLogo resource exists. In that case the
            // current image stays on the button.
            if (imgLogo != null)
            {
                BitmapImage imageLogo = (BitmapImage)imgLogo;
                logoImage.Source = imageLogo;
                logoButton.Content = logoImage;
            }
        }
        /// <summary>
        /// The picked PNG or JPEG is only shown here. It is written to the app data folder as
        /// Logo.png by SaveImage when OK is pressed.
        /// </summary>
        private void OpenLogoImage()
        {
            string strFilter = "PNG JPEG|*.png;*.jpg;*.jpeg";

            // Open save file
            var fileDialogItem = new FileDialogItem(FileDialogTypes.Open, strFilter, false);
            bool? result = new FileDialogView(fileDialogItem, this).ShowDialog();
            if (result == true)
            {
                Uri myUri = new Uri(fileDialogItem.FileName);
                _logoImage = new BitmapImage(myUri);
                logoImage.Source = _logoImage;
                logoButton.Content = logoImage;
            }
        }
        /// <summary>
        /// Re-encodes the image as PNG whatever its source format, so a picked JPEG still ends up
        /// as a PNG Logo.png. FileMode.Create overwrites any existing file. A successful write
        /// clears DeleteLogo.
        /// </summary>
        public void SaveImage(string filePath)
        {
            // Returns without writing when no new image was picked in this session or a deletion
            // is pending.
            if (_logoImage == null || Settings.Default.DeleteLogo)
            {
                return;
            }

            // Create logo folder it not exist
            if (!Directory.Exists(Path.GetDirectoryName(filePath)))
            {
                // Creates the Resources/Images folder under the app data path on first use, so the
                // FileStream below can open its file.
                Directory.CreateDirectory(Path.GetDirectoryName(filePath));
            }

            // Save to png file
            BitmapImage bi = _logoImage;
            using (FileStream stream = new FileStream(filePath, FileMode.Create))
            {
                PngBitmapEncoder encoder = new PngBitmapEncoder();
                encoder.Frames.Add(BitmapFrame.Create(bi));
                encoder.Save(stream);
                // This line is inside the using block, so the flag is cleared only after
                // encoder.Save has finished without throwing.
                Settings.Default.DeleteLogo = false;
            }
        }
        /// <summary>
        /// A blank or whitespace id does nothing. A new user gets UserTypes.User. If AddUser
        /// throws, the error text is shown and AddUserNoSave is then called with the same id and
        /// type.
        /// </summary>
        private void AddNewUser()
        {
            // Please enter user Id below
            string message = AppUtils.GetLocalString("StrEnterUserId", "Enter User Id");
            string userId = InputView.Show(this, message);
            if (!string.IsNullOrWhiteSpace(userId))
            {
                try
                {
                    // The selection is read before SetUsers, because resetting ItemsSource clears
                    // it; it is restored once the list is rebuilt.
                    var selectedUser = (UserItem)userComboBox.SelectedItem;
                    UserUtils.AddUser(userId, UserTypes.User);
                    SetUsers();
                    // restore selection
                    userComboBox.SelectedItem = selectedUser;
                    // Done
                    Toast.Show(AppUtils.GetLocalString("StrDone", "Done"));
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex.Message, MessageTypes.Error);
                    UserUtils.AddUserNoSave(userId, UserTypes.User);
                }
            }
        }
        /// <summary>
        /// Deletion needs a selected user that is not the current user, administrator rights, and
        /// confirmation. MessageView.Show returns MessageResults.Yes for agreement.
        /// </summary>
        private void DeleteUser()
        {
            // The guards run in order: a selection must exist, it must not be the current user,
            // and the account must be an administrator. Only then is the user asked to confirm.
            if (userComboBox.SelectedItem == null)
            {
                // Please select user
                string message1 = AppUtils.GetLocalString("StrSelectUser", "Please select user");
                MessageView.Show(this, message1, MessageTypes.Message);
                return;
            }
            // The current user is matched by comparing UserUtils.SelectedUser.Name with the combo
            // box's selected value as text.
            if (UserUtils.SelectedUser.Name == userComboBox.SelectedValue.ToString())
            {
                // Current user cannot be deleted.Select different user  an main window
                string message1 = AppUtils.GetLocalString("StrCantDeleteUser", "Current user cannot be deleted. Select different user on main window");
                MessageView.Show(this, message1, MessageTypes.Alert);
                return;
            }
            if (!UserUtils.IsAdministrator())
            {
                /// <note>
                /// Only windows administrator can delete the user and user measures.Please  logon as admin or contact 
                /// your desktop support
                /// </note>
                string message1 = AppUtils.GetLocalString("StrOnlyAdminUser", "Only windows administrator can delete the user and user measures.Please  logon as admin or contact your desktop support");
                MessageView.Show(this, message1, MessageTypes.Alert);
                return;
            }
            /// <note>
            /// This action will be logged. " + "Are you sure you want to delete
            /// </note>
            //
            string message = AppUtils.GetLocalString("StrLogged", "This action will be logged.");
            message += AppUtils.GetLocalString("StrDeleteItem", "Are you sure you want to delete") + "?";
            if (MessageView.Show(this, message, MessageTypes.Question) != MessageResults.Yes)
                return;
            //
            if (userComboBox.SelectedValue == null)
            {
                // SelectedValue is checked again after the confirmation dialog, before it is used
                // for logging and deletion.
                LogUtils.Log("Something wrong with userComboBox.SelectedValue in options view", 0);
                string message1 = AppUtils.GetLocalString("StrSelectUser", "Please select user");
                MessageView.Show(this, message1, MessageTypes.Message);
                return;
            }
            // Log
            LogUtils.Log(UserUtils.SelectedUser.Name + " deleted user " + userComboBox.SelectedValue.ToString(), 0);
            //
            string name = userComboBox.SelectedValue.ToString();
            // The name is taken before deletion because SetUsers rebuilds the list and clears the
            // selection.
            UserUtils.DeleteUser((UserItem)userComboBox.SelectedItem);
            SetUsers();
            // Log
            LogUtils.Log(UserUtils.SelectedUser.Name + " deleted user " + name, 0);
            // Done
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"));
        }
        /// <summary>
        /// Uses the same selection, administrator and confirmation guards as DeleteUser, except
        /// that there is no check against the current user, so its measures can also be removed.
        /// </summary>
        private void DeleteMeasures()
        {
            if (userComboBox.SelectedItem == null)
            {
                // Please select user
                string message1 = AppUtils.GetLocalString("StrSelectUser", "Please select user");
                MessageView.Show(this, message1, MessageTypes.Message);
                return;
            }
            // The user is taken before the confirmation dialog and is the item passed to
            // DeleteMeasures.
            UserItem user = (UserItem)userComboBox.SelectedItem;
            if (!UserUtils.IsAdministrator())
            {
                string message1 = AppUtils.GetLocalString("StrOnlyAdminUser", "Only windows administrator can delete the user and user measures.Please  logon as admin or contact your desktop support");
                MessageView.Show(this, message1, MessageTypes.Alert);
                return;
            }
            string message = AppUtils.GetLocalString("StrLogged", "This action will be logged.");
            message += AppUtils.GetLocalString("StrDeleteItem", "Are you sure you want to delete") + "?";
            if (MessageView.Show(this, message, MessageTypes.Question) != MessageResults.Yes)
                return;
            //
            if (userComboBox.SelectedValue == null)
            {
                LogUtils.Log("Something wrong with userComboBox.SelectedValue in options view", 0);
                string message1 = AppUtils.GetLocalString("StrSelectUser", "Please select user");
                MessageView.Show(this, message1, MessageTypes.Message);
                return;
            }
            //
            string name = userComboBox.SelectedValue.ToString();
            UserUtils.DeleteMeasures(user);
            // Log
            LogUtils.Log(UserUtils.SelectedUser.Name + " deleted user measures " + name, 0);
            // Done
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"));
        }
        /// <summary>
        /// Asks the Windows launcher to open the speech settings page. If that throws, the
        /// exception is logged and the same ms-settings URI is opened through the shell. An error
        /// from that second attempt is shown to the user.
        /// </summary>
        private async void OpenWindowsVoiceSettings()
        {
            try
            {
                try
                {
                    bool success = await Windows.System.Launcher.LaunchUriAsync(new Uri("ms-settings:speech"));
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    //
                    // Windows settings - Voice
                    Process.Start(new ProcessStartInfo("ms-settings:speech") { UseShellExecute = true });
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Same two-step launch as OpenWindowsVoiceSettings, for the keyboard settings page.
        /// </summary>
        public async void OpenWindowsInputSettings()
        {
            try
            {
                try
                {
                    bool success = await Windows.System.Launcher.LaunchUriAsync(new Uri("ms-settings:keyboard"));
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    //
                    // Windows settings - Input
                    Process.Start(new ProcessStartInfo("ms-settings:keyboard") { UseShellExecute = true });
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Does nothing without a selection. The list items are the FileInfo objects from
        /// LogUtils.GetLogs, and the selected file opens in Notepad.
        /// </summary>
        private void OpenLogFile()
        {
            // Check selected item
            if (logListBox.SelectedItem == null)
            {
                return;
            }

            try
            {
                var selectedItem = (FileInfo)logListBox.SelectedItem;

                // Open file in notepad
                Process.Start("notepad.exe", selectedItem.FullName);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Opens a non-modal feedback window owned by this one and passes it the selected log file.
        /// </summary>
        private void SendLogFile()
        {
            // Check selected item
            if (logListBox.SelectedItem == null)
            {
                return;
            }

            try
            {
                var selectedItem = (FileInfo)logListBox.SelectedItem;
                var wnd = new FeedbackView(selectedItem)
                {
                    Owner = this
                };
                // Open feedback window with the log file
                wnd.Show();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Asks for confirmation using the file's name, deletes the file, and reloads the list from
        /// LogUtils.GetLogs so the removed file disappears.
        /// </summary>
        private void DeleteLogFile()
        {
            // Check selected item
            if (logListBox.SelectedItem == null)
            {
                return;
            }

            // Item to delete
            var selectedItem = (FileInfo)logListBox.SelectedItem;
            try
            {
                // Are you sure you want to delete 
                string message = AppUtils.GetLocalString("StrDeleteItem", "Are you sure you want to delete") + " " + selectedItem.Name + "?";
                // MessageResults.Yes means the user agreed; any other result keeps the file.
                if (MessageView.Show(this, message, MessageTypes.Question) != MessageResults.Yes)
                {
                    return;
                }

                // Delete selected log
                File.Delete(selectedItem.FullName);

                // Populate Logs
                logListBox.ItemsSource = LogUtils.GetLogs();

                // Done dialog
                Toast.Show(AppUtils.GetLocalString("StrDone", "Done"));
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Only the files listed in logListBox are deleted. Their paths are copied out first, so
        /// that no deletion runs while Items is being enumerated. The list is then reloaded.
        /// </summary>
        private void ClearLog()
        {
            try
            {
                // Are you sure you want to delete Log
                string message = AppUtils.GetLocalString("StrDeleteItem", "Are you sure you want to delete") + " " + AppUtils.GetLocalString("StrLog", "Log") + "?";
                if (MessageView.Show(this, message, MessageTypes.Question) != MessageResults.Yes)
                {
                    return;
                }
                List<string> _files = new List<string>();
                foreach (FileInfo item in logListBox.Items)
                {
                    _files.Add(item.FullName);
                }
                for (int i = 0; i < _files.Count; i++)
                {
                    FileUtils.DeleteFile(_files[i]);
                }

                // Populate Logs
                logListBox.ItemsSource = LogUtils.GetLogs();

                // Done dialog
                Toast.Show(AppUtils.GetLocalString("StrDone", "Done"));
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Forces a garbage collection and waits for pending finalizers, then confirms with a
        /// toast.
        /// </summary>
        private void ClearResources()
        {
            try
            {
                // Clear memory
                GC.Collect();
                GC.WaitForPendingFinalizers();

                // Done dialog
                Toast.Show(AppUtils.GetLocalString("StrDone", "Done"));
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Splits the grid width evenly across all tabs, collapsed ones included. For example, with
        /// an ActualWidth of 800 and 10 tabs, each tab gets 800 / 10 - 2 = 78. Nothing happens
        /// before load or while the width is 10 or less, and any error is ignored. It runs on load
        /// and on every size change.
        /// </summary>
        private void ResizeTabItems()
        {
            try
            {
                if (IsLoaded && MainGrid != null && MainGrid.ActualWidth > 10)
                {
                    var _size = MainGrid.ActualWidth / tabControl.Items.Count - 2;
                    foreach (TabItem item in tabControl.Items)
                        item.Width = _size;
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Gives the selected tab ZIndex 100 so it draws on top. Tabs to its left get 99, 98 and so
        /// on, nearest first, and tabs to its right continue counting down. For example, with four
        /// tabs and index 2 selected: tab 2 gets 100, tab 1 gets 99, tab 0 gets 98 and tab 3 gets
        /// 97.
        /// </summary>
        private void ResetTabsZOrder()
        {
            try
            {
                int _selectedItem = tabControl.SelectedIndex;
                int _newIndex = 100;
                //
                if (tabControl.SelectedItem is TabItem)
                {
                    Panel.SetZIndex((TabItem)tabControl.SelectedItem, _newIndex);
                }
                for (int i = _selectedItem - 1; i >= 0; i--)
                {
                    if (tabControl.Items[i] is TabItem)
                    {
                        _newIndex -= 1;
                        Panel.SetZIndex((TabItem)tabControl.Items[i], _newIndex);
                    }
                }
                for (int i = _selectedItem + 1; i < tabControl.Items.Count; i++)
                {
                    if (tabControl.Items[i] is TabItem)
                    {
                        _newIndex -= 1;
                        Panel.SetZIndex((TabItem)tabControl.Items[i], _newIndex);
                    }
                }
            }
            catch
            {
            }
        }
        #endregion private

        #region Titlebar
        /// <summary>
        /// Toggles between maximized and normal. Any other state, minimized included, becomes
        /// maximized.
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
        /// <summary>
        /// Handles only the left button. A double-click toggles maximize, and a single press starts
        /// DragMove, which needs the left button to be down.
        /// </summary>
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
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
            WindowState = WindowState.Minimized;
        }
        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
        /// <summary>
        /// Opens the context menu attached to the clicked element, placed below that element.
        /// Elements without a menu are ignored.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            var _cmenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (_cmenu == null)
                return;
            _cmenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            _cmenu.PlacementTarget = sender as UIElement;
            _cmenu.IsOpen = true;
        }
        /// <summary>
        /// Forwards to the click handler and marks the event handled, so the mouse-up goes no
        /// further.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }
        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            HelpView.ShowHelp("Options");
        }
        #endregion Titlebar

        #region event handler      
        private void PrivacyTextBlock_MouseDown(object sender, MouseButtonEventArgs e)
        {
            HelpView.ShowHelp("Privacy");
        }
        /// <summary>
        /// SaveProperties reports its own errors; this catch covers anything that escapes it.
        /// </summary>
        private void OKButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                SaveProperties();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void LogoButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OpenLogoImage();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void DeleteLogo_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DeleteLogoImage();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Clears the Owner link while the window is closing. Any error here is ignored, so closing
        /// still goes ahead.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                if (this != null)
                    Owner = null;
            }
            catch
            {
            }
        }
        /// <summary>
        /// Writes the course to Settings.Default as soon as the selection changes and clears
        /// SelectedSection, so the new course starts from its first section. The in-memory setting
        /// changes even if the window is later closed without OK.
        /// </summary>
        private void CoursesComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (coursesComboBox.SelectedItem == null)
                    return;
                if (coursesComboBox.SelectedValue.ToString() != Settings.Default.SelectedCourse)
                {
                    // Save selected course and reset selected section
                    Settings.Default.SelectedCourse = coursesComboBox.SelectedValue.ToString();
                    Settings.Default.SelectedSection = "";
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Repeats the IsDebug check so that the translator cannot open in a non-debug build even
        /// if the button is shown. It opens the English language file from the project path.
        /// </summary>
        private void TranslateButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Hide translateButton for users  
                if (!AppUtils.IsDebug())
                    return;
                //
                string _fileName = Path.Combine(FileUtils.GetProjectPath(), "Languages", "English.xaml");
                var wnd = new TranslatorView(_fileName);
                wnd.Show();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void AddUserButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                AddNewUser();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void DeleteUserButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DeleteUser();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void DeleteMeasuresButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DeleteMeasures();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Records the press time, which the mouse-up handler uses to measure the hold.
        /// </summary>
        private void FactoryRadioButton_MouseDown(object sender, MouseButtonEventArgs e)
        {
            _resetStartTime = DateTime.Now;
        }
        /// <summary>
        /// The hold must last strictly more than 8 seconds. For example, a press at 10:00:00
        /// released at 10:00:09 gives 9 seconds and opens the prompt, while a release at exactly
        /// 10:00:08 does nothing.
        /// </summary>
        private void FactoryRadioButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            // Factory reset needs the button held for more than 8 seconds, and then a confirmation
            // answered Yes.
            TimeSpan ts = new TimeSpan(0, 0, 8);
            if (DateTime.Now - _resetStartTime > ts)
            {
                string message = AppUtils.GetLocalString("StrClearSettings", "Do you want clear all settings to default");
                if (MessageView.Show(this, message, MessageTypes.Question) == MessageResults.Yes)
                {
                    FactoryReSet();
                }
            }
        }
        private void OpenSpeechSettings_Click(object sender, RoutedEventArgs e)
        {
            OpenWindowsVoiceSettings();
        }
        private void OpenInputSettings_Click(object sender, RoutedEventArgs e)
        {
            OpenWindowsInputSettings();
        }
        private void ViewLogButton_Click(object sender, RoutedEventArgs e)
        {
            OpenLogFile();
        }
        private void LogListBox_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            OpenLogFile();
        }
        private void EmailLogButton_Click(object sender, RoutedEventArgs e)
        {
            SendLogFile();
        }
        private void DeleteLogButton_Click(object sender, RoutedEventArgs e)
        {
            DeleteLogFile();
        }
        private void ClearLogButton_Click(object sender, RoutedEventArgs e)
        {
            ClearLog();
        }
        private void ClearMemoryButton_Click(object sender, RoutedEventArgs e)
        {
            ClearResources();
        }
        /// <summary>
        /// Keeps the tab widths in step with the window width.
        /// </summary>
        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            ResizeTabItems();
        }
        /// <summary>
        /// Settings load here rather than in the constructor, so the window is loaded and
        /// ResizeTabItems can measure it.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }
        /// <summary>
        /// SelectionChanged is a routed event, so combo boxes and list boxes inside the tabs also
        /// raise it here. Checking e.Source reorders z-indexes only when the tab selection itself
        /// changed.
        /// </summary>
        private void TabControl_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (e.Source is TabControl)
            {
                ResetTabsZOrder();
            }
        }
        #endregion event handler
    }
}
