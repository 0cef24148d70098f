/*
 * Runs a typing test window: it loads a course's test lessons into a combo box, shows one
 * chapter's text in practiceTextBox and checks each key typed into typeTextBox against the
 * character at the caret. Each keystroke colours mismatches, plays a sound and can refresh live
 * meters; reaching the end of the text records WPM, KPM, accuracy and errors, then repeats the
 * chapter or moves to the next one. Setup runs from Window_Loaded through InitializeProperties,
 * which loads the lessons before it subscribes to the lesson selection event. Shortcut gestures
 * become window command bindings, and the WinForms key handlers also look them up directly. On
 * closing, the lesson position goes to settings and the collected metrics are saved for the user.
 */
using TypingTutor.Utils;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;
using System.Windows.Media;
using Forms = System.Windows.Forms;
using System.Windows.Media.Imaging;
using TypingTutor.Models;
using TypingTutor.Controls;
using System.Windows.Threading;

namespace TypingTutor.Views
{
    public partial class TestsView : Window
    {
        #region Fields

        private UserItem _userItem;
        private CourseItem _courseItem;
        private KeyboardItem _keyboard;
        private TestsSection _section;
        private TestLesson _lesson;
        /// <summary>
        /// Set on the first accepted key press of each chapter, when _typeStart is false; all
        /// durations are measured from it.
        /// </summary>
        private DateTime _startTime = new DateTime();
        private bool _typeStart = false;
        private bool _keySound = true;
        private bool _errorSound = true;
        private bool _speak = true;
        private Color _typeColor = Colors.Black;
        /// <summary>
        /// Per-completion results. ShowResults appends to all four lists together, so they stay the
        /// same length, and SaveMetrics writes them on close.
        /// </summary>
        private List<double> _wpms = new List<double>();
        private List<double> _kpms = new List<double>();
        private List<double> _accus = new List<double>();
        private List<string> _errors = new List<string>();
        /// <summary>
        /// Counts every mismatched key press in the current chapter, including mistakes later
        /// erased; LoadChapter, OpenText and InputText reset it.
        /// </summary>
        private int _errorCount = 0;
        /// <summary>
        /// Counts every Backspace or Enter release for the whole session; it is never reset and is
        /// saved with the metrics.
        /// </summary>
        private int _retype = 0;
        /// <summary>
        /// _repeatCount is how many times a chapter must be completed before advancing, and
        /// _tryCount is how many completions it has so far.
        /// </summary>
        private int _repeatCount = 1;
        private int _tryCount = 0;
        /// <summary>
        /// Compared with "On Return Key" and "On Space Key" in TypeTextBox_KeyUp; any other value,
        /// this default included, advances on whatever key completes the text.
        /// </summary>
        private string _moveNext = "On Complete";
        private bool _runTimeMeasures = false;
        /// <summary>
        /// Gestures mapped to their commands so HandleKeyDown can run them from WinForms key
        /// events, which the WPF command bindings do not see.
        /// </summary>
        private Dictionary<KeyGesture, RoutedCommand> _keyCommands = new Dictionary<KeyGesture, RoutedCommand>();

        #endregion

        #region Constructors

        public TestsView(UserItem user, CourseItem course, KeyboardItem keyboard)
        {
            InitializeComponent();
            _userItem = user;
            _courseItem = course;
            _keyboard = keyboard;
        }

        #endregion

        #region Methods

        /// <summary>
        /// The order matters: LoadLessons sets SelectedIndex before SelectionChanged is hooked, so
        /// the saved chapter it restores is not reset to the first chapter by
        /// LessonsComboBx_SelectionChanged.
        /// </summary>
        private void InitializeProperties()
        {
            courseTextBlock.Text = _courseItem.Name;
            keyboardTextBlock.Text = _keyboard.Name;
            LoadLogo();
            SetTypeForeColor();
            SetProperties();
            LoadLessons();
            lessonsComboBx.SelectionChanged += LessonsComboBx_SelectionChanged;
            InitializeShortcutKeys();
            typeTextBox.KeyUp += TypeTextBox_KeyUp;
            typeTextBox.KeyDown += TypeTextBox_KeyDown;
            practiceTextBox.KeyDown += PracticeTextBox_KeyDown;
            typeTextBox.KeyPress += TypeTextBox_KeyPress;
            typeTextBox.SelectionChanged += TypeTextBox_SelectionChanged;
            typeTextBox.GotFocus += TypeTextBox_GotFocus;
            practiceTextBox.TextChanged += PracticeTextBox_TextChanged;
            typeTextBox.Focus();
        }

