using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using TypingTutor.Controls;
using TypingTutor.Models;
using TypingTutor.Properties;
using TypingTutor.Utils;
using Keys = System.Windows.Forms.Keys;
using KeyEventArgs = System.Windows.Forms.KeyEventArgs;
using KeyPressEventArgs = System.Windows.Forms.KeyPressEventArgs;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for PracticeView.xaml
    /// </summary>
    public partial class PracticeView : Window
    {
        #region Class Members

        private readonly UserItem _userItem;
        private readonly CourseItem _courseItem;
        private readonly KeyboardItem _keyboard;
        private PracticesSection _section;
        private PracticeLesson _lesson;
        private DateTime _startTime;
        private bool _typeStart;
        private bool _keySound = true;
        private bool _errorSound = true;
        private bool _speak = true;
        private bool _instruct = true;
        private bool _hands;
        private bool _backKey;
        private int _errorCount;
        /// <summary>
        /// Counts Back and Return key ups across the whole session, not per chapter.
        /// </summary>
        private int _retype;
        private bool _runTimeMeasures;
        private Color _typeColor = Colors.Black;
        /// <summary>
        /// Set by a wrong key and cleared on the next key down. Read by HighlightKey to point at
        /// backspace.
        /// </summary>
        private bool _isError;
        private int _tryCount;
        /// <summary>
        /// The number of passes of each chapter before moving on, counted by _tryCount.
        /// </summary>
        private int _repeatCount = 1;
        /// <summary>
        /// Compared as exact strings in TypeTextBox_KeyUp to decide which key finishes a completed
        /// chapter.
        /// </summary>
        private string _moveNext = "On Complete";
        private bool _stayOnError;
        /// <summary>
        /// These lists are filled together in ShowResults, one entry per finished pass, and saved
        /// together.
        /// </summary>
        private readonly List<double> _wpms = new List<double>();
        private readonly List<double> _kpms = new List<double>();
        private readonly List<double> _accus = new List<double>();
        private readonly List<string> _errors = new List<string>();
        private SpeechUtils _speechUtils;

        private readonly Dictionary<string, string> _fingerPressDict = new Dictionary<string, string>();
        private readonly Dictionary<KeyGesture, RoutedCommand> _keyCommands = new Dictionary<KeyGesture, RoutedCommand>();

        #endregion

        #region Constructor

        /// <summary>
        ///     Initializes a new instance of the <see cref="PracticeView" /> class.
        /// </summary>
        /// <param name="user">The User Item.</param>
        /// <param name="course">The Course Item.</param>
        /// <param name="keyboard">The Keyboard Item.</param>
        public PracticeView(UserItem user, CourseItem course, KeyboardItem keyboard)
        {
            InitializeComponent();
            _userItem = user;
            _courseItem = course;
            _keyboard = keyboard;
        }

        #endregion

        #region Class Methods

        /// <summary>
        ///     Initializes the Properties.
        /// </summary>
        private void InitializeProperties()
        {
            courseTextBlock.Text = _courseItem.Name;
            keyboardTextBlock.Text = _keyboard.Name;

            // The order matters. SetSpeech must run before SetFingerText, which reads the voice
            // language. The keyboard layout is loaded before SetProperties applies display options
            // to it. LoadLessons must finish before the lesson handlers are attached.
            try
            {
                LoadLogo();
                SetTypeForeColor();
                SetSpeech();
                SetFingerText();
                keyBoard.Load(_keyboard.Location);
                SetProperties();
                LoadLessons();

                // The handler is attached only after LoadLessons, so the SelectedIndex set while
                // resuming does not fire LoadLesson and reset the restored chapter to 0.
                lessonsComboBx.SelectionChanged += LessonsComboBx_SelectionChanged;

                // initialize shortcut keys
                InitializeShortcutKeys();

                // initilalize key board key handler
                typeTextBox.KeyDown += TypeTextBox_KeyDown;
                typeTextBox.KeyUp += TypeTextBox_KeyUp;
                practiceTextBox.KeyDown += PracticeTextBox_KeyDown;
                typeTextBox.KeyPress += TypeTextBox_KeyPress;
                typeTextBox.SelectionChanged += TypeTextBox_SelectionChanged;
                typeTextBox.GotFocus += TypeTextBox_GotFocus;
                practiceTextBox.TextChanged += PracticeTextBox_TextChanged;

                // Focus goes to the typing box so the first key pressed is checked against the
                // lesson.
                typeTextBox.Focus();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Initializes the shortcut keys.
        /// </summary>
        private void InitializeShortcutKeys()
        {
            try
            {
                CommandBindings.Clear();
                AddShorcut("Help", HelpButton, HelpButton_Click);
                AddShorcut("Options", OptionsButton, OptionsButton_Click);
                AddShorcut("Previous", prevButton, PrevButton_Click);
                AddShorcut("Next", nextButton, NextButton_Click);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Add Shortcut.
        /// </summary>
        /// <param name="shortcut">The Shortcut Key</param>
        /// <param name="control">The button control.</param>
        /// <param name="executed">The RoutedEventHandler method.</param>
        private void AddShorcut(string shortcut, Control control, ExecutedRoutedEventHandler executed)
        {
            try
            {
                // A shortcut name that has no gesture is skipped, leaving its button without a key
                // and its tooltip unchanged.
                if (ShortcutUtils.GetGesture(shortcut) != null)
                {
                    var command = new RoutedCommand();
                    var gesture = ShortcutUtils.GetGesture(shortcut);
                    command.InputGestures.Add(gesture);
                    // bind shorcut key
                    CommandBindings.Add(new CommandBinding(command, executed, delegate (object sender, CanExecuteRoutedEventArgs e)
                    {
                        // A shortcut is available only while its button is enabled.
                        e.CanExecute = control.IsEnabled;
                    }));
                    // add shortcut keys to dictionary
                    _keyCommands.Add(gesture, command);
                    // add shortcut text to control tool tip
                    control.ToolTip = control.ToolTip + " " + gesture.GetDisplayStringForCulture(System.Globalization.CultureInfo.CurrentCulture);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the key down event.
        /// </summary>
        /// <param name="winKey">The Windows forms key.</param>
        /// <returns></returns>
        private bool HandleKeyDown(Keys winKey)
        {
            // KeyCode carries no modifier bits, so the cast yields a plain virtual-key code that
            // KeyInterop can map to a WPF Key.
            Key key = KeyInterop.KeyFromVirtualKey((int)winKey);
            return HandleKeyDown(key);
        }

        /// <summary>
        ///     Handles the key down event
        /// </summary>
        /// <param name="key">The windows key.</param>
        /// <returns></returns>
        private bool HandleKeyDown(Key key)
        {
            try
            {
                foreach (var keyCmd in _keyCommands.Keys)
                {
                    // The gesture must match both the key and the modifiers held at that moment,
                    // so Ctrl+N does not fire a shortcut bound to plain N.
                    if (keyCmd.Key == key && keyCmd.Modifiers == Keyboard.Modifiers)
                    {
                        // Returning true marks the key handled, so a shortcut key is not also
                        // typed into the text box.
                        _keyCommands[keyCmd].Execute(0, this);
                        return true;
                    }
                }
                return false;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        ///     Sets the properties.
        /// </summary>
        private void SetProperties()
        {
            try
            {
                keyBoard.KeyHighlight = Settings.Default.PracticeKeyPreview;
                keyBoard.FingersPreviewType = AppUtils.ParseEnum<KeyboardControl.FingerPreviewTypes>(Settings.Default.PracticeFingerPreviewType, KeyboardControl.FingerPreviewTypes.Default);
                keyBoard.ShowKeyColors = Settings.Default.PracticeKeyboardColors;
                keyBoard.ShowFingerLineColors = Settings.Default.PracticeKeyboardFingerLines;
                _hands = Settings.Default.PracticeHands;
                if (_hands)
                {
                    leftHandControl.Visibility = Visibility.Visible;
                    rightHandControl.Visibility = Visibility.Visible;
                }
                else
                {
                    leftHandControl.Visibility = Visibility.Collapsed;
                    rightHandControl.Visibility = Visibility.Collapsed;
                }
                _keySound = Settings.Default.PracticeTypeSound;
                _errorSound = Settings.Default.PracticeErrorSound;
                _speak = Settings.Default.PracticeSpeech;
                _instruct = Settings.Default.PracticeTypeInstruct;
                _backKey = Settings.Default.PracticeBackKey;
                _repeatCount = Settings.Default.PracticeRepeatCount;
                _moveNext = Settings.Default.PracticeMoveNext;
                _stayOnError = Settings.Default.PracticeErrorStay;
                _runTimeMeasures = Settings.Default.PracticeRuntimeMeasures;
                practiceTextBox.ReadOnly = !Settings.Default.PracticeTextEditable;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Sets the speech.
        /// </summary>
        private void SetSpeech()
        {
            _speechUtils = new SpeechUtils();
        }

        /// <summary>
        ///     Speaks the specified text.
        /// </summary>
        /// <param name="text">The Text.</param>
        private void Speak(string text)
        {
            _speechUtils.Speak(text);
        }

        /// <summary>
        ///     Stops speaking.
        /// </summary>
        private void StopSpeak()
        {
            _speechUtils.Stop();
        }

        /// <summary>
        ///     Sets the Finger text for speaking purpose.
        /// </summary>
        private void SetFingerText()
        {
            try
            {
                // Clearing first lets the method run again without duplicate-key exceptions from
                // Add.
                _fingerPressDict.Clear();
                // When the voice language does not match the application language, the learner is
                // warned and fixed English phrases are used in place of the localized ones.
                if (_speechUtils.Language != LanguageUtils.AppLanguage)
                {
                    string msg = AppUtils.GetLocalString("StrAppSpeechLanguagesDiffrent", "Application and voice languages are different");
                    string info = AppUtils.GetLocalString("StrSelectCorrectVoice", "Select correct voice from options for audio");
                    Toast.Show(msg + Environment.NewLine + " " + info, false);

                    // These keys must match the Fingers enum names, because GetFingerPressString
                    // looks them up with Finger.ToString().
                    _fingerPressDict.Add("LeftPinky", "Press Key with left pinky finger");
                    _fingerPressDict.Add("LeftRing", "Press Key with left ring finger");
                    _fingerPressDict.Add("LeftMiddle", "Press Key with left middle finger");
                    _fingerPressDict.Add("LeftIndex", "Press Key with left index finger");
                    _fingerPressDict.Add("LeftThumb", "Press Key with left thumb  finger");
                    _fingerPressDict.Add("RightThumb", "Press Key with right thumb  finger");
                    _fingerPressDict.Add("RightIndex", "Press Key with right tndex  finger");
                    _fingerPressDict.Add("RightMiddle", "Press Key with right middle  finger");
                    _fingerPressDict.Add("RightRing", "Press Key with right ring  finger");
                    _fingerPressDict.Add("RightPinky", "Press Key with right pinky  finger");
                }
                else
                {
                    _fingerPressDict.Add("LeftPinky", AppUtils.GetLocalString("StrPressLeftPinky", "Press Key with left pinky finger"));
                    _fingerPressDict.Add("LeftRing", AppUtils.GetLocalString("StrPressLeftRing", "Press Key with left ring finger"));
                    _fingerPressDict.Add("LeftMiddle", AppUtils.GetLocalString("StrPressLeftMiddle", "Press Key with left middle finger"));
                    _fingerPressDict.Add("LeftIndex", AppUtils.GetLocalString("StrPressLeftIndex", "Press Key with left index finger"));
                    _fingerPressDict.Add("LeftThumb", AppUtils.GetLocalString("StrPressLeftThumb", "Press Key with left thumb  finger"));
                    _fingerPressDict.Add("RightThumb", AppUtils.GetLocalString("StrPressRightThumb", "Press Key with right thumb  finger"));
                    _fingerPressDict.Add("RightIndex", AppUtils.GetLocalString("StrPressRightIndex", "Press Key with right tndex  finger"));
                    _fingerPressDict.Add("RightMiddle", AppUtils.GetLocalString("StrPressRightMiddle", "Press Key with right middle  finger"));
                    _fingerPressDict.Add("RightRing", AppUtils.GetLocalString("StrPressRightRing", "Press Key with right ring  finger"));
                    _fingerPressDict.Add("RightPinky", AppUtils.GetLocalString("StrPressRightPinky", "Press Key with right pinky  finger"));
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Sets the type color.
        /// </summary>
        private void SetTypeForeColor()
        {
            try
            {
                // The colour stays black unless the resource exists. A resource that is not a
                // Color makes the cast throw, and the error is reported.
                var typeFore = TryFindResource("TypeForeColor");
                if (typeFore != null)
                {
                    _typeColor = (Color)typeFore;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Loads the logo.
        /// </summary>
        private void LoadLogo()
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(Settings.Default.LogoText))
                {
                    logoTextBlock.Text = Settings.Default.LogoText;
                }
                string file = System.IO.Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");
                // The DeleteLogo setting hides the logo even when the file is present.
                if (System.IO.File.Exists(file) && !Settings.Default.DeleteLogo)
                {
                    BitmapImage b = new BitmapImage(new Uri(file));
                    logoImage.Source = b;
                }
            }
            catch { }
        }

        /// <summary>
        ///     Loads the lessons.
        /// </summary>
        private void LoadLessons()
        {
            Course c = new Course(_courseItem.Name, _courseItem.Location, CourseSectionTypes.Practice);
            _section = c.PracticesSection;
            practiceTextBox.FontFamily = c.CourseFont;
            practiceTextBox.FontSize = c.CourseFontSize;
            typeTextBox.FontFamily = c.CourseFont;
            typeTextBox.FontSize = c.CourseFontSize;
            lessonsComboBx.ItemsSource = _section.Lessons;
            SetCurrentLesson();
        }

        /// <summary>
        ///     Sets the current lesson based on settings.
        /// </summary>
        private void SetCurrentLesson()
        {
            int lesson = 0;
            int chapter = 0;

            // The setting has the form "course|lesson|chapter" with zero-based indexes, as written
            // by SaveProperties; the first bar must follow a non-empty course name. For example,
            // "Basics|2|4" resumes the third lesson at its fifth chapter.
            if (!string.IsNullOrEmpty(Settings.Default.PracticeCurrent) && Settings.Default.PracticeCurrent.IndexOf("|") > 0)
            {
                string[] values = Settings.Default.PracticeCurrent.Split('|');
                // A resume point saved for a different course is ignored, so the first lesson and
                // first chapter are used.
                if (values[0] == _courseItem.Name && values.Length > 1)
                {
                    lesson = int.Parse(values[1]);
                    chapter = int.Parse(values[2]);
                }
            }
            // An out-of-range saved lesson index falls back to the first lesson rather than
            // failing.
            if (lesson >= 0 && lesson < lessonsComboBx.Items.Count)
            {
                lessonsComboBx.SelectedIndex = lesson;
            }
            else
            {
                lessonsComboBx.SelectedIndex = 0;
            }
            LoadLesson();
            // LoadLesson always resets Index to 0, so the saved chapter has to be applied after it
            // and before LoadChapter reads it.
            if (chapter >= 0 && chapter < _lesson.Chapters.Count)
            {
                _lesson.Index = chapter;
            }
            LoadChapter(false);
        }

        /// <summary>
        ///     Loads the lesson.
        /// </summary>
        private void LoadLesson()
        {
            if (lessonsComboBx.SelectedItem == null)
            {
                return;
            }
            // Selecting a lesson always starts it at its first chapter. SetCurrentLesson restores
            // a saved chapter afterwards.
            _lesson = (PracticeLesson)lessonsComboBx.SelectedItem;
            chaptersProgressBar.MaxValue = _lesson.Chapters.Count;
            chaptersProgressBar.Value = 0;
            _lesson.Index = 0;
        }

        /// <summary>
        ///     Loads the chapter.
        /// </summary>
        /// <param name="reload">The Repeat chapter.</param>
        private void LoadChapter(bool reload = false)
        {
            // Resets error state, typed text, timer start and error count for a fresh pass.
            // Progress shows the one-based chapter number against the chapter count.
            _isError = false;
            practiceTextBox.Text = _lesson.GetChapter();
            lessonIndexTextBox.Text = (_lesson.Index + 1).ToString();
            chaptersProgressBar.Value = (_lesson.Index + 1);
            keysProgressBar.MaxValue = practiceTextBox.Text.Length;
            keysProgressBar.Value = 0;
            typeTextBox.Text = string.Empty;
            _typeStart = false;
            _errorCount = 0;
            // Only a new chapter resets the try counter. A repeat keeps it.
            if (!reload)
            {
                _tryCount = 0;
            }
            FocusTextBox();
        }

        /// <summary>
        ///     Fouses the text box.
        /// </summary>
        private void FocusTextBox()
        {
            // Focus is queued at ContextIdle so it runs after pending input and layout work. This
            // lets the typing box take focus back from the button or combo box that caused the
            // reload.
            Dispatcher.BeginInvoke(DispatcherPriority.ContextIdle, new Action(() => typeTextBox.Focus()));
        }

        /// <summary>
        ///     Selects the lesson character.
        /// </summary>
        /// <param name="slectionStart">The Text cursor position.</param>
        private void SelectLessonChar(int slectionStart)
        {
            // Skips selection when the lesson is blank or the caret has run past its length.
            if (string.IsNullOrWhiteSpace(practiceTextBox.Text) || practiceTextBox.Text.Length < slectionStart)
            {
                return;
            }
            practiceTextBox.Select(slectionStart, 1);
        }

        /// <summary>
        ///     Highlights the next key.
        /// </summary>
        public void HighlightKey()
        {
            SelectLessonChar(typeTextBox.SelectionStart);
            // When the caret is at or past the end there is no next character, so the keyboard and
            // both hands are cleared.
            if (practiceTextBox.Text.Length > typeTextBox.SelectionStart)
            {
                // After a wrong key, when backspacing is on and typing is not blocked on errors,
                // the highlight goes to the key named "\\b" instead of the next lesson character.
                if (_isError && _backKey == true && _stayOnError == false)
                {
                    keyBoard.HighlightKey("\\b");
                }
                else
                {
                    var c = practiceTextBox.Text.Substring(typeTextBox.SelectionStart, 1);
                    keyBoard.HighlightKey(c);
                }
            }
            else
            {
                keyBoard.ClearHighlights();
                leftHandControl.ClearHighlight();
                rightHandControl.ClearHighlight();
            }
        }

        /// <summary>
        ///     Saves the properties.
        /// </summary>
        private void SaveProperties()
        {
            SaveMetrics();
            // On the last chapter the resume point is cleared and the next section is set to
            // "Tests". Otherwise the zero-based lesson and chapter are stored for
            // SetCurrentLesson.
            if (_lesson.Index >= _lesson.Chapters.Count - 1)
            {
                Settings.Default.PracticeCurrent = string.Empty;
                Settings.Default.SelectedSection = "Tests";
            }
            else
            {
                Settings.Default.PracticeCurrent = _courseItem.Name + "|" + lessonsComboBx.SelectedIndex.ToString() + "|" + _lesson.Index.ToString();
            }
            Settings.Default.Save();
        }

        /// <summary>
        ///     Saves the metrics to report.
        /// </summary>
        private void SaveMetrics()
        {
            // Nothing is saved when no chapter produced a speed during this window.
            if (_wpms.Count > 0)
            {
                UserUtils.SaveMetrics(_userItem, _wpms, _kpms, _accus, _retype, _errors);
            }
        }

        /// <summary>
        ///     Shows the results.
        /// </summary>
        private void ShowResults()
        {
            if (string.IsNullOrEmpty(typeTextBox.Text))
            {
                return;
            }
            var timeTaken = DateTime.Now - _startTime;
            var speed = _lesson.GetWPM(typeTextBox.Text, timeTaken);
            // All five lists grow only when speed is positive, so they stay the same length and
            // their indexes match when SaveMetrics passes them on together.
            if (speed > 0)
            {
                wpmMeter.CurrentValue = speed;
                _wpms.Add(speed);
                var kpm = _lesson.GetKPM(typeTextBox.Text, timeTaken);
                kpmMeter.CurrentValue = kpm;
                _kpms.Add(kpm);
                timeTakenDigitalControl.Text = timeTaken.ToString(@"hh\:mm\:ss");
                var acc = _lesson.GetAccuracy(practiceTextBox.Text, typeTextBox.Text);
                accuracyMeter.CurrentValue = acc;
                _accus.Add(acc);
                var errs = _lesson.GetErrors(practiceTextBox.Text, typeTextBox.Text);
                _errors.Add(errs);
            }
        }

        /// <summary>
        ///     Shows the quick results while practicing.
        /// </summary>
        private void ShowQuickResults()
        {
            if (string.IsNullOrEmpty(typeTextBox.Text))
            {
                return;
            }
            var timeTaken = DateTime.Now - _startTime;
            var speed = _lesson.GetWPM(typeTextBox.Text, timeTaken);
            if (speed > 0)
            {
                wpmMeter.CurrentValue = speed;
                var kpm = _lesson.GetKPM(typeTextBox.Text, timeTaken);
                kpmMeter.CurrentValue = kpm;
                // The running accuracy charges each error an equal share of the typed length. For
                // example, 40 typed characters with 2 errors gives 100 - 2.5 * 2 = 95.
                var acc = 100d - 100d / typeTextBox.Text.Length * _errorCount;
                accuracyMeter.CurrentValue = acc;
                timeTakenDigitalControl.Text = timeTaken.ToString(@"hh\:mm\:ss");
            }
        }

        /// <summary>
        ///     Gets the finger press string.
        /// </summary>
        /// <param name="e">The FingerStateArgs instance.</param>
        /// <returns>The Speak message.</returns>
        public string GetFingerPressString(FingerStateArgs e)
        {
            string result = "";
            if (e.ModifierKey != null && e.ModifierKey.Finger != Fingers.None)
            {
                if (e.Modifier2Key != null && e.Modifier2Key.Finger != Fingers.None)
                {
                    // The phrase reads second modifier, then " and ", then the first modifier,
                    // then the key. Replace swaps every "Key" in a phrase for the key name, so a
                    // localized phrase must contain "Key" only where the name belongs.
                    result = _fingerPressDict[e.Modifier2Key.Finger.ToString()].Replace("Key", e.Modifier2Key.KeyName) + " and ";
                }
                result += _fingerPressDict[e.ModifierKey.Finger.ToString()].Replace("Key", e.ModifierKey.KeyName) + " ";
            }
            // The finger's enum name must be a key in _fingerPressDict. An unlisted finger, such
            // as None on the main key, throws KeyNotFoundException, which the caller reports.
            result += _fingerPressDict[e.Key.Finger.ToString()].Replace("Key", e.Key.KeyName);
            return result;
        }

        /// <summary>
        ///     Adjusts the window size.
        /// </summary>
        private void AdjustWindowSize()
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

        /// <summary>
        ///     Handles the MouseDown event of the TitleBar control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="MouseButtonEventArgs" /> instance containing the event data.</param>
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // A double click toggles maximize. A single press starts a drag, which needs the left
            // button to still be down.
            if (e.ChangedButton == MouseButton.Left)
                if (e.ClickCount == 2)
                    AdjustWindowSize();
                else
                    DragMove();
        }

        /// <summary>
        ///     Handles the Click event of the maximizeButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
        private void MaximizeButton_Click(object sender, RoutedEventArgs e)
        {
            AdjustWindowSize();
        }

        /// <summary>
        ///     Handles the Click event of the minimizeButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
        private void MinimizeButton_Click(object sender, RoutedEventArgs e)
        {
            WindowState = WindowState.Minimized;
        }

        /// <summary>
        ///     Handles the Click event of the closeButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        /// <summary>
        ///     Handles the OnLoaded event of the Window control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }

        /// <summary>
        ///     Handles the SizeChanged event of the Window control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="SizeChangedEventArgs" /> instance containing the event data.</param>
        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            typeTextBox.Focus();
        }

        /// <summary>
        ///     Handles the ContentRendered event of the Window control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void Window_ContentRendered(object sender, EventArgs e)
        {
            typeTextBox.Focus();
        }

        /// <summary>
        ///     Handles the Closing event of the Window control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="CancelEventArgs" /> instance containing the event data.</param>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                // Progress and metrics are saved before speech stops. Errors are swallowed so a
                // failure here never cancels closing.
                SaveProperties();
                StopSpeak();
                if (this != null)
                {
                    CommandBindings.Clear();
                    // Detaching the owner when this window closes.
                    Owner = null;
                }
            }
            catch { }
        }

        /// <summary>
        ///     Handles the Click event of the MenuButton control.
        /// </summary>
        /// <param name="sender">The Sender.</param>
        /// <param name="e">The RoutedEventArgs instance.</param>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            ContextMenu contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null)
                return;

            contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        /// <summary>
        ///     Handles the MouseUp event of the MenuButton control.
        /// </summary>
        /// <param name="sender">The Sender.</param>
        /// <param name="e">The MouseButtonEventArgs instance.</param>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        /// <summary>
        ///     Handles the GotFocus event of the typeTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
        private void TypeTextBox_GotFocus(object sender, RoutedEventArgs e)
        {
            try
            {
                HighlightKey();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the OnSelectionChanged event of the typeTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void TypeTextBox_SelectionChanged(object sender, EventArgs e)
        {
            try
            {
                HighlightKey();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the key down event for practice text box.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="KeyEventArgs" /> instance containing the event data.</param>
        private void PracticeTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            // Only shortcut keys are handled in the lesson box. Other keys pass through.
            e.Handled = HandleKeyDown(e.KeyCode);
        }

        /// <summary>
        ///     Handles the KeyDown event of the typeTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="KeyEventArgs" /> instance containing the event data.</param>
        private void TypeTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Clearing the error flag on every key down limits the backspace highlight to the
                // time between a wrong key and the next key.
                _isError = false;
                e.Handled = HandleKeyDown(e.KeyCode);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the KeyPress event of the typeTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs" /> instance containing the event data.</param>
        private void TypeTextBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            try
            {
                // Once the caret is at or past the end of the lesson text, extra keys are not
                // checked, and a timer that has not started stays stopped.
                if (practiceTextBox.Text.Length <= typeTextBox.SelectionStart)
                {
                    return;
                }
                // The timer starts on the first key press of a chapter, not when the chapter
                // loads. LoadChapter clears _typeStart again.
                if (!_typeStart)
                {
                    _startTime = DateTime.Now;
                    _typeStart = true;
                }
                //  here Convert.ToChar(8) is for Backspace key.
                if ((e.KeyChar != '\r' && practiceTextBox.Text.Substring(typeTextBox.SelectionStart, 1) != e.KeyChar.ToString())
                    || (e.KeyChar == '\r' && typeTextBox.SelectionStart > 0 && practiceTextBox.Text.Substring(typeTextBox.SelectionStart - 1, 1) != e.KeyChar.ToString().Replace("\r", "\n")))
                {
                    // A backspace that lands here still counts toward _errorCount and plays the
                    // ping, but it does not set _isError, so the backspace highlight is not
                    // requested.
                    if (e.KeyChar != Convert.ToChar(8))
                    {
                        _isError = true;
                    }
                    // Colour and underline are set on the selection before the character is
                    // inserted, so the character about to be typed takes this style.
                    typeTextBox.SelectionColor = Colors.Red;
                    typeTextBox.SelectionFontUnderline = true;
                    _errorCount += 1;
                    MediaUtils.PlayPing(_errorSound);
                    // Swallowing the key keeps the caret on the wrong position until the right key
                    // is pressed.
                    if (_stayOnError)
                    {
                        e.Handled = true;
                    }
                }
                else
                {
                    typeTextBox.SelectionColor = _typeColor;
                    typeTextBox.SelectionFontUnderline = false;
                    MediaUtils.PlayType(_keySound);
                }
                if (_runTimeMeasures)
                {
                    ShowQuickResults();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the KeyUp event of the TypeTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="KeyEventArgs" /> instance containing the event data.</param>
        private void TypeTextBox_KeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                // Progress follows the typed length, and its maximum is the chapter length set in
                // LoadChapter.
                keysProgressBar.Value = typeTextBox.Text.Length;
                // Back and Return key ups both add to the retype count that is saved with the
                // metrics.
                if (e.KeyCode == Keys.Back || e.KeyCode == Keys.Return)
                {
                    _retype += 1;
                }
                if (practiceTextBox.Text.Length <= typeTextBox.SelectionStart)
                {
                    // Only the exact strings "On Return Key" and "On Space Key" wait for that key.
                    // Any other value, including the default "On Complete", finishes on whichever
                    // key up reaches the end.
                    if ((_moveNext == "On Return Key" && e.KeyCode != Keys.Return) || (_moveNext == "On Space Key" && e.KeyCode != Keys.Space))
                    {
                        return;
                    }
                    ShowResults();
                    // Each finished pass counts as one try. With _repeatCount 3, the chapter is
                    // typed three times before _lesson.Next runs. A value of 1 or less moves on
                    // after the first pass.
                    _tryCount++;
                    if (_tryCount < _repeatCount)
                    {
                        // Passing true keeps _tryCount, so repeats of the same chapter add up
                        // toward _repeatCount.
                        LoadChapter(true);
                    }
                    else
                    {
                        _lesson.Next();
                        LoadChapter(false);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the TextChanged event of the PracticeTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void PracticeTextBox_TextChanged(object sender, EventArgs e)
        {
            try
            {
                HighlightKey();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the Click event of the OptionsButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
        private void OptionsButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OptionsView optionsView = new OptionsView(2) { Owner = this };
                var result = optionsView.ShowDialog();
                // Settings are re-read only when the options dialog is accepted.
                if (result == true)
                {
                    SetProperties();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the Click event of the helpButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                HelpView.ShowHelp("Typing Practice");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the event when hand button is clicked and high light hands.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The event data.</param>
        private void KeyBoard_FingerStateChanged(object sender, FingerStateArgs e)
        {
            try
            {
                // Without lesson text there is nothing to guide, so hands are not highlighted and
                // nothing is spoken.
                if (string.IsNullOrEmpty(practiceTextBox.Text))
                {
                    return;
                }
                if (e == null || e.Key == null)
                {
                    return;
                }
                leftHandControl.Highlight(e);
                rightHandControl.Highlight(e);
                // Finger instructions take priority over speaking the key name alone. With both
                // options off, nothing is spoken.
                if (_instruct)
                {
                    Speak(GetFingerPressString(e));
                }
                else if (_speak)
                {
                    Speak(e.Key.KeyName);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the Click event of the prevButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The instance containing the event data.</param>
        private void PrevButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Moving with Prev or Next starts the new chapter with a fresh try count.
                _lesson.Prev();
                LoadChapter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the Click event of the nextButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The instance containing the event data.</param>
        private void NextButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _lesson.Next();
                LoadChapter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the KeyUp event of the LessonIndexTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Input.KeyEventArgs" /> instance containing the event data.</param>
        private void LessonIndexTextBox_PreviewKeyUp(object sender, System.Windows.Input.KeyEventArgs e)
        {
            try
            {
                if (e.Key == Key.Enter && !string.IsNullOrEmpty(lessonIndexTextBox.Text))
                {
                    // The box holds a one-based chapter number. A digit string too large for an
                    // int throws and is reported by the catch.
                    int chapter = int.Parse(lessonIndexTextBox.Text);
                    // An out-of-range number keeps the current chapter, but LoadChapter still runs
                    // and clears what was typed.
                    if (chapter > 0 && chapter <= _lesson.Chapters.Count)
                    {
                        _lesson.Index = chapter - 1;
                    }
                    LoadChapter();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the PreviewTextInput event of the LessonIndexTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The TextCompositionEventArgs instance containing the event data.</param>
        private void LessonIndexTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            try
            {
                // Each text composition is rejected unless it parses as an integer, so only digits
                // reach the box by typing.
                if (!int.TryParse(e.Text, out _))
                {
                    e.Handled = true;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        ///     Handles the SelectionChanged event of the LessonsComboBx control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The instance containing the event data.</param>
        private void LessonsComboBx_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // A new lesson always opens at its first chapter.
                LoadLesson();
                LoadChapter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #endregion
    }
}
