/*
 * Runs a numeric-keypad typing drill: a course's numeric section supplies lessons to a combo box,
 * and each lesson shows one chapter of text at a time in the practice box, which is checked key by
 * key against what is typed into the type box. Key presses are compared with the practice
 * character at the type box's caret; mismatches are colored, counted and sounded. The on-screen
 * keyboard highlights the next expected key. When the caret reaches the end of the text, and the
 * configured move-next key is pressed, results are recorded and the chapter either repeats or
 * advances. Window_Loaded triggers all setup and handler wiring, and Window_Closing saves the
 * metrics and the "course|lesson|chapter" position.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Forms;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using TypingTutor.Controls;
using TypingTutor.Models;
using TypingTutor.Properties;
using TypingTutor.Utils;
using Application = System.Windows.Application;
using ContextMenu = System.Windows.Controls.ContextMenu;

namespace TypingTutor.Views {
    /// <summary>
    /// Interaction logic for NumericView.xaml
    /// </summary>
    public partial class NumericView : Window {
        /// <summary>
        /// Used only when saving metrics, which are stored against this user.
        /// </summary>
        private UserItem _userItem;
        private CourseItem _courseItem;
        private KeyboardItem _keyboard;

        /// <summary>
        /// _lesson is the selected lesson, and its Index is the chapter that LoadChapter shows.
        /// </summary>
        private NumericSection _section;
        private NumericLesson _lesson;

        /// <summary>
        /// Set on the first key press of each attempt. LoadChapter clears _typeStart so every
        /// attempt is timed from its own first key.
        /// </summary>
        private DateTime _startTime;
        private bool _typeStart;
        /// <summary>
        /// _errorCount counts mismatched key presses in the current attempt and feeds only the
        /// quick accuracy figure. _retype counts Back and Enter key-ups and is not reset when a
        /// chapter loads.
        /// </summary>
        private int _errorCount;
        private int _retype;
        private bool _runTimeMeasures;

        /// <summary>
        /// These defaults are replaced by SetProperties from the Numeric* settings.
        /// </summary>
        private bool _keySound = true;
        private bool _errorSound = true;
        private bool _speak = true;
        /// <summary>
        /// Color for correctly typed characters, overridden by the TypeForeColor resource when one
        /// is found.
        /// </summary>
        private Color _typeColor = Colors.Black;

        /// <summary>
        /// Per-attempt results, appended together in ShowResults so the four lists stay the same
        /// length and are passed to SaveMetrics on close.
        /// </summary>
        private List<double> _wpms = new List<double>();
        private List<double> _kpms = new List<double>();
        private List<double> _accus = new List<double>();
        private List<string> _errors = new List<string>();

        /// <summary>
        /// Set by a wrong non-backspace key. The next HighlightKey reads it to show the backspace
        /// key, then clears it.
        /// </summary>
        private bool _isError;
        /// <summary>
        /// _tryCount counts finished attempts at the current chapter. The lesson moves on once it
        /// reaches _repeatCount.
        /// </summary>
        private int _tryCount;
        private int _repeatCount = 1;
        /// <summary>
        /// "On Return Key" and "On Space Key" require that key after the text is finished. Any
        /// other value, such as the default, advances on whatever key-up happens once the end is
        /// reached.
        /// </summary>
        private string _moveNext = "On Complete";
        private bool _stayOnError;

        /// <summary>
        /// Shortcut gestures and their commands, searched by HandleKeyDown because the text boxes
        /// raise WinForms key events rather than WPF input events.
        /// </summary>
        private Dictionary<KeyGesture, RoutedCommand> _keyCommands = new Dictionary<KeyGesture, RoutedCommand>();

        /// <summary>
        /// Only stores the items. Everything that needs loaded controls waits for Window_Loaded.
        /// </summary>
        public NumericView(UserItem user, CourseItem course, KeyboardItem keyboard) {
            InitializeComponent();
            _userItem = user;
            _courseItem = course;
            _keyboard = keyboard;
        }

        private void InitializeProperties() {
            courseTextBlock.Text = _courseItem.Name;
            keyboardTextBlock.Text = _keyboard.Name;
            LoadLogo();
            SetTypeForeColor();

            // The path defaults to the app's Keyboards folder. A keyboard item found under the
            // same name replaces it with that item's own location.
            string numericLayout = Settings.Default.NumericKeyboard;

            string path = Path.Combine(FileUtils.GetAppPath(), "Keyboards", numericLayout + ".keyboard");
            var keyboardItem = KeyboardUtils.GetKeyboardItem(numericLayout);

            if (keyboardItem != null)
                path = keyboardItem.Location;
            // A missing file is reported, but Load is still called with the same path.
            if (!File.Exists(path)) {
                string pathErrMsg = AppUtils.GetLocalString("StrUnableToFindFile",
                                        "Unable to find file") + " " + path;
                MessageView.Show(this, pathErrMsg, MessageTypes.Error);
            }
            // IsNumeric is set before Load so the layout is loaded as a numeric keyboard.
            keyBoard.IsNumeric = true;
            keyBoard.Load(path);

            SetProperties();

            // LoadLessons sets SelectedIndex while restoring the saved position. The handler is
            // attached afterwards so that this assignment does not also run LoadLesson and
            // LoadChapter.
            LoadLessons();
            lessonsComboBx.SelectionChanged += LessonsComboBx_SelectionChanged;

            InitializeShortcutKeys();

            typeTextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(TypeTextBox_KeyDown);
            typeTextBox.KeyUp += new System.Windows.Forms.KeyEventHandler(TypeTextBox_KeyUp);
            practiceTextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(PracticeTextBox_KeyDown);
            typeTextBox.KeyPress += TypeTextBox_KeyPress;
            typeTextBox.SelectionChanged += TypeTextBox_SelectionChanged;
            typeTextBox.GotFocus += TypeTextBox_GotFocus;
            practiceTextBox.TextChanged += PracticeTextBox_TextChanged;
            typeTextBox.Focus();
        }

        private void InitializeShortcutKeys() {
            // Existing bindings are cleared so only the four shortcuts below are bound.
            CommandBindings.Clear();
            AddShorcut("Help", HelpButton, HelpButton_Click);
            AddShorcut("Options", OptionsButton, OptionsButton_Click);
            AddShorcut("Previous", prevButton, PrevButton_Click);
            AddShorcut("Next", nextButton, NextButton_Click);
        }

        /// <summary>
        /// Adds a shortcut only when settings give a gesture for it. CanExecute follows the
        /// control's IsEnabled, so a disabled button's shortcut does nothing. The gesture text is
        /// appended to the tooltip. A gesture already in _keyCommands makes Add throw, and the
        /// exception is shown in a message.
        /// </summary>
        private void AddShorcut(string shortcut, System.Windows.Controls.Control control,
                                ExecutedRoutedEventHandler executed) {
            try {
                if (ShortcutUtils.GetGesture(shortcut) != null) {
                    RoutedCommand command = new RoutedCommand();
                    KeyGesture key = ShortcutUtils.GetGesture(shortcut);
                    command.InputGestures.Add(key);
                    CommandBindings.Add(new CommandBinding(command, executed, (sender, e) => {
                        e.CanExecute = control.IsEnabled;
                    }));
                    _keyCommands.Add(key, command);
                    control.ToolTip += " "
                                    + key.GetDisplayStringForCulture(System.Globalization.CultureInfo.CurrentCulture);
                }
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// e.KeyCode carries no modifier bits, so its value is the virtual-key code that KeyInterop
        /// converts to a WPF Key.
        /// </summary>
        private bool HandleKeyDown(System.Windows.Forms.Keys winKey) {
            Key key = KeyInterop.KeyFromVirtualKey((int)winKey);
            return HandleKeyDown(key);
        }

        /// <summary>
        /// A gesture matches only when its key and its exact modifiers equal the current ones. The
        /// command executes with the window as target, where its binding lives. Returning true lets
        /// callers mark the key handled so it never reaches the text box.
        /// </summary>
        private bool HandleKeyDown(Key key) {
            try {
                foreach (var item in _keyCommands.Keys) {
                    if (item.Key == key && item.Modifiers == System.Windows.Input.Keyboard.Modifiers) {
                        _keyCommands[item].Execute(0, this);
                        return true;
                    }
                }
                return false;
            } catch {
                return false;
            }
        }

        /// <summary>
        /// Called at startup and again after the options dialog closes with OK. A non-editable-text
        /// setting makes the practice box read-only.
        /// </summary>
        private void SetProperties() {
            _keySound = Settings.Default.NumericTypeSound;
            _errorSound = Settings.Default.NumericErrorSound;
            _speak = Settings.Default.NumericSpeech;
            _repeatCount = Settings.Default.NumericRepeatCount;
            _moveNext = Settings.Default.NumericMoveNext;
            _runTimeMeasures = Settings.Default.NumericRuntimeMeasures;
            _stayOnError = Settings.Default.NumericErrorStay;
            practiceTextBox.ReadOnly = !Settings.Default.NumericTextEditable;
        }

        /// <summary>
        /// The resource may be absent, and then the Black default stays.
        /// </summary>
        private void SetTypeForeColor() {
            object val = TryFindResource("TypeForeColor");
            if (val != null) {
                _typeColor = (Color)val;
            }
        }

        /// <summary>
        /// Custom logo text replaces the default only when it is not blank. The image file is used
        /// unless DeleteLogo is set. Any load failure is ignored, leaving the defaults.
        /// </summary>
        private void LoadLogo() {
            try {
                if (!string.IsNullOrWhiteSpace(TypingTutor.Properties.Settings.Default.LogoText)) {
                    this.logoTextBlock.Text = TypingTutor.Properties.Settings.Default.LogoText;
                }
                string logoFilePath = Path.Combine(FileUtils.GetAppDataPath(), "Resources",
                                        "Images", "Logo.png");
                if (File.Exists(logoFilePath) &&
                    !TypingTutor.Properties.Settings.Default.DeleteLogo) {
                    BitmapImage bitmap = new BitmapImage(new Uri(logoFilePath));
                    logoImage.Source = bitmap;
                }
            } catch {
            }
        }

        private void FocusTextBox() {
            // Deferred at Render priority so focus moves after the current layout and input work
            // rather than during it.
            Dispatcher.BeginInvoke(DispatcherPriority.Render, new Action(() => { typeTextBox.Focus(); }));
        }

        // M E T H O D S

        private void LoadLessons() {
            // Builds the course's numeric section, applies the course font to both boxes, then
            // restores the saved position if it belongs to this course.
            try {
                Course course = new Course(_courseItem.Name,
                                           _courseItem.Location,
                                           CourseSectionTypes.Numeric);

                _section = course.NumericSection;
                practiceTextBox.FontFamily = course.CourseFont;
                practiceTextBox.FontSize = course.CourseFontSize;
                typeTextBox.FontFamily = course.CourseFont;
                typeTextBox.FontSize = course.CourseFontSize;
                lessonsComboBx.ItemsSource = _section.Lessons;

                int currentLesson = 0;
                int currentChapter = 0;
                // The saved value has the form name|lesson|chapter. For example, "Basics|2|5" with
                // course Basics restores lesson index 2 and chapter index 5. A value whose first
                // character is the separator is ignored.
                if (!string.IsNullOrEmpty(Settings.Default.NumericCurrent) &&
                    Settings.Default.NumericCurrent.IndexOf("|") > 0) {
                    string[] parts = Settings.Default.NumericCurrent.Split('|');
                    if (parts[0] == _courseItem.Name && parts.Length > 1) {
                        currentLesson = int.Parse(parts[1]);
                        currentChapter = int.Parse(parts[2]);
                    }
                }
                // A saved lesson index outside the list falls back to the first lesson.
                if (currentLesson >= 0 && currentLesson < lessonsComboBx.Items.Count) {
                    lessonsComboBx.SelectedIndex = currentLesson;
                } else {
                    lessonsComboBx.SelectedIndex = 0;
                }
                // LoadLesson resets Index to 0, so the saved chapter is applied after it, and only
                // when it is within the lesson's chapter count.
                LoadLesson();
                if (currentChapter >= 0 && currentChapter < _lesson.Chapters.Count) {
                    _lesson.Index = currentChapter;
                }
                LoadChapter();
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Switching lessons always starts at the first chapter, and the chapter progress bar is
        /// sized to the chapter count.
        /// </summary>
        private void LoadLesson() {
            if (lessonsComboBx.SelectedItem == null) {
                return;
            }
            _lesson = (NumericLesson)lessonsComboBx.SelectedItem;
            _lesson.Index = 0;
            chaptersProgressBar.MaxValue = _lesson.Chapters.Count;
            chaptersProgressBar.Value = 0;
        }

        /// <summary>
        /// reload=true replays the same chapter as a repeat attempt and keeps _tryCount. Otherwise
        /// the count restarts. The chapter bar shows a 1-based position, and the key bar runs from
        /// 0 to the text length.
        /// </summary>
        private void LoadChapter(bool reload = false) {
            practiceTextBox.Text = _lesson.GetChapter();
            lessonIndexTextBox.Text = (_lesson.Index + 1).ToString();
            chaptersProgressBar.Value = _lesson.Index + 1;
            keysProgressBar.MaxValue = practiceTextBox.Text.Length;
            keysProgressBar.Value = 0;
            typeTextBox.Text = string.Empty;
            _typeStart = false;
            _errorCount = 0;
            if (!reload) {
                _tryCount = 0;
            }
            FocusTextBox();
        }

        /// <summary>
        /// Results are recorded only when the lesson reports a positive WPM, so an attempt without
        /// a measurable speed adds nothing to any list. Accuracy and error text come from comparing
        /// the full practice text with the typed text.
        /// </summary>
        private void ShowResults() {
            if (string.IsNullOrEmpty(typeTextBox.Text)) {
                return;
            }
            TimeSpan timeTaken = DateTime.Now - _startTime;
            double wpm = _lesson.GetWPM(typeTextBox.Text, timeTaken);
            if (wpm > 0) {
                wpmMeter.CurrentValue = wpm;
                _wpms.Add(wpm);
                double kpm = _lesson.GetKPM(typeTextBox.Text, timeTaken);
                kpmMeter.CurrentValue = kpm;
                _kpms.Add(kpm);
                timeTakenDigitalControl.Text = timeTaken.ToString(@"hh\:mm\:ss");
                double accu = _lesson.GetAccuracy(practiceTextBox.Text, typeTextBox.Text);
                accuracyMeter.CurrentValue = accu;
                _accus.Add(accu);
                string lessonErrors = _lesson.GetErrors(practiceTextBox.Text, typeTextBox.Text);
                _errors.Add(lessonErrors);
            }
        }

        /// <summary>
        /// A live estimate shown while typing that is not stored. Accuracy here comes from the
        /// error count, not a text comparison. For example, 20 characters typed with 3 errors gives
        /// 100 - 5 × 3 = 85.
        /// </summary>
        private void ShowQuickResults() {
            if (string.IsNullOrEmpty(typeTextBox.Text)) {
                return;
            }
            TimeSpan timeTaken = DateTime.Now - _startTime;
            double wpm = _lesson.GetWPM(typeTextBox.Text, timeTaken);
            if (wpm > 0) {
                wpmMeter.CurrentValue = wpm;
                double kpm = _lesson.GetKPM(typeTextBox.Text, timeTaken);
                kpmMeter.CurrentValue = kpm;
                double accu = 100 - (100.0 / typeTextBox.Text.Length * _errorCount);
                accuracyMeter.CurrentValue = accu;
                timeTakenDigitalControl.Text = timeTaken.ToString(@"hh\:mm\:ss");
            }
        }

        /// <summary>
        /// Selecting one character in the practice box marks the next character to type.
        /// </summary>
        private void SelectLessonChar(int slectionStart) {
            if (string.IsNullOrWhiteSpace(practiceTextBox.Text) ||
                practiceTextBox.Text.Length < slectionStart) {
                return;
            }
            practiceTextBox.Select(slectionStart, 1);
        }

        /// <summary>
        /// The type box's caret position is the index of the next expected practice character.
        /// After a wrong key, when not staying on errors, the backspace key is highlighted instead.
        /// When the text is finished, all highlights are cleared.
        /// </summary>
        public void HighlightKey() {
            SelectLessonChar(typeTextBox.SelectionStart);
            if (practiceTextBox.Text.Length > typeTextBox.SelectionStart) {
                if (_isError && !_stayOnError) {
                    keyBoard.HighlightKey("\\b");
                } else {
                    string text = practiceTextBox.Text.Substring(typeTextBox.SelectionStart, 1);
                    keyBoard.HighlightKey(text);
                }
            } else {
                keyBoard.ClearHighlights();
            }
            _isError = false;
        }

        private void SaveProperties() {
            SaveMetrics();
            // After the last chapter of the last lesson the position is cleared, so the next
            // session starts at lesson 0, chapter 0.
            if (lessonsComboBx.SelectedIndex >= lessonsComboBx.Items.Count - 1 &&
                _lesson.Index >= _lesson.Chapters.Count - 1) {
                Settings.Default.NumericCurrent = string.Empty;
            } else {
                Settings.Default.NumericCurrent = _courseItem.Name + "|" +
                                                lessonsComboBx.SelectedIndex.ToString() + "|" +
                                                _lesson.Index.ToString();
            }
            Settings.Default.Save();
        }

        private void SaveMetrics() {
            // Nothing is saved when no attempt produced results.
            if (_wpms.Count > 0) {
                UserUtils.SaveMetrics(_userItem, _wpms, _kpms, _accus, _retype,
                                      _errors);
            }
        }

        private void AdjustWindowSize() {
            if (this.WindowState == WindowState.Maximized) {
                this.WindowState = WindowState.Normal;
            } else {
                this.WindowState = WindowState.Maximized;
            }
        }

        /// <summary>
        /// A double left click toggles maximize. A single left press drags the window.
        /// </summary>
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e) {
            if (e.ChangedButton == MouseButton.Left) {
                if (e.ClickCount == 2) {
                    AdjustWindowSize();
                } else {
                    this.DragMove();
                }
            }
        }

        private void MaximizeButton_Click(object sender, RoutedEventArgs e) {
            AdjustWindowSize();
        }

        private void MinimizeButton_Click(object sender, RoutedEventArgs e) {
            this.WindowState = WindowState.Minimized;
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e) {
            this.Close();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e) {
            InitializeProperties();
        }

        private void Window_SizeChanged(object sender, SizeChangedEventArgs e) {
            typeTextBox.Focus();
        }

        /// <summary>
        /// Saves metrics and position. Any exception is swallowed so that closing is not
        /// interrupted.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e) {
            try {
                SaveProperties();
                if (this != null) {
                    CommandBindings.Clear();
                    Owner = null;
                }
            } catch {
            }
        }

        /// <summary>
        /// Opens the button's own context menu just below it.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e) {
            ContextMenu contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null) {
                return;
            }
            contextMenu.Placement = PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        /// <summary>
        /// Marked handled after opening so the mouse-up does not go on to other handlers.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e) {
            try {
                MenuButton_Click(sender, e);
                e.Handled = true;
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        private void OptionsButton_Click(object sender, RoutedEventArgs e) {
            try {
                OptionsView view = new OptionsView(PracticeSections.Numeric) {
                    Owner = this
                };
                var result = view.ShowDialog();
                if (result == true) {
                    // Settings are re-read only when the dialog returns true.
                    SetProperties();
                }
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        private void HelpButton_Click(object sender, RoutedEventArgs e) {
            try {
                HelpView.ShowHelp("Numeric Typing");
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        private void ProgressButton_Click(object sender, RoutedEventArgs e) {
            try {
                keyBoard.DrawFingers();
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_GotFocus(object sender, RoutedEventArgs e) {
            try {
                HighlightKey();
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_SelectionChanged(object sender, EventArgs e) {
            try {
                HighlightKey();
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Shortcut keys are consumed here so they are not typed into either box.
        /// </summary>
        private void PracticeTextBox_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e) {
            e.Handled = HandleKeyDown(e.KeyCode);
        }

        private void TypeTextBox_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e) {
            e.Handled = HandleKeyDown(e.KeyCode);
        }

        /// <summary>
        /// Runs before the box handles the character. The character is compared with the practice
        /// character at the caret, and formatting is set at the caret for the character about to be
        /// entered. Keys pressed past the end of the text are not checked or timed.
        /// </summary>
        private void TypeTextBox_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e) {
            try {
                if (practiceTextBox.Text.Length <= typeTextBox.SelectionStart) {
                    return;
                }
                if (!_typeStart) {
                    _startTime = DateTime.Now;
                    _typeStart = true;
                }
                // A backspace that does not match is also counted as an error and pings, but it
                // does not set _isError, so the keyboard keeps highlighting the expected key.
                if (practiceTextBox.Text.Substring(typeTextBox.SelectionStart, 1) != e.KeyChar.ToString()) {
                    if (e.KeyChar != '\b') {
                        _isError = true;
                    }
                    typeTextBox.SelectionColor = Colors.Red;
                    typeTextBox.SelectionFontUnderline = true;
                    _errorCount++;
                    MediaUtils.PlayPing(_errorSound);
                    // Staying on error blocks the wrong character, so the caret stays until the
                    // right key is pressed.
                    if (_stayOnError) {
                        e.Handled = true;
                    }
                } else {
                    typeTextBox.SelectionColor = _typeColor;
                    typeTextBox.SelectionFontUnderline = false;
                    MediaUtils.PlayType(_keySound);
                }
                if (_runTimeMeasures) {
                    ShowQuickResults();
                }
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Completion is checked on key-up, once the character is in the box and the caret has
        /// reached the end of the practice text.
        /// </summary>
        private void TypeTextBox_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e) {
            try {
                keysProgressBar.Value = typeTextBox.Text.Length;
                if (e.KeyCode == System.Windows.Forms.Keys.Back ||
                    e.KeyCode == System.Windows.Forms.Keys.Enter) {
                    _retype++;
                }
                if (practiceTextBox.Text.Length <= typeTextBox.SelectionStart) {
                    if ((_moveNext == "On Return Key" && e.KeyCode != System.Windows.Forms.Keys.Enter) ||
                        (_moveNext == "On Space Key" && e.KeyCode != System.Windows.Forms.Keys.Space)) {
                        return;
                    }
                    ShowResults();
                    _tryCount++;
                    // For example, with a repeat count of 2, the first completion reloads the same
                    // chapter with _tryCount 1, and the second moves to the next chapter and
                    // resets the count.
                    if (_tryCount >= _repeatCount) {
                        _lesson.Next();
                        LoadChapter();
                    } else {
                        LoadChapter(true);
                    }
                }
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Fires when a chapter loads or when editable practice text is changed, so the highlighted
        /// key follows the new text.
        /// </summary>
        private void PracticeTextBox_TextChanged(object sender, EventArgs e) {
            try {
                HighlightKey();
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_TextChanged(object sender, TextChangedEventArgs e) {
        }

        private void TypeTextBox_TextInput(object sender, TextCompositionEventArgs e) {
        }

        private void SelectLessonText(TextPointer textPosition) {
        }

        /// <summary>
        /// Speaks the key's name when finger state changes and speech is on. Events without a key
        /// are ignored.
        /// </summary>
        private void KeyBoard_FingerStateChanged(object sender, FingerStateArgs e) {
            try {
                if (e == null || e.Key == null) {
                    return;
                }
                if (_speak) {
                    MediaUtils.Speak(e.Key.KeyName, true);
                }
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        private void PrevButton_Click(object sender, RoutedEventArgs e) {
            try {
                _lesson.Prev();
                LoadChapter();
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        private void NextButton_Click(object sender, RoutedEventArgs e) {
            try {
                _lesson.Next();
                LoadChapter();
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// The box shows a 1-based chapter number, so an entry of 3 sets Index 2. An out-of-range
        /// number leaves Index unchanged, but the chapter still reloads and clears the attempt.
        /// </summary>
        private void LessonIndexTextBox_PreviewKeyUp(object sender, System.Windows.Input.KeyEventArgs e) {
            try {
                if (e.Key == System.Windows.Input.Key.Enter &&
                    !string.IsNullOrEmpty(lessonIndexTextBox.Text)) {
                    int currentChapterIndex = int.Parse(lessonIndexTextBox.Text);
                    if (currentChapterIndex > 0 &&
                        currentChapterIndex <= _lesson.Chapters.Count) {
                        _lesson.Index = currentChapterIndex - 1;
                    }
                    LoadChapter();
                }
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Text that does not parse as an integer, such as a letter or a sign, is rejected, so only
        /// digits reach the box.
        /// </summary>
        private void LessonIndexTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e) {
            try {
                if (!int.TryParse(e.Text, out _)) {
                    e.Handled = true;
                }
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// A new lesson starts at its first chapter with a fresh attempt.
        /// </summary>
        private void LessonsComboBx_SelectionChanged(object sender, SelectionChangedEventArgs e) {
            try {
                LoadLesson();
                LoadChapter();
            } catch (Exception ex) {
                MessageView.Show(this, ex);
            }
        }
    }
}