        private void InitializeShortcutKeys()
        {
            // Clears the existing bindings so the six shortcuts below are bound afresh.
            CommandBindings.Clear();
            AddShorcut("Help", HelpButton, HelpButton_Click);
            AddShorcut("Options", OptionsButton, OptionsButton_Click);
            AddShorcut("Edit", inputButton, InputButton_Click);
            AddShorcut("Open", openButton, OpenButton_Click);
            AddShorcut("Previous", prevButton, PrevButton_Click);
            AddShorcut("Next", nextButton, NextButton_Click);
        }

        /// <summary>
        /// Binds a shortcut only when ShortcutUtils returns a gesture for the name. The command can
        /// execute only while the control is enabled, and the gesture's display text is appended to
        /// the control's tooltip. Any failure is shown in a message box.
        /// </summary>
        private void AddShorcut(string shortcut, Control control, ExecutedRoutedEventHandler executed)
        {
            try
            {
                if (ShortcutUtils.GetGesture(shortcut) != null)
                {
                    RoutedCommand command = new RoutedCommand();
                    KeyGesture key = ShortcutUtils.GetGesture(shortcut);
                    command.InputGestures.Add(key);
                    CommandBindings.Add(new CommandBinding(command, executed, (object sender, CanExecuteRoutedEventArgs e) => { e.CanExecute = control.IsEnabled; }));
                    _keyCommands.Add(key, command);
                    control.ToolTip += " " + key.GetDisplayStringForCulture(System.Globalization.CultureInfo.CurrentCulture);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Translates a WinForms key code to a WPF Key so the WinForms text boxes can trigger the
        /// same gestures as the WPF bindings.
        /// </summary>
        private bool HandleKeyDown(Forms.Keys winKey)
        {
            Key key = KeyInterop.KeyFromVirtualKey((int)winKey);
            return HandleKeyDown(key);
        }

        /// <summary>
        /// Runs the first stored command whose gesture key and modifiers match the current modifier
        /// state. It returns true so the caller marks the key handled and the character is not
        /// typed; no match or an exception returns false.
        /// </summary>
        private bool HandleKeyDown(Key key)
        {
            try
            {
                foreach (KeyGesture gesture in _keyCommands.Keys)
                {
                    if (gesture.Key == key & gesture.Modifiers == Keyboard.Modifiers)
                    {
                        _keyCommands[gesture].Execute(0, this);
                        return true;
                    }
                }
                return false;
            }
            catch
            {
                // ignored
            }
            return false;
        }

        /// <summary>
        /// Reads the test options from application settings; OptionsButton_Click calls it again
        /// after the options dialog is accepted.
        /// </summary>
        private void SetProperties()
        {
            _keySound = Properties.Settings.Default.TestsTypeSound;
            _errorSound = Properties.Settings.Default.TestsErrorSound;
            _speak = Properties.Settings.Default.TestsSpeech;
            _repeatCount = Properties.Settings.Default.TestsRepeatCount;
            _moveNext = Properties.Settings.Default.TestsMoveNext;
            _runTimeMeasures = Properties.Settings.Default.TestsRuntimeMeasures;
            // Users can edit the practice text only when the TestsTextEditable setting is on.
            practiceTextBox.ReadOnly = !Properties.Settings.Default.TestsTextEditable;
        }

        /// <summary>
        /// Uses the "TypeForeColor" resource for correctly typed characters when it exists;
        /// otherwise _typeColor stays black.
        /// </summary>
        private void SetTypeForeColor()
        {
            var color = TryFindResource("TypeForeColor");
            if (color != null)
            {
                _typeColor = (Color)color;
            }
        }

        /// <summary>
        /// Replaces the default logo text when a non-blank LogoText setting exists, and loads
        /// Logo.png from the app data folder unless DeleteLogo is set. Errors are ignored, so the
        /// defaults remain.
        /// </summary>
        private void LoadLogo()
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(Properties.Settings.Default.LogoText))
                {
                    logoTextBlock.Text = Properties.Settings.Default.LogoText;
                }

                string logoImagepath = System.IO.Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");
                if (System.IO.File.Exists(logoImagepath) & !Properties.Settings.Default.DeleteLogo)
                {
                    BitmapImage imageSource = new BitmapImage(new Uri(logoImagepath));
                    logoImage.Source = imageSource;
                }
            }
            catch
            {
                // ignored
            }
        }

