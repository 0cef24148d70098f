/*
 * Runs a children's typing practice window: a course's kids lessons are split into chapters, and
 * each chapter's text appears in a practice box that the child retypes in a second box.
 * Window_Loaded runs the setup, and the text-box handlers are attached only after the saved lesson
 * and chapter have been restored. Each keystroke passes through KeyDown, which forwards configured
 * shortcuts; then KeyPress, which compares the key with the expected character, colours mistakes
 * and plays sounds; then KeyUp, which updates progress and moves on once the whole chapter has
 * been typed. The on-screen keyboard raises finger events that light up the hand controls and
 * drive spoken instructions. Per-pass speed and accuracy build up in lists that are saved with the
 * current position when the window closes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Shapes;
using TypingTutor.Controls;
using TypingTutor.Models;
using TypingTutor.Properties;
using TypingTutor.Utils;
using static TypingTutor.Controls.KeyboardControl;

namespace TypingTutor.Views
{
    public partial class KidsView : Window
    {
        #region Property

        /// <summary>
        /// Image table looked up by upper-cased chapter image name in ShowImage. It is created
        /// during setup before the lessons load.
        /// </summary>
        private KidsResources _kidsResources;
        private UserItem _userItem;
        private CourseItem _courseItem;
        private KeyboardItem _keyboard;
        private KidsSection _section;
        private KidLesson _lesson;
        private KidChapter _chapter;

        /// <summary>
        /// Set on the first counted keypress of a pass, because _typeStart is false until then.
        /// LoadChapter clears _typeStart, so each pass is timed from its own first key.
        /// </summary>
        private DateTime _startTime;
        private bool _typeStart;
        private bool _keySound = true;
        private bool _errorSound = true;
        private bool _speak = true;
        private bool _speakWord;
        private int _errorCount; //number of errors in practise loop
        /// <summary>
        /// Counts Back and Enter key releases over the whole window session, not per chapter. The
        /// total is passed to SaveMetrics.
        /// </summary>
        private int _retype; // number of times typed
        private System.Windows.Media.Color _typeColor = Colors.Black;
        private List<double> _wpms = new();
        private List<double> _kpms = new();
        private List<double> _accus = new();
        private List<string> _errors = new();
        private bool _runTimeMeasures;
        /// <summary>
        /// Passes needed before a chapter advances. Nothing in this class changes it from 1, so
        /// every finished pass moves to the next chapter.
        /// </summary>
        private int _repeatCount = 1;
        /// <summary>
        /// True only when the latest KeyPress typed a wrong non-backspace character.
        /// TypeTextBox_KeyDown clears it before each key.
        /// </summary>
        private bool _isError;
        private int _tryCount;
        private bool _instruct = true;
        private bool _stayOnError;
        private bool _backKey;
        private bool _hands;
        /// <summary>
        /// Spoken templates keyed by Fingers enum names such as "LeftPinky". GetFingerPressString
        /// replaces the word "Key" in them with the actual key name.
        /// </summary>
        private Dictionary<string, string> _fingerPressDict = new();
        /// <summary>
        /// Gesture-to-command map that HandleKeyDown searches, because the text boxes raise Windows
        /// Forms key events rather than WPF input bindings.
        /// </summary>
        private Dictionary<KeyGesture, RoutedCommand> _keyCommands = new();
        private SpeechUtils? _speechUtils;

        #endregion Property

        #region Constructor

        /// <summary>
        /// Only stores the inputs. All UI setup waits for Window_Loaded, when named controls and
        /// resources are available.
        /// </summary>
        public KidsView(UserItem user, CourseItem course, KeyboardItem keyboard)
        {
            InitializeComponent();
            _userItem = user;
            _courseItem = course;
            _keyboard = keyboard;
        }

        /// <summary>
        /// Order matters here. SetSpeech must run before SetFingerText, which reads the voice
        /// language. _kidsResources must exist before LoadLessons shows the first chapter's image.
        /// The combo box handler is attached after LoadLessons, so selecting the saved lesson
        /// during loading does not rerun LoadLesson and LoadChapter and reset the restored chapter.
        /// </summary>
        private void InitializeProperties()
        {
            this.courseTextBlock.Text = _courseItem.Name;
            this.keyboardTextBlock.Text = _keyboard.Name;
            LoadLogo();
            SetTypeForeColor();
            SetSpeech();
            SetFingerText();
            this.keyBoard.Load(_keyboard.Location);
            _kidsResources = new KidsResources();
            SetProperties();
            LoadLessons();
            this.lessonsComboBx.SelectionChanged += LessonsComboBx_SelectionChanged;
            InitializeShortcutKeys();
            this.typeTextBox.KeyDown += TypeTextBox_KeyDown;
            this.typeTextBox.KeyUp += TypeTextBox_KeyUp;
            this.practiceTextBox.KeyDown += PracticeTextBox_KeyDown;
            this.typeTextBox.KeyPress += TypeTextBox_KeyPress;
            this.typeTextBox.SelectionChanged += TypeTextBox_SelectionChanged;
            this.typeTextBox.GotFocus += TypeTextBox_GotFocus;
            this.practiceTextBox.TextChanged += PracticeTextBox_TextChanged;
            this.typeTextBox.Focus();
        }

        /// <summary>
        /// Clearing first leaves the window with only the four shortcut bindings added below.
        /// </summary>
        private void InitializeShortcutKeys()
        {
            this.CommandBindings.Clear();
            this.AddShorcut("Help", this.HelpButton, HelpButton_Click);
            this.AddShorcut("Options", this.OptionsButton, OptionsButton_Click);
            this.AddShorcut("Previous", this.prevButton, PrevButton_Click);
            this.AddShorcut("Next", this.nextButton, NextButton_Click);
        }

        /// <summary>
        /// A name with no configured gesture is skipped entirely. The binding's CanExecute follows
        /// the button's IsEnabled, so a disabled button's shortcut does nothing. A gesture already
        /// in _keyCommands makes Add throw, and the catch reports it.
        /// </summary>
        private void AddShorcut(string shortcut, Control control, ExecutedRoutedEventHandler executed)
        {
            try
            {
                if (ShortcutUtils.GetGesture(shortcut) != null)
                {
                    RoutedCommand command = new RoutedCommand();
                    KeyGesture gesture = ShortcutUtils.GetGesture(shortcut);
                    command.InputGestures.Add(gesture);
                    this.CommandBindings.Add(new CommandBinding(command, executed,
                      ((sender, e) => { e.CanExecute = control.IsEnabled; })));
                    _keyCommands.Add(gesture, command);
                    // The gesture text is appended to the tooltip, for example a tooltip "Next"
                    // becomes "Next Ctrl+N".
                    control.ToolTip += " " + gesture.GetDisplayStringForCulture(System.Globalization.CultureInfo.CurrentCulture);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Converts the Windows Forms key code to a WPF Key through its virtual-key value, so both
        /// key-event families share one matching path.
        /// </summary>
        private bool HandleKeyDown(System.Windows.Forms.Keys winKey)
        {
            Key key = System.Windows.Input.KeyInterop.KeyFromVirtualKey((int)winKey);
            return HandleKeyDown(key);
        }

        /// <summary>
        /// Returns true only when a stored gesture's key and modifiers exactly match the current
        /// Keyboard.Modifiers. The first match runs its command with the window as target and
        /// stops. Callers put the result into e.Handled, so a matched shortcut does not also type
        /// into the box. Any exception is reported as no match.
        /// </summary>
        private bool HandleKeyDown(System.Windows.Input.Key key)
        {
            try
            {
                foreach (KeyGesture kg in _keyCommands.Keys)
                {
                    if (kg.Key == key && kg.Modifiers == Keyboard.Modifiers)
                    {
                        _keyCommands[kg].Execute(null, this);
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
        /// Reread after the options dialog closes with OK. An unparsable finger-preview setting
        /// falls back to FingerPreviewTypes.Default.
        /// </summary>
        private void SetProperties()
        {
            _keySound = Settings.Default.KidsTypeSound;
            _errorSound = Settings.Default.KidsErrorSound;
            _speak = Settings.Default.KidsSpeech;
            _instruct = Settings.Default.KidsTypeInstruct;
            _speakWord = Settings.Default.KidsSpeakWord;
            _stayOnError = Settings.Default.KidsErrorStay;
            _runTimeMeasures = Settings.Default.KidsRuntimeMeasures;
            this.keyBoard.FingersPreviewType = AppUtils.ParseEnum<FingerPreviewTypes>(Settings.Default.KidsFingerPreviewType, FingerPreviewTypes.Default);
            this.keyBoard.KeyHighlight = Settings.Default.KidsKeyPreview;
            this.keyBoard.ShowKeyColors = Settings.Default.KidsKeyboardColors;
            this.keyBoard.ShowFingerLineColors = Settings.Default.KidsKeyboardFingerLines;
            _hands = Settings.Default.KidsHands;
            if (_hands)
            {
                this.leftHandControl.Visibility = Visibility.Visible;
                this.rightHandControl.Visibility = Visibility.Visible;
            }
            else
            {
                this.leftHandControl.Visibility = Visibility.Collapsed;
                this.rightHandControl.Visibility = Visibility.Collapsed;
            }

            // Editing the practice text is allowed only when the KidsTextEditable setting is on.
            this.practiceTextBox.ReadOnly = !Settings.Default.KidsTextEditable;
        }

        private void SetSpeech()
        {
            this._speechUtils = new SpeechUtils();
        }

        /// <summary>
        /// Relies on SetSpeech having created _speechUtils during setup.
        /// </summary>
        private void Speak(string? text)
        {
            this._speechUtils.Speak(text);
        }

        private void StopSpeak()
        {
            this._speechUtils.Stop();
        }

        /// <summary>
        /// When the voice language differs from the application language, the user sees a toast and
        /// the built-in English templates are used instead of the localized lookups. Both branches
        /// fill the same ten keys.
        /// </summary>
        private void SetFingerText()
        {
            _fingerPressDict.Clear();
            if (this._speechUtils.Language != LanguageUtils.AppLanguage) //diff lanuage
            {
                string s1 = AppUtils.GetLocalString("StrAppSpeechLanguagesDiffrent", "Application and voice languages are different");
                string s2 = AppUtils.GetLocalString("StrSelectCorrectVoice", "Select correct voice from options for audio");
                Toast.Show(s1 + System.Environment.NewLine + " " + s2, false);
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

        /// <summary>
        /// The TypeForeColor resource, if found, must be a Color for the cast to succeed. Otherwise
        /// correct text keeps the default black.
        /// </summary>
        private void SetTypeForeColor()
        {
            var foreColor = this.TryFindResource("TypeForeColor");
            if (foreColor != null)
            {
                _typeColor = (System.Windows.Media.Color)foreColor;
            }
        }

        /// <summary>
        /// The logo text changes only for a non-blank setting. The image loads only when the file
        /// exists and DeleteLogo is off. Any failure is swallowed so the window still opens without
        /// a logo.
        /// </summary>
        private void LoadLogo()
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(Settings.Default.LogoText))
                {
                    this.logoTextBlock.Text = Settings.Default.LogoText;
                }

                string logoPath = System.IO.Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");
                if (File.Exists(logoPath) && !Settings.Default.DeleteLogo)
                {
                    BitmapImage image = new(new Uri(logoPath));
                    this.logoImage.Source = image;
                }
            }
            catch { }
        }

        #endregion Constructor

        #region Private Methods

        /// <summary>
        /// ContextIdle defers the focus call until pending layout and input work has run, so focus
        /// lands on the type box after a chapter reload changes its content.
        /// </summary>
        private void FocusTextBox()
        {
            this.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ContextIdle, new Action(() =>
            {
                this.typeTextBox.Focus();
            }));
        }

        /// <summary>
        /// KidsCurrent holds "course|lesson|chapter". For example, "Basics|2|5" reopens lesson
        /// index 2 at chapter index 5, but only when the first part equals this course's name. A
        /// lesson index out of range falls back to lesson 0.
        /// </summary>
        private void LoadLessons()
        {
            Models.Course course = new Models.Course(_courseItem.Name, _courseItem.Location, CourseSectionTypes.Kids);
            _section = course.KidsSection;
            this.practiceTextBox.FontFamily = course.CourseFont;
            this.practiceTextBox.FontSize = course.CourseFontSize;
            this.typeTextBox.FontFamily = course.CourseFont;
            this.typeTextBox.FontSize = course.CourseFontSize;
            this.lessonsComboBx.ItemsSource = _section.Lessons;

            int lessonIndex = 0;
            int chapterIndex = 0;
            if (!string.IsNullOrEmpty(Settings.Default.KidsCurrent) && Settings.Default.KidsCurrent.IndexOf("|") > 0)
            {
                string[] pair = Settings.Default.KidsCurrent.Split('|');
                if (pair[0] == _courseItem.Name && pair.Length > 1)
                {
                    lessonIndex = int.Parse(pair[1]);
                    chapterIndex = int.Parse(pair[2]);
                }
            }

            if (lessonIndex >= 0 && lessonIndex < this.lessonsComboBx.Items.Count)
            {
                this.lessonsComboBx.SelectedIndex = lessonIndex;
            }
            else
            {
                this.lessonsComboBx.SelectedIndex = 0;
            }

            // LoadLesson resets Index to 0, so the saved chapter is applied after it. A chapter
            // index out of range leaves the lesson at chapter 0.
            LoadLesson();
            if (chapterIndex >= 0 && chapterIndex < _lesson.Chapters.Count)
            {
                _lesson.Index = chapterIndex;
            }
            LoadChapter();
        }

        /// <summary>
        /// A null selection returns early and keeps the previous lesson. Otherwise the new lesson
        /// starts at its first chapter, with the chapter progress bar scaled to the number of
        /// chapters.
        /// </summary>
        private void LoadLesson()
        {
            if (this.lessonsComboBx.SelectedItem == null) { return; }
            _lesson = (KidLesson)this.lessonsComboBx.SelectedItem;
            _lesson.Index = 0;
            this.chaptersProgressBar.MaxValue = _lesson.Chapters.Count;
            this.chaptersProgressBar.Value = 0;
        }

        /// <summary>
        /// With reload true the try count survives, so a chapter being repeated keeps counting its
        /// passes. Every call clears the typed text, the error count and the timer flag, so the
        /// next keypress starts a fresh pass.
        /// </summary>
        private void LoadChapter(bool reload = false)
        {
            _chapter = _lesson.GetChapter();
            this.practiceTextBox.Text = _chapter.Text;
            // Index is zero-based, while the box and progress bar show one-based numbers. For
            // example, Index 0 shows as chapter 1.
            this.lessonIndexTextBox.Text = (_lesson.Index + 1).ToString();
            this.chaptersProgressBar.Value = _lesson.Index + 1;
            this.keysProgressBar.MaxValue = this.practiceTextBox.Text.Length;
            this.keysProgressBar.Value = 0;
            this.typeTextBox.Text = string.Empty;
            _typeStart = false; _errorCount = 0;
            if (!reload) _tryCount = 0;
            ShowImage();
            FocusTextBox();
            // The whole chapter text is spoken only when word speaking is on and both per-key
            // speech and finger instructions are off.
            if (_speakWord && !_speak && !_instruct)
            {
                Speak(this.practiceTextBox.Text);
            }
        }

        /// <summary>
        /// An image that matches the chapter wins. Otherwise text shorter than three characters,
        /// such as "ab", is shown in the large text block. Longer text without an image hides both.
        /// </summary>
        private void ShowImage()
        {
            if (_chapter == null) { this.practiceImage.Source = null; return; }
            if (_kidsResources != null && !string.IsNullOrEmpty(_chapter.ImageName)
                      && _kidsResources.ImagesDictionary.ContainsKey(_chapter.ImageName.ToUpper()))
            {
                Uri uri = _chapter.GetImageUri(_kidsResources.ImagesDictionary[_chapter.ImageName.ToUpper()].ImagePath);
                // When no URI can be built, the picture is cleared but visibility is left as it
                // was.
                if (uri == null) { this.practiceImage.Source = null; return; }
                BitmapImage image = new BitmapImage(uri);
                this.practiceImage.Source = image;
                this.practiceImage.Visibility = Visibility.Visible;
                this.practiceTextBlock.Visibility = Visibility.Collapsed;
            }
            else if (_chapter.Text.Length < 3)
            {
                this.practiceTextBlock.Text = _chapter.Text;
                this.practiceImage.Visibility = Visibility.Collapsed;
                this.practiceTextBlock.Visibility = Visibility.Visible;
            }
            else
            {
                this.practiceImage.Visibility = Visibility.Collapsed;
                this.practiceTextBlock.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Marks the next expected character by selecting one character at the caret's offset.
        /// Blank text or an offset past the end does nothing.
        /// </summary>
        private void SelectLessonChar(int slectionStart)
        {
            if (string.IsNullOrWhiteSpace(this.practiceTextBox.Text) || this.practiceTextBox.Text.Length < slectionStart)
            {
                return;
            }
            this.practiceTextBox.Select(slectionStart, 1);
        }

        /// <summary>
        /// The caret position in the type box is the index of the expected character. For practice
        /// text "cat" with the caret at 1, the key for "a" is highlighted. When an error was just
        /// made, the back-key flag is set and stay-on-error is off, the backspace key is shown
        /// instead so the wrong character gets deleted. At or past the end, all keyboard and hand
        /// highlights are cleared.
        /// </summary>
        public void HighlightKey()
        {
            SelectLessonChar(this.typeTextBox.SelectionStart);
            if (this.practiceTextBox.Text.Length > this.typeTextBox.SelectionStart)
            {
                if (_isError && _backKey && !_stayOnError)
                {
                    this.keyBoard.HighlightKey("\\b");
                }
                else
                {
                    string text = this.practiceTextBox.Text.Substring(this.typeTextBox.SelectionStart, 1);
                    this.keyBoard.HighlightKey(text);
                }
            }
            else
            {
                this.keyBoard.ClearHighlights();
                this.leftHandControl.ClearHighlight();
                this.rightHandControl.ClearHighlight();
            }
        }

        /// <summary>
        /// Full results are recorded once per finished pass. WPM, KPM, accuracy and error text come
        /// from the lesson, comparing the final typed text with the practice text. A pass is added
        /// to the four lists only when WPM is above zero, so the lists stay the same length.
        /// </summary>
        private void ShowResults()
        {
            if (string.IsNullOrEmpty(this.typeTextBox.Text)) { return; }
            TimeSpan duration = DateTime.Now - _startTime;
            double wpm = _lesson.GetWPM(this.typeTextBox.Text, duration);
            if (wpm > 0)
            {
                this.wpmMeter.CurrentValue = wpm;
                _wpms.Add(wpm);
                double kpm = _lesson.GetKPM(this.typeTextBox.Text, duration);
                this.kpmMeter.CurrentValue = kpm;
                _kpms.Add(kpm);
                this.timeTakenDigitalControl.Text = duration.ToString(@"hh\:mm\:ss");
                double accu = _lesson.GetAccuracy(this.practiceTextBox.Text, this.typeTextBox.Text);
                this.accuracyMeter.CurrentValue = accu;
                _accus.Add(accu);
                string e = _lesson.GetErrors(this.practiceTextBox.Text, this.typeTextBox.Text);
                _errors.Add(e);
            }
        }

        /// <summary>
        /// Live update while typing, controlled by the runtime-measures setting. Nothing is stored.
        /// Accuracy is 100 minus an equal share per counted error. For example, 20 typed characters
        /// with 2 errors gives 100 - 5 × 2 = 90. _errorCount includes mistakes already corrected,
        /// unlike ShowResults.
        /// </summary>
        private void ShowQuickResults()
        {
            if (string.IsNullOrEmpty(this.typeTextBox.Text)) { return; }
            TimeSpan duration = DateTime.Now - _startTime;
            double wpm = _lesson.GetWPM(this.typeTextBox.Text, duration);
            if (wpm > 0)
            {
                this.wpmMeter.CurrentValue = wpm;
                double kpm = _lesson.GetKPM(this.typeTextBox.Text, duration);
                this.kpmMeter.CurrentValue = kpm;
                double accu = 100 - ((100.0 / this.typeTextBox.Text.Length) * _errorCount);
                this.accuracyMeter.CurrentValue = accu;
                this.timeTakenDigitalControl.Text = duration.ToString(@"hh\:mm\:ss");
            }
        }

        /// <summary>
        /// After the last chapter of the last lesson, the saved position is cleared so the next
        /// session starts from the beginning. Otherwise the same "course|lesson|chapter" form that
        /// LoadLessons reads is written.
        /// </summary>
        private void SaveProperties()
        {
            SaveMeasures();
            if (this.lessonsComboBx.SelectedIndex >= this.lessonsComboBx.Items.Count - 1 &&
                _lesson.Index >= _lesson.Chapters.Count - 1)
            {
                Settings.Default.KidsCurrent = string.Empty;
            }
            else
            {
                Settings.Default.KidsCurrent = _courseItem.Name + "|" +
                                             this.lessonsComboBx.SelectedIndex.ToString() +
                                             "|" + _lesson.Index.ToString();
            }

            Settings.Default.Save();
        }

        private void SaveMeasures()
        {
            // Nothing is saved when no chapter was finished in this window.
            if (_wpms.Count > 0)
            {
                UserUtils.SaveMetrics(_userItem, _wpms, _kpms, _accus, _retype, _errors);
            }
        }

        /// <summary>
        /// Builds the spoken instruction as second modifier, then modifier, then key. For example,
        /// Shift and "A" both on the left pinky give "Press Shift with left pinky finger Press A
        /// with left pinky finger". A second modifier is prefixed with " and ". Modifiers whose
        /// finger is None are left out.
        /// </summary>
        public string GetFingerPressString(FingerStateArgs e)
        {
            string fingerString = "";
            if (e.ModifierKey != null && e.ModifierKey.Finger != Fingers.None)
            {
                if (e.Modifier2Key != null && e.Modifier2Key.Finger != Fingers.None)
                {
                    fingerString = _fingerPressDict[e.Modifier2Key.Finger.ToString()]
                        .Replace("Key", e.Modifier2Key.KeyName) + " and ";
                }
                fingerString += _fingerPressDict[e.ModifierKey.Finger.ToString()]
                    .Replace("Key", e.ModifierKey.KeyName) + " ";
            }
            fingerString += _fingerPressDict[e.Key.Finger.ToString()].Replace("Key", e.Key.KeyName);
            return fingerString;
        }

        #endregion Private Methods

        #region Private Events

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

        /// <summary>
        /// A left double-click toggles maximize and returns before DragMove. A single left press
        /// drags the borderless window.
        /// </summary>
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                if (e.ClickCount == 2)
                {
                    AdjustWindowSize();
                    return;
                }
                this.DragMove();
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

        /// <summary>
        /// Saves the position and metrics, then stops speech and drops the command bindings and
        /// owner. Errors are swallowed so closing is never blocked.
        /// </summary>
        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                SaveProperties();
                if (this != null)
                {
                    this.StopSpeak();
                    this.CommandBindings.Clear();
                    this.Owner = null;
                }
            }
            catch { }
        }

        /// <summary>
        /// Opens the sender's own context menu below it. A sender without one is ignored.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
                if (contextMenu == null) { return; }
                contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
                contextMenu.PlacementTarget = sender as UIElement;
                contextMenu.IsOpen = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Routes a mouse release to the same menu logic and marks it handled so it goes no
        /// further.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            try
            {
                this.MenuButton_Click(sender, e);
                e.Handled = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Only an OK result reapplies the settings read by SetProperties. Speech and finger
        /// templates are not rebuilt here.
        /// </summary>
        private void OptionsButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OptionsView optionsView = new OptionsView(OptionsTabs.Kids)
                {
                    Owner = this
                };
                var b = optionsView.ShowDialog();
                if (b == true)
                {
                    SetProperties();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                HelpView.ShowHelp("Kids Typing");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ProgressButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                this.keyBoard.DrawFingers();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Keeps the key highlight in step with the caret whenever the type box gains focus or its
        /// caret moves.
        /// </summary>
        private void TypeTextBox_GotFocus(object sender, RoutedEventArgs e)
        {
            try
            {
                this.HighlightKey();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_SelectionChanged(object sender, EventArgs e)
        {
            try
            {
                this.HighlightKey();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Lets shortcut keys work while the practice box has focus.
        /// </summary>
        private void PracticeTextBox_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            e.Handled = HandleKeyDown(e.KeyCode);
        }

        /// <summary>
        /// Clearing _isError here means only the KeyPress that follows this key decides whether it
        /// was an error.
        /// </summary>
        private void TypeTextBox_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                _isError = false;
                e.Handled = HandleKeyDown(e.KeyCode);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Keys pressed after the whole text is typed are ignored. A mismatch colours the next
        /// inserted character red and underlined, counts an error and pings. For example, with
        /// practice "cat" and the caret at 0, typing "x" counts one error. A backspace that does
        /// not match is coloured and counted the same way, but does not set _isError. With
        /// stay-on-error on, the wrong character is not inserted, so the caret stays on it.
        /// </summary>
        private void TypeTextBox_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            try
            {
                if (this.practiceTextBox.Text.Length <= this.typeTextBox.SelectionStart) { return; }
                if (!_typeStart) { _startTime = DateTime.Now; _typeStart = true; }


                if (this.practiceTextBox.Text.Substring(this.typeTextBox.SelectionStart, 1) !=
                  e.KeyChar.ToString())
                {
                    if (e.KeyChar != '\b')
                    {
                        _isError = true;
                    }
                    this.typeTextBox.SelectionColor = Colors.Red;
                    this.typeTextBox.SelectionFontUnderline = true;
                    _errorCount++;
                    MediaUtils.PlayPing(_errorSound);
                    if (_stayOnError)
                    {
                        e.Handled = true;
                    }
                }
                else
                {
                    this.typeTextBox.SelectionColor = _typeColor;
                    this.typeTextBox.SelectionFontUnderline = false;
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
        /// The keys bar follows the typed length. Once the caret reaches the end of the practice
        /// text, the pass is scored. When enough passes are done, the lesson advances and the next
        /// chapter loads. Otherwise the same chapter reloads and keeps its try count.
        /// </summary>
        private void TypeTextBox_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                this.keysProgressBar.Value = this.typeTextBox.Text.Length;
                if ((e.KeyCode == System.Windows.Forms.Keys.Back || e.KeyCode == System.Windows.Forms.Keys.Enter))
                {
                    _retype++;
                }
                if (this.practiceTextBox.Text.Length <= this.typeTextBox.SelectionStart)
                {
                    this.ShowResults();
                    _tryCount++;
                    if (_tryCount >= _repeatCount)
                    {
                        _lesson.Next();
                        this.LoadChapter();
                    }
                    else
                    {
                        this.LoadChapter(true);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void PracticeTextBox_TextChanged(object sender, EventArgs e)
        {
            try
            {
                this.HighlightKey();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
        }

        private void TypeTextBox_TextInput(object sender, TextCompositionEventArgs e)
        {
        }

        private void SelectLessonText(TextPointer textPosition)
        {
        }

        /// <summary>
        /// Finger events are ignored until a chapter is loaded or when they carry no key. Spoken
        /// finger instructions take precedence over speaking just the key name.
        /// </summary>
        private void KeyBoard_FingerStateChanged(object sender, FingerStateArgs e)
        {
            try
            {
                if (_chapter == null) { return; }
                if (e == null || e.Key == null) { return; }
                this.leftHandControl.Highlight(e);
                this.rightHandControl.Highlight(e);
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
        /// All window setup runs here, and any failure is reported instead of left unhandled.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                this.InitializeProperties();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            try
            {
                this.typeTextBox.Focus(); //to fix caret if detached
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Prev and Next move the lesson's chapter cursor, and LoadChapter then resets the typing
        /// state and try count.
        /// </summary>
        private void PrevButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _lesson.Prev();
                this.LoadChapter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void NextButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _lesson.Next();
                this.LoadChapter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// The box holds a one-based chapter number. For example, "3" sets Index 2. A number out of
        /// range keeps the current chapter, but it is still reloaded and the typed text is cleared.
        /// A value too large for int throws and is reported.
        /// </summary>
        private void LessonIndexTextBox_PreviewKeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.Key == Key.Enter && !string.IsNullOrEmpty(this.lessonIndexTextBox.Text))
                {
                    int index = int.Parse(this.lessonIndexTextBox.Text);
                    if (index > 0 && index <= _lesson.Chapters.Count)
                    {
                        _lesson.Index = index - 1;
                    }
                    this.LoadChapter();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Blocks any typed text that does not parse as an integer, so only digits usually reach
        /// the box.
        /// </summary>
        private void LessonIndexTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            try
            {
                int i = 0;
                if (!int.TryParse(e.Text, out i))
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
        /// Choosing another lesson always starts it at its first chapter.
        /// </summary>
        private void LessonsComboBx_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                this.LoadLesson();
                this.LoadChapter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #endregion Private Events
    }
}
