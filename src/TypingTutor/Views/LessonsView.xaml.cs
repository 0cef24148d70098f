/*
 * Runs a lesson session for one course. It loads the course's lesson list into a combo box, shows
 * each lesson's RTF text and practice text, and checks each typed character against the practice
 * text. It highlights the next key on an on-screen keyboard and speaks lesson text or finger
 * instructions. Setup waits until Window_Loaded, and the saved position is restored in
 * Window_ContentRendered. Any change to the combo box selection, whether from restore, Prev/Next,
 * shortcuts, the index box or finishing a lesson, reloads through LoadLesson. Typing flows KeyDown
 * → KeyPress → SelectionChanged/HighlightKey → KeyUp, and closing saves the current lesson index.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Speech.Synthesis;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using TypingTutor.Controls;
using TypingTutor.Models;
using TypingTutor.Properties;
using TypingTutor.Utils;
using TextKey = System.Windows.Input.KeyEventArgs;
using DesignKey = System.Windows.Forms.KeyEventArgs;

namespace TypingTutor.Views
{
    public partial class LessonsView : Window
    {
        /// <summary>
        /// Set only by the constructor and read during setup and saving; the section and selected
        /// lesson come from LoadLessons and LoadLesson.
        /// </summary>
        private UserItem _userItem;
        private CourseItem _courseItem;
        private KeyboardItem _keyboard;
        private BasicSection _section;
        private BasicLesson _selectedLesson;

        /// <summary>
        /// When set, a typing error with stay-on-error off makes HighlightKey light the backspace
        /// key instead of the next practice character.
        /// </summary>
        private bool _backKey;

        // Settings
        private bool _keySound = true;
        /// <summary>
        /// These defaults only hold until SetProperties copies the saved settings over them.
        /// </summary>
        private bool _errorSound = true;
        private bool _speak = true;
        private bool _instruct = true;
        private Color _typeColor = Colors.Black;
        /// <summary>
        /// Matched against the literal strings "On Return Key" and "On Space Key" in
        /// TypeTextBox_KeyUp; any other value moves on as soon as the practice text is fully typed.
        /// </summary>
        private string _moveNext = "On Complete";

        /// <summary>
        /// When both auto flags are on, SpeakLessonAsync uses the speaker window (video) and
        /// ignores audio.
        /// </summary>
        private bool _autoAudio;
        private bool _autoVideo;
        /// <summary>
        /// Set by TypeTextBox_KeyPress on a wrong character other than backspace; cleared on every
        /// KeyDown and on each lesson load, so it reflects only the latest keystroke.
        /// </summary>
        private bool _isError;
        private bool _stayOnError;
        /// <summary>
        /// Either flag makes HighlightKey return at once, so no highlighting runs during restore or
        /// teardown.
        /// </summary>
        private bool _isClosing;
        /// <summary>
        /// True only for the span of SetCurrentLesson inside Window_ContentRendered.
        /// </summary>
        private bool _isLoading;

        private List<double> _wpms = new List<double>();
        private List<double> _kpms = new List<double>();
        private List<double> _accus = new List<double>();
        private List<string> _errors = new List<string>();

        /// <summary>
        /// Keyed by finger enum names as produced by ToString(). Each value is a sentence in which
        /// the word "Key" is later replaced by the real key name.
        /// </summary>
        private Dictionary<string, string> _fingerPressDict = new Dictionary<string, string>();

        // Speaker View
        private SpeakerView _speakerView;
        /// <summary>
        /// When true, speech progress events move the caret through the lesson text to follow the
        /// voice.
        /// </summary>
        private bool _selectSpeachText;

        /// <summary>
        /// Lets HandleKeyDown match raw key presses from the Windows Forms–style text boxes against
        /// the same gestures the command bindings use.
        /// </summary>
        private Dictionary<KeyGesture, RoutedCommand> _keyCommands = new Dictionary<KeyGesture, RoutedCommand>();

        private SpeechUtils _speechUtils;

        /// <summary>
        /// Only stores the items; all control setup waits for Window_Loaded, when the template
        /// parts exist.
        /// </summary>
        public LessonsView(UserItem user, CourseItem course, KeyboardItem keyboard)
        {
            InitializeComponent();

            _userItem = user;
            _courseItem = course;
            _keyboard = keyboard;
        }

        /// <summary>
        /// SetSpeech must run before SetFingerText, which reads the speech helper's language.
        /// LoadLessons runs last, after every handler is attached.
        /// </summary>
        private void InitializeProperties()
        {
            this.courseTextBlock.Text = _courseItem.Name;
            this.keyboardTextBlock.Text = _keyboard.Name;

            LoadLogo();
            SetTypeForeColor();
            SetSpeech();
            SetFingerText();

            keyBoard.Load(_keyboard.Location);

            SetProperties();

            InitializeShortcutKeys();

            // The typing and practice boxes raise Windows Forms–style key events, so these
            // handlers take Forms event args and route shortcuts by hand through HandleKeyDown.
            typeTextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(TypeTextBox_KeyDown);
            typeTextBox.KeyUp += new System.Windows.Forms.KeyEventHandler(TypeTextBox_KeyUp);
            practiceTextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(PracticeTextBox_KeyDown);
            typeTextBox.KeyPress += TypeTextBox_KeyPress;
            typeTextBox.SelectionChanged += TypeTextBox_SelectionChanged;
            typeTextBox.GotFocus += TypeTextBox_GotFocus;
            typeTextBox.IsVisibleChanged += TypeTextBox_IsVisibleChanged;
            practiceTextBox.TextChanged += PracticeTextBox_TextChanged;

            LoadLessons();
        }

        /// <summary>
        /// Clearing both collections first keeps a repeated call from stacking bindings; a gesture
        /// already in _keyCommands would make Dictionary.Add throw.
        /// </summary>
        private void InitializeShortcutKeys()
        {
            CommandBindings.Clear();
            _keyCommands.Clear();

            AddShorcut("Help", HelpButton, HelpButton_Click);
            AddShorcut("Options", OptionsButton, OptionsButton_Click);
            AddShorcut("Previous", prevButton, PrevButton_Click);
            AddShorcut("Next", nextButton, NextButton_Click);
        }

        /// <summary>
        /// Looks up the gesture configured for the named shortcut; a null result means none is
        /// configured, and nothing is registered. The same command is bound on the window and on
        /// practiceTextBox, so it fires from either, and CanExecute follows the button's IsEnabled.
        /// The gesture's display text is appended to the button tooltip. Errors surface as a toast
        /// rather than stopping setup.
        /// </summary>
        private void AddShorcut(string shortcut, Control control, ExecutedRoutedEventHandler executed)
        {
            try
            {
                KeyGesture keyGesture = ShortcutUtils.GetGesture(shortcut);
                if (keyGesture != null)
                {
                    RoutedCommand keyCommand = new RoutedCommand();
                    keyCommand.InputGestures.Add(keyGesture);
                    CommandBindings.Add(new CommandBinding(keyCommand, executed, (sender, context) =>
                    {
                        context.CanExecute = control.IsEnabled;
                    }));
                    
                    _keyCommands.Add(keyGesture, keyCommand);
                    practiceTextBox.CommandBindings.Add(new CommandBinding(keyCommand, executed, (sender, context) =>
                    {
                        context.CanExecute = control.IsEnabled;
                    }));

                    control.ToolTip = control.ToolTip?.ToString() + " " + keyGesture.GetDisplayStringForCulture(CultureInfo.CurrentCulture);
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }


        /// <summary>
        /// Converts a Forms key code to a WPF Key through its virtual-key value, so Forms key
        /// events can reach the WPF gesture table.
        /// </summary>
        private bool HandleKeyDown(System.Windows.Forms.Keys winKey)
        {
            try
            {
                var key = System.Windows.Input.KeyInterop.KeyFromVirtualKey((int)winKey);
                return HandleKeyDown(key);
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
                return false;
            }
        }

        /// <summary>
        /// Scans the registered gestures linearly. A match needs the same key and exactly the
        /// modifiers held now, so Ctrl+Shift+N does not match a Ctrl+N gesture. On a match the
        /// command runs against this window, and true is returned so the caller marks the key
        /// handled and it never reaches the text.
        /// </summary>
        private bool HandleKeyDown(System.Windows.Input.Key key)
        {
            try
            {
                foreach (var gesture in _keyCommands.Keys)
                {
                    if (gesture.Key == key && gesture.Modifiers == Keyboard.Modifiers)
                    {
                        _keyCommands[gesture].Execute(0, this);
                        return true;
                    }
                }

                return false;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
                return false;
            }
        }

        /// <summary>
        /// Called during setup and again after the options dialog is accepted, so every lesson
        /// setting and keyboard display option is re-read in one place. An unparsable finger
        /// preview type falls back to Default.
        /// </summary>
        private void SetProperties()
        {
            _keySound = Settings.Default.LessonTypeSound;
            _errorSound = Settings.Default.LessonErrorSound;
            _speak = Settings.Default.LessonSpeech;

            _instruct = Settings.Default.LessonTypeInstruct;
            _moveNext = Settings.Default.LessonMoveNext;
            _stayOnError = Settings.Default.LessonErrorStay;
            _backKey =  Settings.Default.LessonBackKey;
            _autoAudio = Settings.Default.LessonAudio;
            _autoVideo = Settings.Default.LessonVideo;

            keyBoard.FingersPreviewType = AppUtils.ParseEnum<KeyboardControl.FingerPreviewTypes>(Settings.Default.LessonFingerPreviewType, KeyboardControl.FingerPreviewTypes.Default);
            keyBoard.KeyHighlight = Settings.Default.LessonKeyPreview;
            keyBoard.ShowKeyColors = Settings.Default.LessonKeyboardColors;
            keyBoard.ShowFingerLineColors = Settings.Default.LessonKeyboardFingerLines;

            practiceTextBox.ReadOnly = !Settings.Default.LessonTextEditable;
        }

        /// <summary>
        /// Speech progress from the synthesizer and from the speaker window share one handler, so
        /// caret tracking works for both.
        /// </summary>
        private void SetSpeech()
        {
            _speechUtils = new SpeechUtils();
            _speechUtils.SpeakProgress += SpeakerView_SpeakProgress;
        }

        /// <summary>
        /// Does nothing until the window is loaded. The work is queued at Background priority so it
        /// runs after the current lesson's text has been loaded and laid out. GetLessonText is read
        /// when the queued action runs, not when it is queued.
        /// </summary>
        private void SpeakLessonAsync()
        {
            if (IsLoaded)
            {
                if (_autoVideo)
                {
                    Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, new Action(() =>
                    {
                        SpeakVirtual(GetLessonText(), true);
                    }));
                }
                else if (_autoAudio)
                {
                    Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, new Action(() =>
                    {
                        this.Speak(GetLessonText(), true);
                    }));
                }
            }
        }

        /// <summary>
        /// _selectSpeachText is updated before the blank-text check, so even an empty call changes
        /// whether progress moves the caret. If the speaker window is open, speech is routed there
        /// instead of the plain synthesizer.
        /// </summary>
        public void Speak(string text, bool selectText = false)
        {
            if (!IsLoaded)
            {
                return;
            }

            _selectSpeachText = selectText;

            if (string.IsNullOrWhiteSpace(text))
            {
                return;
            }

            this.StopSpeak();

            if (this._speakerView != null && this._speakerView.IsLoaded)
            {
                this.SpeakVirtual(text, selectText);
                return;
            }

            _speechUtils.Speak(text);
        }

        /// <summary>
        /// Stops both outputs, so callers need not know which one is active.
        /// </summary>
        public void StopSpeak()
        {
            if (_speechUtils != null)
            {
                _speechUtils.Stop();
            }

            this.StopSpeakVirtual();
        }

        /// <summary>
        /// A missing or closed speaker window is recreated at this window's top-left corner, given
        /// the text and shown, and the method returns without calling Speak. An open window just
        /// gets the new text and is told to speak.
        /// </summary>
        private void SpeakVirtual(string text, bool selectText = false)
        {
            _selectSpeachText = selectText;

            StopSpeak();

            if (this._speakerView == null || !this._speakerView.IsLoaded)
            {
                this._speakerView = new SpeakerView(this);
                this._speakerView.SpeakProgress += SpeakerView_SpeakProgress;

                this._speakerView.Top = this.Top;
                this._speakerView.Left = this.Left;

                this._speakerView.SpeakerText = text;
                this._speakerView.Show();
                return;
            }

            this._speakerView.SpeakerText = text;
            this._speakerView.Speak();
        }

        private void StopSpeakVirtual()
        {
            if (this._speakerView != null)
            {
                this._speakerView.StopSpeak();
            }
        }

        /// <summary>
        /// If the voice language differs from the app language, a toast warns the user and fixed
        /// English templates are used instead of localized ones, so the spoken sentence matches the
        /// voice. Every template keeps the word "Key" for GetFingerPressString to replace.
        /// </summary>
        private void SetFingerText()
        {
            _fingerPressDict.Clear();
            if (_speechUtils.Language != LanguageUtils.AppLanguage)
            {
                var strAppSpeechLanguagesDiffrent =AppUtils.GetLocalString("StrAppSpeechLanguagesDiffrent", "Application and voice languages are different");
                var strSelectCorrectVoice = AppUtils.GetLocalString("StrSelectCorrectVoice", "Select correct voice from options for audio");
                Toast.Show( strAppSpeechLanguagesDiffrent + Environment.NewLine + " " + strSelectCorrectVoice,false);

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
        /// If the resource is missing, the default black stays as the color for correctly typed
        /// text.
        /// </summary>
        private void SetTypeForeColor()
        {
            var color = this.TryFindResource("TypeForeColor");
            if (color != null)
            {
                _typeColor = (Color)color;
            }
        }

        /// <summary>
        /// Logo text is replaced only when a non-blank value is saved. The image is loaded from the
        /// app data folder unless DeleteLogo is set. Any failure is swallowed so a bad logo never
        /// blocks the window.
        /// </summary>
        private void LoadLogo()
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(Settings.Default.LogoText))
                {
                    this.logoTextBlock.Text = Settings.Default.LogoText;
                }

                var imagePath = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");
                if (File.Exists(imagePath) && !Settings.Default.DeleteLogo)
                {
                    BitmapImage image = new BitmapImage(new Uri(imagePath));
                    this.logoImage.Source = image;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Both text boxes get the course font and size so practice and typed characters line up.
        /// Setting ItemsSource does not pick a lesson; SetCurrentLesson does that later.
        /// </summary>
        private void LoadLessons()
        {
            Course curse = new Course(_courseItem.Name, _courseItem.Location, CourseSectionTypes.Lesson);
            
            _section = curse.LessonsSection;
            this.practiceTextBox.FontFamily = curse.CourseFont;
            this.practiceTextBox.FontSize = curse.CourseFontSize;
            this.typeTextBox.FontFamily = curse.CourseFont;
            this.typeTextBox.FontSize = curse.CourseFontSize;
            lessonsComboBx.ItemsSource = _section.Lessons;
            chaptersProgressBar.MaxValue = _section.Lessons.Count;
            chaptersProgressBar.Value = 0;
        }

        /// <summary>
        /// The saved value has the form "course|index|0" as written by SaveProperties, and IndexOf
        /// &gt; 0 also rejects a value starting with the bar. For example, "Basics|4|0" in course
        /// "Basics" with ten lessons selects index 4, the fifth lesson. An out-of-range index falls
        /// back to 0. A saved value from another course is cleared and also starts at 0. Each
        /// SelectedIndex assignment triggers LoadLesson through the combo box handler.
        /// </summary>
        private void SetCurrentLesson()
        {
            if (!string.IsNullOrEmpty(Settings.Default.LessonCurrent) && Settings.Default.LessonCurrent.IndexOf("|") > 0 && lessonsComboBx.Items != null && lessonsComboBx.Items.Count > 0)
            {
                string[] args = Settings.Default.LessonCurrent.Split('|');
                if (args[0] == _courseItem.Name && args.Length != 0)
                {
                    int lesson = int.Parse(args[1]);
                    if (lesson >= 0 && lesson < lessonsComboBx.Items.Count)
                    {
                        lessonsComboBx.SelectedIndex = lesson;
                    }
                    else
                    {
                        lessonsComboBx.SelectedIndex = 0;
                    }
                }
                else
                {
                    lessonsComboBx.SelectedIndex = 0;
                    Settings.Default.LessonCurrent = "";
                }
            }
            else if (lessonsComboBx.Items != null && lessonsComboBx.Items.Count > 0)
            {
                lessonsComboBx.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Resets the error state and syncs the index box and chapter bar, both 1-based, before
        /// switching lessons.
        /// </summary>
        private void LoadLesson()
        {
            if (lessonsComboBx.SelectedItem == null)
            {
                return;
            }

            StopSpeak();

            _isError = false;

            lessonIndexTextBox.Text = (lessonsComboBx.SelectedIndex + 1).ToString();
            chaptersProgressBar.Value = lessonsComboBx.SelectedIndex + 1;
            this._selectedLesson = (BasicLesson)lessonsComboBx.SelectedItem;

            // Set Lesson Text Rtf
            this.lessonTextBox.IsReadOnly = false;
            this.lessonTextBox.SelectAll();
            using (var mem = new MemoryStream(Encoding.Default.GetBytes(_selectedLesson.LessonText)))
            {
                this.lessonTextBox.Selection.Load(mem, DataFormats.Rtf);
            }
            this.Select(0, 0);
            this.lessonTextBox.IsReadOnly = true;

            // Set Practice Text
            this.practiceTextBox.Text = string.Empty;
            this.typeTextBox.Text = string.Empty;


            // Practice text is empty
            if ( string.IsNullOrWhiteSpace(_selectedLesson.PracticeText))
            {
                this.keyboardGridRow.Height = GridLength.Auto;
                this.typingGrid.Visibility = Visibility.Collapsed;
                this.keysProgressBar.MaxValue = 0;
                this.keysProgressBar.Value = 0;
            }
            else
            {
                this.typingGrid.Visibility = Visibility.Visible;
                this.practiceTextBox.Text = _selectedLesson.PracticeText;

                this.keysProgressBar.MaxValue = this.practiceTextBox.Text.Length;
                this.keysProgressBar.Value = 0;

                FocusTextBox();
            }

            SpeakLessonAsync();
        }

        /// <summary>
        /// Plain text of the whole lesson document; speech uses it, and progress positions from
        /// speech are fed back into Select.
        /// </summary>
        private string GetLessonText()
        {
            return new TextRange(this.lessonTextBox.Document.ContentStart, this.lessonTextBox.Document.ContentEnd).Text;
        }

        /// <summary>
        /// The index is saved only when the lesson is not the last one. Finishing the last lesson,
        /// e.g. index 9 of 10, clears the saved lesson and points the app's selected section to
        /// "Practice".
        /// </summary>
        private void SaveProperties()
        {
            if (lessonsComboBx.SelectedIndex < lessonsComboBx.Items.Count - 1)
            {
                Settings.Default.LessonCurrent = _courseItem.Name + "|" + lessonsComboBx.SelectedIndex.ToString() + "|0";
            } else
            {
                Settings.Default.LessonCurrent = string.Empty;
                Settings.Default.SelectedSection = "Practice";
            }

            Settings.Default.Save();
        }

        /// <summary>
        /// Selection is skipped when the requested span runs past the document text. The lesson box
        /// takes focus only while the typing box is hidden, so caret tracking never steals focus
        /// from typing. Failures are ignored because this runs on every speech progress event.
        /// </summary>
        private void Select(int index, int length)
        {
            try
            {
                var range = new TextRange(this.lessonTextBox.Document.ContentStart, this.lessonTextBox.Document.ContentEnd);
                if (range.Text.Length >= index + length)
                {
                    var tr1 = range.Start.GetPositionAtOffset(index, LogicalDirection.Forward);
                    var tr2 = range.Start.GetPositionAtOffset(index + length, LogicalDirection.Backward);

                    if (!this.typeTextBox.IsVisible)
                    {
                        this.lessonTextBox.Focus();
                    }
                    this.lessonTextBox.Selection.Select(tr1, tr2);
                    this.lessonTextBox.BringIntoView();
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// The keyboard follows the caret in typeTextBox. With practice "abc" and the caret at 1,
        /// "b" is highlighted. After an error with back-key guidance and stay-on-error off, the
        /// literal string "\\b" is sent so the backspace key lights instead. Once the caret reaches
        /// the end, all highlights are cleared.
        /// </summary>
        public void HighlightKey()
        {
            if (_isClosing || _isLoading)
            {
                return;
            }

            SelectLessonChar(this.typeTextBox.SelectionStart);
            if (this.practiceTextBox.Text.Length > this.typeTextBox.SelectionStart)
            {
                if (_isError && _backKey && !_stayOnError)
                {
                    this.keyBoard.HighlightKey("\\b");
                    return;
                }
                string text = this.practiceTextBox.Text.Substring(this.typeTextBox.SelectionStart, 1);
                keyBoard.HighlightKey(text);
            }
            else
            {
                keyBoard.ClearHighlights();
            }
        }

        /// <summary>
        /// Focus is deferred to Background priority so it is applied after the box becomes visible
        /// and is laid out.
        /// </summary>
        private void FocusTextBox()
        {
            if (this.typeTextBox.Visibility == Visibility.Visible && !typeTextBox.IsFocused)
            {
                Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, new Action(() =>
                {
                    this.typeTextBox.Focus();
                }));
            }
        }

        /// <summary>
        /// Builds the spoken instruction as optional second modifier, then modifier, then key, each
        /// from its finger template with "Key" replaced by the key name. For example, a left-pinky
        /// modifier named Shift and a right-middle key named K give "Press Shift with left pinky
        /// finger Press K with right middle  finger". Modifier fingers use the indexer, but the
        /// main key uses TryGetValue, so an unmapped main-key finger just adds nothing.
        /// </summary>
        public string GetFingerPressString(FingerStateArgs e)
        {
            string text = "";
            if (e.ModifierKey != null && e.ModifierKey.Finger != Fingers.None)
            {
                if (e.Modifier2Key != null && e.Modifier2Key.Finger != Fingers.None)
                {
                    text = _fingerPressDict[e.Modifier2Key.Finger.ToString()].Replace("Key", e.Modifier2Key.KeyName) + " and ";
                }
                text += (_fingerPressDict[e.ModifierKey.Finger.ToString()].Replace("Key", e.ModifierKey.KeyName) + " ");
            }
            if (_fingerPressDict.TryGetValue(e.Key.Finger.ToString(), out string keyPress))
            {
                text += keyPress.Replace("Key", e.Key.KeyName);
            }
            return text;
        }

        /// <summary>
        /// Turns a character into a spoken name. A lone space is checked before trimming. Other
        /// symbols are compared after trimming, so " , " still reads as "Comma". Both the backspace
        /// control character and the two-character "\\b" that HighlightKey uses map to "Back".
        /// Anything unmatched is returned unchanged.
        /// </summary>
        private string GetSpeakChar(string chr)
        {
            string name = chr;

            if (chr == " ")
            {
                name = "Space";
            }
            else if (chr.Trim() == ",")
            {
                name = "Comma";
            }
            else if (chr.Trim() == ".")
            {
                name = "Full stop";
            }
            else if (chr.Trim() == ";")
            {
                name = "Semicolon";
            }
            else if (chr.Trim() == ":")
            {
                name = "Colon";
            }
            else if (chr.Trim() == "|")
            {
                name = "Pipe";
            }
            else if (chr.Trim() == "\"")
            {
                name = "Double quotes";
            }
            else if (chr.Trim() == "'")
            {
                name = "Single quotes";
            }
            else if (chr.Trim() == "(")
            {
                name = "Open bracket";
            }
            else if (chr.Trim() == ")")
            {
                name = "Close bracket";
            }
            else if (chr.Trim() == "[")
            {
                name = "Open squere bracket";
            }
            else if (chr.Trim() == "]")
            {
                name = "Close squere bracket";
            }
            else if (chr.Trim() == "{")
            {
                name = "Open curly bracket";
            }
            else if (chr.Trim() == "}")
            {
                name = "Close curly bracket";
            }
            else if (chr.Trim() == "\b")
            {
                name = "Back";
            }
            else if (chr.Trim() == "\\b")
            {
                name = "Back";
            }
            else if (chr.Trim() == "\n")
            {
                name = "Return";
            }

            return name;
        }

        #region  Window Events

        /// <summary>
        /// Toggles between maximized and normal, shared by the title-bar double-click and the
        /// maximize button.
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
        /// Left double-click toggles the size; a single left press drags the borderless window.
        /// </summary>
        private void TitleBar_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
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
        /// All setup is deferred to this point, after the named controls exist.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }

        /// <summary>
        /// _isLoading keeps HighlightKey quiet while SetCurrentLesson triggers the first lesson
        /// load.
        /// </summary>
        private void Window_ContentRendered(object sender, EventArgs e)
        {
            _isLoading = true;
            SetCurrentLesson();
            _isLoading = false;
        }

        private void Window_SizeChanged(object sender, System.Windows.SizeChangedEventArgs e)
        {
        }

        /// <summary>
        /// _isClosing is raised first so handlers fired during teardown skip highlighting. Position
        /// is saved before speech stops. Bindings and owner are released, and any exception is
        /// swallowed so the window always closes.
        /// </summary>
        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                _isClosing = true;

                SaveProperties();

                StopSpeak(); 

                if (this != null)
                {
                    this.CommandBindings.Clear();
                    this.Owner = null;
                }
            } catch
            {

            }
        }

        /// <summary>
        /// Opens the button's own context menu just below it; a button without one does nothing.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            var contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null)
            {
                return;
            }

            contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        /// <summary>
        /// Marking the event handled stops the mouse-up from reaching other handlers after the menu
        /// has opened.
        /// </summary>
        private void MenuButton_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        #endregion Window Events

        #region KeyBord

        /// <summary>
        /// Finger instructions win over plain key names. With both settings off, nothing is spoken.
        /// </summary>
        private void KeyBoard_FingerStateChanged(object sender, FingerStateArgs e)
        {
            if (e == null || e.Key == null)
            {
                return;
            }

            if (_instruct)
            {
                Speak(GetFingerPressString(e));
            }
            else if (_speak)
            {
                Speak(e.Key.KeyName);
            }
        }

        #endregion KeyBord

        /// <summary>
        /// Settings are re-read only when the dialog returns true; cancelling leaves the current
        /// session unchanged.
        /// </summary>
        private void OptionsButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                OptionsView options = new OptionsView(1);
                options.Owner = this;
                var ret = 
                    options.ShowDialog();

                if (ret == true)
                {
                    this.SetProperties();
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
                HelpView.ShowHelp("Typing Lessons");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #region Text Change

        /// <summary>
        /// Marks the practice character at the typing position. A position equal to the text length
        /// is still passed through, and blank practice text is skipped.
        /// </summary>
        private void SelectLessonChar(int slectionStart)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(this.practiceTextBox.Text) || this.practiceTextBox.Text.Length < slectionStart)
                {
                    return;
                }

                practiceTextBox.Select(slectionStart, 1);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_GotFocus(object sender, System.Windows.RoutedEventArgs e)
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

        private void TypeTextBox_SelectionChanged(object sender, System.EventArgs e)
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
        /// The practice box only reacts to shortcut keys here; matched keys are swallowed.
        /// </summary>
        private void PracticeTextBox_KeyDown(object sender, DesignKey e)
        {
            e.Handled = HandleKeyDown(e.KeyCode);
        }

        /// <summary>
        /// Clearing _isError here, before KeyPress runs, means each keystroke is judged on its own.
        /// </summary>
        private void TypeTextBox_KeyDown(object sender, DesignKey e)
        {
            try
            {
                this._isError = false;
               e.Handled = HandleKeyDown(e.KeyCode);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Compares the typed character with the practice character at the caret. For practice
        /// "cat", typing "o" at position 1 mismatches "a", so the text is formatted red and
        /// underlined and the error ping plays. Backspace (char 8) also mismatches but does not set
        /// _isError. With stay-on-error on, the wrong character is swallowed so the caret does not
        /// advance. A match restores the normal color and plays the key sound. At or past the end
        /// of the practice text nothing is checked.
        /// </summary>
        private void TypeTextBox_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            try
            {
                if (this.practiceTextBox.Text.Length <= this.typeTextBox.SelectionStart)
                {
                    return;
                }
                if (this.practiceTextBox.Text.Substring(this.typeTextBox.SelectionStart, 1) != e.KeyChar.ToString())
                {
                    if (e.KeyChar != 8)
                    {
                        this._isError = true;
                    }
                    this.typeTextBox.SelectionColor = Colors.Red;
                    this.typeTextBox.SelectionFontUnderline = true;
                    MediaUtils.PlayPing(_errorSound);

                    if (_stayOnError)
                    {
                        e.Handled = true;
                    }
                }
                else
                {
                    this.typeTextBox.SelectionColor = this._typeColor;
                    this.typeTextBox.SelectionFontUnderline = false;
                    MediaUtils.PlayType(_keySound);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Progress tracks the typed length. Once the caret reaches the end of the practice text,
        /// the lesson advances, but only on Return or Space when those modes are set. For example,
        /// in "On Space Key" mode a finished line ignores Return and moves on with Space. The last
        /// lesson never advances.
        /// </summary>
        private void TypeTextBox_KeyUp(object sender, DesignKey e)
        {
            try
            {
                this.keysProgressBar.Value = this.typeTextBox.Text.Length;

                if (this.practiceTextBox.Text.Length <= this.typeTextBox.SelectionStart)
                {
                    if (_moveNext == "On Return Key" && e.KeyCode != System.Windows.Forms.Keys.Return)
                        return;

                    if (_moveNext == "On Space Key" && e.KeyCode != System.Windows.Forms.Keys.Space)
                        return;

                    if (this.lessonsComboBx.SelectedIndex < lessonsComboBx.Items.Count - 1)
                    {
                        lessonsComboBx.SelectedIndex = lessonsComboBx.SelectedIndex + 1;
                    }

                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Reclaims focus whenever the typing box becomes visible, e.g. when moving from a
        /// reading-only lesson to one with practice text.
        /// </summary>
        private void TypeTextBox_IsVisibleChanged(object sender, System.Windows.DependencyPropertyChangedEventArgs e)
        {
            try
            {
                if (typeTextBox.Visibility == Visibility.Visible)
                {
                    FocusTextBox();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Refreshes the highlight when LoadLesson fills in new practice text.
        /// </summary>
        private void PracticeTextBox_TextChanged(object sender, System.EventArgs e)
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

        #endregion

        #region ComboBox Events

        /// <summary>
        /// Every selection change, from any source, reloads the lesson through here.
        /// </summary>
        private void PracticeComboBx_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            try
            {
                LoadLesson();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #endregion

        #region Bottom Buttons

        /// <summary>
        /// Stops at the first lesson; the index is never set below 0.
        /// </summary>
        private void PrevButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                if (this.lessonsComboBx.SelectedIndex > 0)
                {
                    lessonsComboBx.SelectedIndex = lessonsComboBx.SelectedIndex - 1;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Stops at the last lesson; the index never passes Count - 1.
        /// </summary>
        private void NextButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                if (this.lessonsComboBx.SelectedIndex < lessonsComboBx.Items.Count - 1)
                {
                    lessonsComboBx.SelectedIndex = lessonsComboBx.SelectedIndex + 1;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }


        /// <summary>
        /// Lets the shortcut gestures work while the index box has focus.
        /// </summary>
        private void LessonIndexTextBox_PreviewKeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
            e.Handled = HandleKeyDown(e.Key);
        }

        /// <summary>
        /// The box is 1-based. Entering 3 and pressing Enter selects index 2, and numbers outside
        /// 1..Count are ignored.
        /// </summary>
        private void LessonIndexTextBox_PreviewKeyUp(object sender, System.Windows.Input.KeyEventArgs e)
        {
            try
            {
                if (e.Key == System.Windows.Input.Key.Enter && !string.IsNullOrEmpty(lessonIndexTextBox.Text))
                {
                    var lessonNo = int.Parse(lessonIndexTextBox.Text);
                    if (lessonNo > 0 && lessonNo <= lessonsComboBx.Items.Count)
                    {
                        lessonsComboBx.SelectedIndex = int.Parse(lessonIndexTextBox.Text) - 1;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Rejects any typed chunk that is not a whole integer, so letters never reach the box.
        /// </summary>
        private void LessonIndexTextBox_PreviewTextInput(object sender, System.Windows.Input.TextCompositionEventArgs e)
        {
            try
            {
                if (!int.TryParse(e.Text, out int lessonNo))
                {
                    e.Handled = true;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #endregion


        #region Speech

        /// <summary>
        /// Progress positions are character offsets into the spoken lesson text. The caret follows
        /// them only when the speech was started with selection on.
        /// </summary>
        private void SpeakerView_SpeakProgress(object sender, System.Speech.Synthesis.SpeakProgressEventArgs e)
        {
            try
            {
                if (_selectSpeachText)
                {
                    Select(e.CharacterPosition, 0);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Speaks the whole lesson with caret tracking, using the speaker window if it is already
        /// open.
        /// </summary>
        private void SoundButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Speak(GetLessonText(), true);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }


        /// <summary>
        /// Always goes through the speaker window, opening it if needed.
        /// </summary>
        private void VideoButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                this.SpeakVirtual(GetLessonText(), true);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void StopButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                StopSpeak();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        // Prevent Cut, Copy nad Paste
        private void LessonTextBox_PreviewExecuted(object sender, System.Windows.Input.ExecutedRoutedEventArgs e)
        {
            try
            {
                // Handling the command in the preview phase stops it before the rich text box runs
                // it; other commands pass through.
                if (e.Command == System.Windows.Input.ApplicationCommands.Copy || e.Command == System.Windows.Input.ApplicationCommands.Cut || e.Command == System.Windows.Input.ApplicationCommands.Paste)
                {
                    e.Handled = true;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #endregion

    }
}