        /// <summary>
        /// Defers focusing until the dispatcher reaches ContextIdle, after pending work such as
        /// closing a dialog or rebinding text has run, so the focus is not taken back.
        /// </summary>
        private void FocusTextBox()
        {
            Dispatcher.BeginInvoke(DispatcherPriority.ContextIdle, (Action)delegate { typeTextBox.Focus(); });
        }

        /// <summary>
        /// Builds the course's tests section, applies its font to both text boxes and restores the
        /// last position. The TestsCurrent setting has the form "course|lesson|chapter"; for
        /// example "Basics|2|4" selects the third lesson and then its fifth chapter, if both are in
        /// range and the course name matches.
        /// </summary>
        private void LoadLessons()
        {
            Course course = new Course(_courseItem.Name, _courseItem.Location, CourseSectionTypes.Tests);
            _section = course.TestsSection;
            practiceTextBox.FontFamily = course.CourseFont;
            practiceTextBox.FontSize = course.CourseFontSize;
            typeTextBox.FontFamily = course.CourseFont;
            typeTextBox.FontSize = course.CourseFontSize;
            lessonsComboBx.ItemsSource = _section.Lessons;
            int index = 0;
            int chapterIndex = 0;
            if (!string.IsNullOrEmpty(Properties.Settings.Default.TestsCurrent) && Properties.Settings.Default.TestsCurrent.IndexOf("|") > 0)
            {
                string[] nums = Properties.Settings.Default.TestsCurrent.Split('|');
                if (nums[0] == _courseItem.Name && nums.Length > 1)
                {
                    index = int.Parse(nums[1]);
                    chapterIndex = int.Parse(nums[2]);
                }
            }
            if (index >= 0 && index < lessonsComboBx.Items.Count)
            {
                lessonsComboBx.SelectedIndex = index;
            }
            else
            {
                // A saved lesson index outside the list falls back to the first lesson.
                lessonsComboBx.SelectedIndex = 0;
            }
            // LoadLesson sets the chapter index back to 0, so the saved chapter index must be
            // applied after it and before LoadChapter reads it.
            LoadLesson();
            if (chapterIndex >= 0 && chapterIndex < _lesson.Chapters.Count)
            {
                _lesson.Index = chapterIndex;
            }
            LoadChapter();
        }

        /// <summary>
        /// Makes the selected combo item the current lesson, starts at its first chapter and sizes
        /// the chapter progress bar to the chapter count. With nothing selected, the previous
        /// lesson is kept.
        /// </summary>
        private void LoadLesson()
        {
            if (lessonsComboBx.SelectedItem == null)
            {
                return;
            }
            _lesson = (TestLesson)lessonsComboBx.SelectedItem;
            _lesson.Index = 0;
            chaptersProgressBar.MaxValue = _lesson.Chapters.Count;
            chaptersProgressBar.Value = 0;
        }

        /// <summary>
        /// Shows the lesson's current chapter and clears the typing state. The index box and
        /// progress bar are 1-based, so chapter index 0 shows as 1. A reload (reload true) keeps
        /// _tryCount so repeated attempts add up; any other load resets it.
        /// </summary>
        private void LoadChapter(bool reload = false)
        {
            lessonIndexTextBox.Text = (_lesson.Index + 1).ToString();
            chaptersProgressBar.Value = _lesson.Index + 1;
            practiceTextBox.Text = _lesson.GetChapter();
            keysProgressBar.MaxValue = practiceTextBox.Text.Length;
            keysProgressBar.Value = 0;
            typeTextBox.Text = string.Empty;
            _typeStart = false;
            _errorCount = 0;
            if (!reload)
            {
                _tryCount = 0;
            }
            FocusTextBox();
        }

        /// <summary>
        /// Selects the one practice character at the given position, which is the next one to type,
        /// and speaks it. Nothing happens when the practice text is blank or the position is past
        /// its length.
        /// </summary>
        private void SelectLessonChar(int slectionStart)
        {
            if (string.IsNullOrWhiteSpace(practiceTextBox.Text) || practiceTextBox.Text.Length < slectionStart)
            {
                return;
            }
            practiceTextBox.Select(slectionStart, 1);
            SpeakWord();
        }

        private void SpeakWord()
        {
            if (_speak)
            {
                MediaUtils.Speak(practiceTextBox.SelectedText, true);
            }
        }

        /// <summary>
        /// Driven by focus, selection and text changes, so the highlight follows typeTextBox's
        /// caret.
        /// </summary>
        public void HighlightKey()
        {
            SelectLessonChar(typeTextBox.SelectionStart);
        }

        /// <summary>
        /// Saves metrics first, then the position. At the last chapter of the last lesson it clears
        /// TestsCurrent so the next session starts from the beginning; otherwise it stores
        /// "course|lessonIndex|chapterIndex".
        /// </summary>
        private void SaveProperties()
        {
            SaveMetrics();
            if (lessonsComboBx.SelectedIndex >= lessonsComboBx.Items.Count - 1 && _lesson.Index >= _lesson.Chapters.Count - 1)
            {
                Properties.Settings.Default.TestsCurrent = string.Empty;
            }
            else
            {
                Properties.Settings.Default.TestsCurrent = _courseItem.Name + "|" + lessonsComboBx.SelectedIndex.ToString() + "|" + _lesson.Index.ToString();
            }
            Properties.Settings.Default.Save();
        }

        /// <summary>
        /// Skips saving when no result has been recorded, which is when the WPM list is empty.
        /// </summary>
        private void SaveMetrics()
        {
            if (_wpms.Count > 0)
            {
                UserUtils.SaveMetrics(_userItem, _wpms, _kpms, _accus, _retype, _errors);
            }
        }

        /// <summary>
        /// Records one completed attempt. Empty input or a WPM of zero or less returns before
        /// anything is added, which keeps the four result lists equally long. Accuracy and errors
        /// come from comparing the full practice text with the typed text.
        /// </summary>
        private void ShowResults()
        {
            if (string.IsNullOrEmpty(typeTextBox.Text))
            {
                return;
            }

            TimeSpan duration = DateTime.Now - _startTime;
            double wpm = _lesson.GetWPM(typeTextBox.Text, duration);
            if (wpm <= 0)
            {
                return;
            }
            else
            {
                wpmMeter.CurrentValue = wpm;
                _wpms.Add(wpm);
            }

            double kpm = _lesson.GetKPM(typeTextBox.Text, duration);
            kpmMeter.CurrentValue = kpm;
            _kpms.Add(kpm);

            timeTakenDigitalControl.Text = duration.ToString("hh\\:mm\\:ss");

            double accuracy = _lesson.GetAccuracy(practiceTextBox.Text, typeTextBox.Text);
            accuracyMeter.CurrentValue = accuracy;
            _accus.Add(accuracy);

            string error = _lesson.GetErrors(practiceTextBox.Text, typeTextBox.Text);
            _errors.Add(error);
        }

        /// <summary>
        /// Live version of ShowResults, used while typing when runtime measures are on. It updates
        /// the meters without recording anything, and its accuracy comes from _errorCount: 2 errors
        /// in 20 typed characters give 100 - 100/20*2 = 90.
        /// </summary>
        private void ShowQuickResults()
        {
            if (string.IsNullOrEmpty(typeTextBox.Text))
            {
                return;
            }

            TimeSpan duration = DateTime.Now - _startTime;
            double wpm = _lesson.GetWPM(typeTextBox.Text, duration);
            if (wpm <= 0)
            {
                return;
            }
            else
            {
                wpmMeter.CurrentValue = wpm;
            }

            double kpm = _lesson.GetKPM(typeTextBox.Text, duration);
            kpmMeter.CurrentValue = kpm;

            double accuracy = 100d - 100d / typeTextBox.Text.Length * _errorCount;
            accuracyMeter.CurrentValue = accuracy;

            timeTakenDigitalControl.Text = duration.ToString("hh\\:mm\\:ss");
        }

        /// <summary>
        /// Replaces the practice text with the contents of a chosen file, keeping the current
        /// lesson and chapter. A blank file leaves everything unchanged.
        /// </summary>
        private void OpenText()
        {
            FileDialogItem fileDialog = new FileDialogItem(FileDialogTypes.Open, "ALL|*.*", false, "");
            if (new FileDialogView(fileDialog, this).ShowDialog() == true)
            {
                using (var reader = new System.IO.StreamReader(fileDialog.FileName))
                {
                    string typeText = reader.ReadToEnd();
                    if (!string.IsNullOrWhiteSpace(typeText))
                    {
                        practiceTextBox.Text = typeText;
                        keysProgressBar.MaxValue = practiceTextBox.Text.Length;
                        keysProgressBar.Value = 0;
                        typeTextBox.Text = string.Empty;
                        _typeStart = false;
                        _errorCount = 0;
                        FocusTextBox();
                    }
                }
            }
        }

        /// <summary>
        /// Replaces the practice text with text entered by the user and clears the typing state the
        /// same way as OpenText; blank input changes nothing.
        /// </summary>
        private void InputText()
        {
            var inputText = InputView.Show(this, "Enter practice text for typing", true);
            if (!string.IsNullOrWhiteSpace(inputText))
            {
                practiceTextBox.Text = inputText;
                keysProgressBar.MaxValue = practiceTextBox.Text.Length;
                keysProgressBar.Value = 0;
                typeTextBox.Text = string.Empty;
                _typeStart = false;
                _errorCount = 0;
                FocusTextBox();
            }
        }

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

        #endregion

        #region Events

        /// <summary>
        /// A left double-click toggles maximized state and returns early so DragMove is not
        /// started; a single left press drags the window.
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

        /// <summary>
        /// Opens the button's attached context menu below the button; buttons without one are
        /// ignored.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            ContextMenu menu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (menu == null)
            {
                return;
            }
            menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            menu.PlacementTarget = (sender as UIElement);
            menu.IsOpen = true;
        }

        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            // Marks the mouse-up handled after opening the menu, so the event does not travel
            // further.
            e.Handled = true;
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }

        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            typeTextBox.Focus();
        }

        private void Window_ContentRendered(object sender, EventArgs e)
        {
            typeTextBox.Focus();
        }

        /// <summary>
        /// Saves the position and metrics, then removes the command bindings and the owner link.
        /// Errors are swallowed so the window still closes.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                SaveProperties();
                if (this != null)
                {
                    CommandBindings.Clear();
                    Owner = null;
                }
            }
            catch
            {
                // ignored
            }
        }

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
        /// Both WinForms text boxes send their key-downs through the shortcut table, and the key is
        /// suppressed only when a shortcut ran.
        /// </summary>
        private void PracticeTextBox_KeyDown(object sender, Forms.KeyEventArgs e)
        {
            e.Handled = HandleKeyDown(e.KeyCode);
        }

        private void TypeTextBox_KeyDown(object sender, Forms.KeyEventArgs e)
        {
            e.Handled = HandleKeyDown(e.KeyCode);
        }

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
        /// Judges each typed character before the text box takes it. For Enter, the character
        /// before the caret in the practice text is compared with a newline; for any other key, the
        /// practice character at the caret is compared with the key. Keys typed past the end of the
        /// practice text are not judged.
        /// </summary>
        private void TypeTextBox_KeyPress(object sender, Forms.KeyPressEventArgs e)
        {
            try
            {
                if (practiceTextBox.Text.Length <= typeTextBox.SelectionStart)
                {
                    return;
                }

                if (!(_typeStart))
                {
                    _startTime = DateTime.Now;
                    _typeStart = true;
                }
                // For example, with practice text "ab" and the caret at 1, typing 'c' is a
                // mismatch, while typing 'b' matches.
                if ((e.KeyChar != '\r' && practiceTextBox.Text.Substring(typeTextBox.SelectionStart, 1) != e.KeyChar.ToString()) || 
                    (e.KeyChar == '\r' && typeTextBox.SelectionStart > 0 && practiceTextBox.Text.Substring(typeTextBox.SelectionStart -1 , 1) != e.KeyChar.ToString().Replace("\r", "\n")))
                {
                    // The selection style is set before the character goes in, so a mismatch shows
                    // as red underlined text and a match in the normal type colour.
                    typeTextBox.SelectionColor = Colors.Red;
                    typeTextBox.SelectionFontUnderline = true;
                    _errorCount += 1;
                    MediaUtils.PlayPing(_errorSound);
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
        /// Runs after the key is applied. It updates progress, counts corrections and checks for
        /// completion when the caret reaches the end of the practice text.
        /// </summary>
        private void TypeTextBox_KeyUp(object sender, Forms.KeyEventArgs e)
        {
            try
            {
                keysProgressBar.Value = typeTextBox.Text.Length;

                if (e.KeyCode == Forms.Keys.Back || e.KeyCode == Forms.Keys.Enter)
                {
                    _retype += 1;
                }

                if (practiceTextBox.Text.Length <= typeTextBox.SelectionStart)
                {
                    // In the key-gated modes, completing the text only waits until the chosen key
                    // is released.
                    if (_moveNext == "On Return Key" && e.KeyCode != Forms.Keys.Enter)
                        return;

                    if (_moveNext == "On Space Key" && e.KeyCode != Forms.Keys.Space)
                        return;

                    ShowResults();
                    _tryCount += 1;
                    // For example, with a repeat count of 3 the chapter reloads twice with its try
                    // count kept, and the third completion moves to the next chapter.
                    if (_tryCount >= _repeatCount)
                    {
                        _lesson.Next();
                        LoadChapter(false);
                    }
                    else
                    {
                        LoadChapter(true);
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
                HighlightKey();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OptionsButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The chosen options are reapplied only when the dialog returns true.
                if (new OptionsView(3) { Owner = this }.ShowDialog() == true)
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
                HelpView.ShowHelp("Typing Tests");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Prev and Next change the lesson's chapter index, and LoadChapter then shows that chapter
        /// with a fresh try count.
        /// </summary>
        private void PrevButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _lesson.Prev();
                LoadChapter();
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
                LoadChapter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// On Enter, the typed 1-based number selects a chapter. A number out of range keeps the
        /// current chapter but still reloads it, which clears the typing state.
        /// </summary>
        private void LessonIndexTextBox_PreviewKeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.Key == Key.Enter)
                {
                    if (!string.IsNullOrEmpty(lessonIndexTextBox.Text))
                    {
                        int index = int.Parse(lessonIndexTextBox.Text);
                        if (index > 0 && index <= _lesson.Chapters.Count)
                        {
                            _lesson.Index = index - 1;
                        }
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
        /// Blocks any text input that does not parse as an integer, so only digits reach the index
        /// box.
        /// </summary>
        private void LessonIndexTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            try
            {
                int result = 0;
                if (!int.TryParse(e.Text, out result))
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
        /// A different lesson always starts at its first chapter, because LoadLesson resets the
        /// index.
        /// </summary>
        private void LessonsComboBx_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                LoadLesson();
                LoadChapter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpenButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OpenText();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void InputButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                InputText();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #endregion

    }
}
