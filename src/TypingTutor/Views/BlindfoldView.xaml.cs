/*
 * Runs a blindfold typing drill: a course's test lessons are loaded, one chapter at a time is
 * shown in practiceTextBox, and each character typed in typeTextBox is checked against it, with
 * coloring, sounds, error counts and timing. Spoken guidance comes from a SpeechUtils instance and
 * depends on the instruction setting: it speaks either the finger and key that the on-screen
 * keyboard reports, or the letter, word or sentence around the caret. Optional speech recognition
 * maps spoken phrases to the same answers or to the next chapter. Window_Loaded runs
 * InitializeProperties, whose order matters because later steps read speech and settings state set
 * by earlier ones. Handlers share _lesson, _fingerStateArgs, the timing flags and _isError, and
 * closing saves metrics and a resume point to Settings.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;
using System.Windows.Shapes;
using TypingTutor.Controls;
using TypingTutor.Models;
using TypingTutor.Properties;
using TypingTutor.Utils;
using KeyEventArgs = System.Windows.Forms.KeyEventArgs;
using KeyPressEventArgs = System.Windows.Forms.KeyPressEventArgs;
using MessageBox = System.Windows.MessageBox;
using Path = System.IO.Path;
using TypingTutor.Views;
using System.Linq;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for BlindfoldView.xaml
    /// </summary>
    public partial class BlindfoldView : Window
    {
        #region Members

        /// <summary>
        /// Constructor arguments: the course supplies the lessons, the keyboard's Location is
        /// loaded into the keyBoard control, and the user receives the metrics saved on close.
        /// </summary>
        private UserItem _userItem;
        private CourseItem _courseItem;
        private KeyboardItem _keyboard;
        /// <summary>
        /// _section is the course's tests section whose Lessons fill the combo box; _lesson is the
        /// selected TestLesson, and its Index is the zero-based current chapter.
        /// </summary>
        private TestsSection _section;
        private TestLesson _lesson;

        /// <summary>
        /// _startTime is taken on the first checked key press of a chapter, when _typeStart turns
        /// true. LoadChapter, OpenText and InputText reset _typeStart so that the next press
        /// restarts timing.
        /// </summary>
        private DateTime _startTime;
        private bool _typeStart;
        /// <summary>
        /// Set by TypeTextBox_KeyPress on a mismatch other than key char 8, and cleared on every
        /// KeyDown, so it describes only the most recent key; HighlightKey reads it.
        /// </summary>
        private bool _isError;

        /// <summary>
        /// Defaults until SetProperties reads the blindfold settings; _typeColor is replaced by the
        /// TypeForeColor resource when one exists.
        /// </summary>
        private bool _keySound = true;
        private bool _errorSound = true;
        private Color _typeColor = Colors.Black;

        /// <summary>
        /// When _stayOnError is set, a mismatched key press is marked handled. _errorCount counts
        /// mismatches since the last new text was loaded.
        /// </summary>
        private bool _stayOnError;
        private int _errorCount;

        /// <summary>
        /// ShowResults appends to all four lists together, one entry per scored chapter, so the
        /// same index refers to the same chapter in each list; SaveProperties hands them to the
        /// user's metrics.
        /// </summary>
        private List<double> _wpms = new List<double>();
        private List<double> _kpms = new List<double>();
        private List<double> _accus = new List<double>();
        private List<string> _errors = new List<string>();
        /// <summary>
        /// Lets HighlightKey show the back key after a mismatch in Instruction mode.
        /// </summary>
        private bool _backKey = true;
        /// <summary>
        /// Each configured gesture maps to its command so HandleKeyDown can run shortcuts from the
        /// text boxes' key events, which arrive as Windows Forms key codes rather than WPF input.
        /// </summary>
        private Dictionary<KeyGesture, RoutedCommand> _keyCommands = new Dictionary<KeyGesture, RoutedCommand>();

        /// <summary>
        /// Maps a finger name, as Fingers.ToString() spells it, to a spoken template in which the
        /// word Key is later replaced by the key name; SetFingerText fills it.
        /// </summary>
        private readonly Dictionary<string, string> _fingerPressDict = new Dictionary<string, string>();

        /// <summary>
        /// Text to speech serves all spoken output; the recognizer exists only while the speech
        /// toggle is checked.
        /// </summary>
        private SpeechUtils _speechUtils;
        private SpeechRecognitionUtils _speechRecognitionUtils;
        private Storyboard _listeningAnimation;
        /// <summary>
        /// SetSpeechCommands overwrites these phrases. The recognizer listens for exactly them, and
        /// ProcessVoiceCommand matches recognized text against them by plain string equality.
        /// </summary>
        private string _cmdInstruction = "Tell me Instruction";
        private string _cmdKey = "Tell me  Key";
        private string _cmdLetter = "Tell me  letter";
        private string _cmdWord = "Tell me  Word";
        private string _cmdSentence = "Tell me  Sentence";
        private string _cmdNext;
        /// <summary>
        /// The last finger state raised by the keyboard control; GetInstruction and GetKey describe
        /// this state rather than reading the practice text.
        /// </summary>
        private FingerStateArgs _fingerStateArgs;
        private string _duration;
        /// <summary>
        /// English phrases that SetFingerText replaces with localized strings when the voice
        /// language and the application language match.
        /// </summary>
        private string _wordFinished = "Word finished";
        private string _lessonFinished = "Lesson finished";
        private string _press = "Press";
        /// <summary>
        /// Taken from the BlindFoldInstruction setting; it decides what is spoken when a key is
        /// highlighted or a chapter is loaded.
        /// </summary>
        private InstructionTypes _instructionType;
        /// <summary>
        /// Holds the command phrases in order, plus the same phrases joined with a heading line and
        /// a listening line for speaking aloud.
        /// </summary>
        private List<string> _speechCommands = new List<string>();
        private string _speechCommandsString = string.Empty;
        private string _upper = "Upper";

        #endregion Members

        #region Constructors
        /// <summary>
        /// Only stores the arguments; all control setup waits for Window_Loaded, which calls
        /// InitializeProperties.
        /// </summary>
        public BlindfoldView(UserItem user, CourseItem course, KeyboardItem keyboard)
        {
            InitializeComponent();

            _userItem = user;
            _courseItem = course;
            _keyboard = keyboard;
        }
        #endregion Constructors

        #region Types

        /// <summary>
        /// Instruction speaks the finger and key for each highlighted key, Key speaks only the key
        /// names, and Letter, Word and Sentence read the practice text at the caret.
        /// </summary>
        private enum InstructionTypes { Instruction, Key, Letter, Word, Sentence };

        #endregion Types

        #region Private Functions

        /// <summary>
        /// SetSpeech must run before SetFingerText, which reads _speechUtils.Language.
        /// SetProperties must run before LoadLessons, whose LoadChapter speaks according to
        /// _instructionType. The combo box handler is attached only after LoadLessons has set
        /// SelectedIndex and the saved chapter; attached earlier, that assignment would run
        /// LoadLesson and LoadChapter an extra time and speak that chapter's opening an extra time.
        /// </summary>
        private void InitializeProperties()
        {
            try
            {
                // The storyboard is optional; without it the speech toggle still works but shows
                // no listening animation.
                var resource = speechStackPanel.TryFindResource("loadingAnimation");
                if (resource != null)
                {
                    _listeningAnimation = (Storyboard)resource;
                }

                keyboardTextBlock.Text = _keyboard.Name;

                LoadLogo();
                SetTypeForeColor();
                SetSpeech();
                SetFingerText();
                keyBoard.Load(_keyboard.Location);

                SetProperties();
                LoadLessons();
                lessonsComboBx.SelectionChanged += LessonsComboBx_SelectionChanged;
                InitializeShortcutKeys();

                // The typing box raises Windows Forms style events (KeyPress, KeyDown with
                // KeyCode, SelectionChanged), and the checking and highlighting logic is hooked
                // there.
                typeTextBox.KeyUp += TypeTextBox_KeyUp;
                typeTextBox.KeyDown += TypeTextBox_KeyDown;
                practiceTextBox.KeyDown += PracticeTextBox_KeyDown;
                typeTextBox.KeyPress += TypeTextBox_KeyPress;
                typeTextBox.SelectionChanged += TypeTextBox_SelectionChanged;
                typeTextBox.GotFocus += TypeTextBox_GotFocus;
                FocusTextBox();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Reads the themed foreground for correctly typed characters; black stays when the
        /// resource is missing.
        /// </summary>
        private void SetTypeForeColor()
        {
            var resource = TryFindResource("TypeForeColor");
            if (resource != null)
            {
                _typeColor = (Color)resource;
            }
        }

        /// <summary>
        /// Any exception is swallowed, so a logo problem does not interrupt InitializeProperties.
        /// </summary>
        private void LoadLogo()
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(Settings.Default.LogoText))
                {
                    logoTextBlock.Text = Settings.Default.LogoText;
                }

                // The logo is read from Resources/Images under the app data path and shown only if
                // the file exists and the DeleteLogo setting is off.
                string path = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");
                if (File.Exists(path) && !Settings.Default.DeleteLogo)
                {
                    BitmapImage logo = new BitmapImage(new Uri(path));
                    logoImage.Source = logo;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Rebuilds the window's command bindings for the Help, Edit, Open, Previous and Next
        /// actions; a failure is shown as a toast rather than a dialog.
        /// </summary>
        private void InitializeShortcutKeys()
        {
            try
            {
                CommandBindings.Clear();
                AddShorcut("Help", HelpButton, HelpButton_Click);
                AddShorcut("Edit", inputButton, InputButton_Click);
                AddShorcut("Open", openButton, OpenButton_Click);
                AddShorcut("Previous", prevButton, PrevButton_Click);
                AddShorcut("Next", nextButton, NextButton_Click);
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Registers a shortcut only when ShortcutUtils returns a gesture for the name. A new
        /// routed command is bound to the click handler, recorded in _keyCommands, and the gesture
        /// text for the current culture is appended to the control's tooltip.
        /// </summary>
        private void AddShorcut(string shortcut, Control control, ExecutedRoutedEventHandler executed)
        {
            try
            {
                if (ShortcutUtils.GetGesture(shortcut) != null)
                {
                    RoutedCommand cmd = new RoutedCommand();
                    KeyGesture gesture = ShortcutUtils.GetGesture(shortcut);
                    cmd.InputGestures.Add(gesture);
                    CommandBindings.Add(new CommandBinding(cmd, executed,
                        delegate (object sender, CanExecuteRoutedEventArgs e)
                        {
                            // The command is enabled only while its control is, so the shortcut of
                            // a disabled button does nothing.
                            e.CanExecute = control.IsEnabled;
                        }));

                    // Dictionary.Add throws for a gesture already present, and the catch below
                    // then reports it.
                    _keyCommands.Add(gesture, cmd);
                    control.ToolTip += " " + gesture.GetDisplayStringForCulture(System.Globalization.CultureInfo.CurrentCulture);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Windows Forms key codes share their values with Win32 virtual keys, so KeyFromVirtualKey
        /// turns them into WPF keys that can be compared with the gestures.
        /// </summary>
        private bool HandleKeyDown(System.Windows.Forms.Keys winKey)
        {
            var key = KeyInterop.KeyFromVirtualKey((int)winKey);
            return HandleKeyDown(key);
        }

        /// <summary>
        /// Executes the first recorded gesture whose key and live modifier state both match, and
        /// returns true so the caller marks the key handled. When nothing matches or execution
        /// throws, it returns false and the key reaches the text box normally.
        /// </summary>
        private bool HandleKeyDown(Key key)
        {
            try
            {
                foreach (KeyGesture keyGesture in _keyCommands.Keys)
                {
                    if (keyGesture.Key == key && keyGesture.Modifiers == Keyboard.Modifiers)
                    {
                        // Targeting this window routes the command to the bindings added in
                        // AddShorcut; the click handlers do not read the parameter.
                        _keyCommands[keyGesture].Execute(0, this);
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
        /// Rereads the blindfold options from Settings; it runs at load and again after the options
        /// dialog is accepted.
        /// </summary>
        private void SetProperties()
        {
            try
            {
                _keySound = Settings.Default.BlindfoldTypeSound;
                _errorSound = Settings.Default.BlindfoldErrorSound;
                _backKey = Settings.Default.BlindfoldBackKey;

                _stayOnError = Settings.Default.BlindfoldErrorStay;

                // Any setting value other than the four names, including an empty one, selects
                // Instruction.
                if (Settings.Default.BlindFoldInstruction == "Key")
                {
                    _instructionType = InstructionTypes.Key;
                }
                else if (Settings.Default.BlindFoldInstruction == "Letter")
                {
                    _instructionType = InstructionTypes.Letter;
                }
                else if (Settings.Default.BlindFoldInstruction == "Word")
                {
                    _instructionType = InstructionTypes.Word;
                }
                else if (Settings.Default.BlindFoldInstruction == "Sentence")
                {
                    _instructionType = InstructionTypes.Sentence;
                }
                else
                {
                    _instructionType = InstructionTypes.Instruction;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Runs from Window_Closing and expects _lesson to be set, because the resume entry reads
        /// its Index and Chapters.
        /// </summary>
        private void SaveProperties()
        {
            // The results of the finished chapters go to the user's metrics, as in the other
            // typing views; this view counts no retypes.
            if (_wpms.Count > 0)
            {
                UserUtils.SaveMetrics(_userItem, _wpms, _kpms, _accus, 0, _errors);
            }
            // At the last chapter of the last lesson the resume entry is cleared, so the next
            // session starts from the beginning. Otherwise it is stored as course name, lesson
            // index and chapter index separated by bars; for example, a course named Basic at
            // lesson index 2 and chapter index 5 gives Basic|2|5, which LoadLessons splits on the
            // next open.
            if (lessonsComboBx.SelectedIndex >= lessonsComboBx.Items.Count - 1 && _lesson.Index >= _lesson.Chapters.Count - 1)
            {
                Settings.Default.BlindfoldCurrent = string.Empty;
            }
            else
            {
                Settings.Default.BlindfoldCurrent = _courseItem.Name + "|" + lessonsComboBx.SelectedIndex.ToString() + "|" + _lesson.Index.ToString();
            }
            // This view writes Settings to disk only here, on close.
            Settings.Default.Save();
        }

        /// <summary>
        /// Creates the text-to-speech helper used by every Speak call; it must exist before
        /// SetFingerText and SetSpeechCommands compare its Language.
        /// </summary>
        private void SetSpeech()
        {
            try
            {
                _speechUtils = new SpeechUtils();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void Speak(string text)
        {
            _speechUtils.Speak(text);
        }

        /// <summary>
        /// Speaks the heading, every command phrase and the listening line as a single text.
        /// </summary>
        private void SpeakCommands()
        {
            _speechUtils.Speak(_speechCommandsString);
        }

        private void StopSpeak()
        {
            _speechUtils.Stop();
        }

        /// <summary>
        /// English phrases are the default. Localized phrases replace them only when the voice
        /// language equals the application language and recognition for that language could be
        /// created (isSupported). The list and its spoken form are rebuilt from scratch on each
        /// call. With the defaults, the spoken text is the Voice commands line, six phrases from
        /// Tell me instruction to Next lesson on separate lines, and then the listening line.
        /// </summary>
        private void SetSpeechCommands(bool isSupported = true)

        {
            try
            {
                //set default voice commands in english
                _cmdInstruction = "Tell me instruction";
                _cmdKey = "Tell me key";
                _cmdLetter = "Tell me letter";
                _cmdWord = "Tell me word";
                _cmdSentence = "Tell me sentence";
                _cmdNext = "Next lesson";

                string strvoiceCmd = "Voice commands";
                string strlistening = "Listening to your commands";

                if (_speechUtils.Language == LanguageUtils.AppLanguage)
                {
                    if (isSupported)
                    {
                        string tellme = AppUtils.GetLocalString("StrTellMe", "Tell me") + " ";
                        _cmdInstruction = tellme + AppUtils.GetLocalString("StrInstruction", "Instruction");
                        _cmdKey = tellme + AppUtils.GetLocalString("StrKey", "Key");
                        _cmdLetter = tellme + AppUtils.GetLocalString("StrLetter", "Letter");
                        _cmdWord = tellme + AppUtils.GetLocalString("StrWord", "Word");
                        _cmdSentence = tellme + AppUtils.GetLocalString("StrSentence", "Tell me sentence");
                        _cmdNext = AppUtils.GetLocalString("StrNextLesson", "next lesson");

                        strvoiceCmd = AppUtils.GetLocalString("StrVoiceCmd", "Voice commands");
                        strlistening = AppUtils.GetLocalString("StrListenningCmd", "Listening to your commands");
                    }
                }

                // The order here is the order in which the phrases are shown and spoken, and the
                // recognizer receives this same list.
                _speechCommands.Clear();
                _speechCommands.Add(_cmdInstruction);
                _speechCommands.Add(_cmdKey);
                _speechCommands.Add(_cmdLetter);
                _speechCommands.Add(_cmdWord);
                _speechCommands.Add(_cmdSentence);
                _speechCommands.Add(_cmdNext);

                _speechCommandsString = strvoiceCmd + Environment.NewLine;
                string commandstring = string.Join(Environment.NewLine, _speechCommands);
                _speechCommandsString += commandstring + Environment.NewLine;
                _speechCommandsString += strlistening;

                voiceCommandsTextBlock.Text = strvoiceCmd + Environment.NewLine + commandstring;
                Toast.Show(voiceCommandsTextBlock.Text, false);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Removes any earlier recognizer and swaps the panels first. It builds a recognizer for
        /// the voice's culture only when the voice and app languages match; if that fails, a
        /// message names the language, a default recognizer is built, and isSupported false keeps
        /// the English phrases. The phrases are set before InitializeRecognizer, which receives
        /// _speechCommands, and the SpeechRecognized handler is attached only after initialization.
        /// </summary>
        private async Task SetSpeechRecognition()
        {
            try
            {
                UnSetSpeechRecognition();
                voiceCmdCheckPanel.Visibility = Visibility.Collapsed;
                voiceCommandsPanel.Visibility = Visibility.Visible;
                var isSupported = true;
                var language = new Windows.Globalization.Language(_speechUtils.Culture);

                if (_speechUtils.Language == LanguageUtils.AppLanguage)
                {
                    try
                    {
                        _speechRecognitionUtils = new SpeechRecognitionUtils(language);
                    }
                    catch (Exception ex)
                    {
                        var str = language?.ToString() + "  " + AppUtils.GetLocalString("StrLanguageNotSupported", "Language not supported");
                        MessageView.Show(this, str, MessageTypes.Message);
                        LogUtils.Log(ex);
                        _speechRecognitionUtils = new SpeechRecognitionUtils();
                        isSupported = false;
                    }
                }
                else
                {
                    _speechRecognitionUtils = new SpeechRecognitionUtils();
                }

                SetSpeechCommands(isSupported);
                await _speechRecognitionUtils.InitializeRecognizer(_speechCommands);
                _speechRecognitionUtils.SpeechRecognized += SpeechRecognitionUtils_SpeechRecognized;
                typeTextBox.Focus();

                SpeakCommands();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Stops speech, shows the voice checkbox panel again, and clears and drops the recognizer.
        /// A null recognizer is skipped, so this also runs when recognition was never started.
        /// </summary>
        private void UnSetSpeechRecognition()
        {
            try
            {
                StopSpeak();
                voiceCmdCheckPanel.Visibility = Visibility.Visible;
                voiceCommandsPanel.Visibility = Visibility.Collapsed;

                if (_speechRecognitionUtils != null)
                {
                    _speechRecognitionUtils.Clear();
                    _speechRecognitionUtils = null;
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Hidden rather than Collapsed keeps the text box's layout space while practiceGrid covers
        /// it; the hidden text still drives checking and speech.
        /// </summary>
        private void HideLesson()
        {
            practiceTextBox.Visibility = Visibility.Hidden;
            practiceGrid.Visibility = Visibility.Visible;
            FocusTextBox();
        }

        private void ShowLesson()
        {
            practiceTextBox.Visibility = Visibility.Visible;
            practiceGrid.Visibility = Visibility.Hidden;
            FocusTextBox();
        }

        /// <summary>
        /// Typed text is painted in the background color so it cannot be seen; KeyPress also skips
        /// red error coloring while hideTypingButton is checked.
        /// </summary>
        private void HideTyping()
        {
            typeTextBox.ForeColor = typeTextBox.BackColor;
            FocusTextBox();
        }

        /// <summary>
        /// Restores the themed foreground for typed text, or black when the resource is missing.
        /// </summary>
        private void ShowTyping()
        {
            var color = Colors.Black;
            var resource = TryFindResource("TypeForeColor");
            if (resource != null)
            {
                color = (Color)resource;
            }
            typeTextBox.ForeColor = color;
            FocusTextBox();
        }

        /// <summary>
        /// Advances _lesson and reloads the chapter, which resets typing and speaks again; the Next
        /// button, its shortcut and the Next voice command all use it.
        /// </summary>
        private void Next()
        {
            _lesson.Next();
            LoadChapter();
        }

        #region Speech Commands

        /// <summary>
        /// The command is queued on the window's dispatcher at ContextIdle, so it runs on the UI
        /// thread after pending input and layout work and can read and change the controls there.
        /// </summary>
        private void SpeechRecognitionUtils_SpeechRecognized(object sender, string e)
        {
            try
            {
                Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ContextIdle, new System.Action(() =>
                {
                    ProcessVoiceCommand(e);
                }));
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// A recognized phrase must equal a current command phrase exactly, or nothing happens. The
        /// Next command speaks nothing itself; any speech then comes from LoadChapter's SpeakWord.
        /// </summary>
        private void ProcessVoiceCommand(string command)
        {
            try
            {
                var speech = string.Empty;
                if (command == _cmdInstruction)
                {
                    speech = GetInstruction();
                }
                else if (command == _cmdKey)
                {
                    speech = GetKey();
                }
                else if (command == _cmdLetter)
                {
                    speech = GetLetter();
                }
                else if (command == _cmdWord)
                {
                    speech = GetWord();
                }
                else if (command == _cmdSentence)
                {
                    speech = GetSentence();
                }
                else if (command == _cmdNext)
                {
                    Next();
                }

                if (!string.IsNullOrWhiteSpace(speech))
                {
                    Speak(speech);
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        private string GetInstruction()
        {
            return GetFingerPressString(_fingerStateArgs);
        }

        /// <summary>
        /// Builds the spoken key combination from the last keyboard state: the third, second and
        /// first modifiers when present, then the key, each followed by three spaces. For example,
        /// a state with only ModifierKey named Shift and Key named A gives Shift, three spaces, A.
        /// </summary>
        private string GetKey()
        {
            try
            {
                string key = "";
                if ((_fingerStateArgs.Modifier3Key != null))
                {
                    key = key + _fingerStateArgs.Modifier3Key.KeyName + "   ";
                }

                if ((_fingerStateArgs.Modifier2Key != null))
                {
                    key = key + _fingerStateArgs.Modifier2Key.KeyName + "   ";
                }

                if ((_fingerStateArgs.ModifierKey != null))
                {
                    key = key + _fingerStateArgs.ModifierKey.KeyName + "   ";
                }

                key = key + _fingerStateArgs.Key.KeyName;
                return key;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
                return null;
            }
        }

        /// <summary>
        /// Reads the practice character at practiceTextBox's caret, which SelectLessonChar keeps in
        /// step with the typing caret. A character that changes under ToLower gets the Upper word
        /// in front, so A becomes Upper A while a or 5 stay as they are; at or past the end, the
        /// result is empty.
        /// </summary>
        private string GetLetter()
        {
            try
            {
                if (string.IsNullOrEmpty(practiceTextBox.Text) || practiceTextBox.SelectionStart >= practiceTextBox.Text.Length)
                {
                    return string.Empty;
                }
                var letter = practiceTextBox.Text.Substring(practiceTextBox.SelectionStart, 1);
                if (letter != letter.ToLower())
                {
                    letter = _upper + " " + letter;
                }
                return letter;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// A sentence break is a period followed by whitespace, or a run of line breaks. The
        /// sentence runs from one past the nearest break before the caret to the first break at or
        /// after the caret, or to the end of the text when there is none.
        /// </summary>
        private string GetSentence()
        {
            try
            {
                if (string.IsNullOrEmpty(practiceTextBox.Text) || practiceTextBox.SelectionStart >= practiceTextBox.Text.Length)
                {
                    return string.Empty;
                }

                if (string.IsNullOrEmpty(practiceTextBox.Text) || practiceTextBox.SelectionStart >= practiceTextBox.Text.Length)
                {
                    return string.Empty;
                }

                // The remainder after the caret is searched forward and the text before it right
                // to left, so each match is the break nearest the caret on its side.
                var nmatch = Regex.Match(practiceTextBox.Text.Substring(practiceTextBox.SelectionStart), @"(\.\s+)|[\r\n]+", RegexOptions.IgnoreCase | RegexOptions.Singleline);
                var smatch = Regex.Match(practiceTextBox.Text.Substring(0, practiceTextBox.SelectionStart), @"(\.\s+)|[\r\n]+", RegexOptions.IgnoreCase | RegexOptions.Singleline | RegexOptions.RightToLeft);

                // For the text Hi there. Go now. with the caret on G at index 10, the break before
                // the caret is the period at 8, so start is 9. No break follows, so end is the
                // length 17, and the result is a space followed by Go now.
                var start = 0;
                if (smatch != null && smatch.Success)
                {
                    start = smatch.Index + 1;
                }

                var end = practiceTextBox.Text.Length;
                if (nmatch != null && nmatch.Success)
                {
                    end = practiceTextBox.SelectionStart + nmatch.Index;
                }
                var sentence = practiceTextBox.Text.Substring(start, end - start);
                return sentence;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// At a separator the current word is already complete, so the method speaks the key to
        /// press (space, return, tab or dot) after the Word finished and Press words. Otherwise the
        /// word runs from one past the last whitespace before the caret to the first whitespace at
        /// or after it, and a period inside that span is kept.
        /// </summary>
        private string GetWord()
        {
            try
            {
                if (string.IsNullOrEmpty(practiceTextBox.Text) || practiceTextBox.SelectionStart >= practiceTextBox.Text.Length)
                {
                    return string.Empty;
                }

                string charStr = practiceTextBox.Text.Substring(practiceTextBox.SelectionStart, 1);
                if (charStr == " ")
                {
                    return _wordFinished + " " + _press + " space";
                }
                else if (charStr == "\n" || charStr == "\r")
                {
                    return _wordFinished + " " + _press + " return";
                }
                else if (charStr == "\t")
                {
                    return _wordFinished + " " + _press + " tab";
                }
                else if (charStr == ".")
                {
                    return _wordFinished + " " + _press + " dot";
                }

                var nmatch = Regex.Match(practiceTextBox.Text.Substring(practiceTextBox.SelectionStart), @"[\s]+", RegexOptions.IgnoreCase | RegexOptions.Singleline);
                var smatch = Regex.Match(practiceTextBox.Text.Substring(0, practiceTextBox.SelectionStart), @"[\s]+", RegexOptions.IgnoreCase | RegexOptions.Singleline | RegexOptions.RightToLeft);

                // For the text one two with the caret at index 5 on w, the last whitespace before
                // the caret is at 3, so start is 4. No whitespace follows, so end is 7, and the
                // result is two.
                var start = 0;
                if (smatch != null && smatch.Success)
                {
                    start = smatch.Index + 1;
                }

                var end = practiceTextBox.Text.Length;
                if (nmatch != null && nmatch.Success)
                {
                    end = practiceTextBox.SelectionStart + nmatch.Index;
                }
                var word = practiceTextBox.Text.Substring(start, end - start);
                return word;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// Returns true at the start of the text, right after a line break, or right after a period
        /// and a space. The period-and-space test requires the caret to be past index 2.
        /// </summary>
        private bool IsStartOfSentence()
        {
            try
            {
                if (practiceTextBox.SelectionStart == 0)
                {
                    return true;
                }

                string charStr = practiceTextBox.Text.Substring(practiceTextBox.SelectionStart - 1, 1);
                if (charStr == "\n" || charStr == "\r")
                {
                    return true;
                }

                if (practiceTextBox.SelectionStart > 2 && practiceTextBox.Text.Substring(practiceTextBox.SelectionStart - 2, 2) == ". ")
                {
                    return true;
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
        /// Returns true at the start of the text or right after a space, line break, tab or period,
        /// the same separators GetWord announces. SpeakWord uses it to speak a word only when the
        /// caret reaches its first letter.
        /// </summary>
        private bool IsStartOfWord()
        {
            try
            {
                if (practiceTextBox.SelectionStart == 0)
                {
                    return true;
                }

                string charStr = practiceTextBox.Text.Substring(practiceTextBox.SelectionStart - 1, 1);
                if (charStr == " " || charStr == "\n" || charStr == "\r" || charStr == "\t" || charStr == ".")
                {
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
                return false;
            }
        }

        #endregion Speech Commands

        /// <summary>
        /// When the voice and app languages differ, a toast asks for another voice and English
        /// templates are used. Otherwise the templates and the Press, Upper, Word finished and
        /// Lesson finished words are localized. Keys must be Fingers.ToString() values because
        /// GetFingerPressString looks them up that way, and each template must contain Key, the
        /// word that gets replaced. Clearing first lets the options dialog call this again without
        /// Add throwing on existing keys.
        /// </summary>
        private void SetFingerText()
        {
            try
            {
                _fingerPressDict.Clear();
                if (_speechUtils.Language != LanguageUtils.AppLanguage)
                {
                    var s = AppUtils.GetLocalString("StrAppSpeechLanguagesDiffrent",
                        "Application and voice languages are different") + Environment.NewLine + " " +
                            AppUtils.GetLocalString("StrSelectCorrectVoice",
                                "Select correct voice from options for audio");
                    Toast.Show(s, false);
                    _fingerPressDict.Add("LeftPinky", "Press Key with left pinky finger");
                    _fingerPressDict.Add("LeftRing", "Press Key with left ring finger");
                    _fingerPressDict.Add("LeftMiddle", "Press Key with left middle finger");
                    _fingerPressDict.Add("LeftIndex", "Press Key with left index finger");
                    _fingerPressDict.Add("LeftThumb", "Press Key with left thumb  finger");
                    _fingerPressDict.Add("RightThumb", "Press Key with right thumb  finger");
                    _fingerPressDict.Add("RightIndex", "Press Key with right index  finger");
                    _fingerPressDict.Add("RightMiddle", "Press Key with right middle  finger");
                    _fingerPressDict.Add("RightRing", "Press Key with right ring  finger");
                    _fingerPressDict.Add("RightPinky", "Press Key with right pinky  finger");
                }
                else
                {
                    _fingerPressDict.Add("LeftPinky",
                        AppUtils.GetLocalString("StrPressLeftPinky", "Press Key with left pinky finger"));
                    _fingerPressDict.Add("LeftRing",
                        AppUtils.GetLocalString("StrPressLeftRing", "Press Key with left ring finger"));
                    _fingerPressDict.Add("LeftMiddle",
                        AppUtils.GetLocalString("StrPressLeftMiddle", "Press Key with left middle finger"));
                    _fingerPressDict.Add("LeftIndex",
                        AppUtils.GetLocalString("StrPressLeftIndex", "Press Key with left index finger"));
                    _fingerPressDict.Add("LeftThumb",
                        AppUtils.GetLocalString("StrPressLeftThumb", "Press Key with left thumb  finger"));
                    _fingerPressDict.Add("RightThumb",
                        AppUtils.GetLocalString("StrPressRightThumb", "Press Key with right thumb  finger"));
                    _fingerPressDict.Add("RightIndex",
                        AppUtils.GetLocalString("StrPressRightIndex", "Press Key with right index  finger"));
                    _fingerPressDict.Add("RightMiddle",
                        AppUtils.GetLocalString("StrPressRightMiddle", "Press Key with right middle  finger"));
                    _fingerPressDict.Add("RightRing",
                        AppUtils.GetLocalString("StrPressRightRing", "Press Key with right ring  finger"));
                    _fingerPressDict.Add("RightPinky",
                        AppUtils.GetLocalString("StrPressRightPinky", "Press Key with right pinky  finger"));

                    _press = AppUtils.GetLocalString("StrPress", "Press");
                    _upper = AppUtils.GetLocalString("StrUpper", "Upper");
                    _wordFinished = AppUtils.GetLocalString("StrWordFinished", "Word finished");
                    _lessonFinished = AppUtils.GetLocalString("StrLessonFinished", "Lesson finished");
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Focus is queued at ContextIdle instead of being set at once, so it is applied after the
        /// current handler and pending layout, for example after a panel's visibility has changed.
        /// </summary>
        private void FocusTextBox()
        {
            Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ContextIdle, new System.Action(() =>
            {
                typeTextBox.Focus();
            }));
        }

        /// <summary>
        /// Opens the course's tests section, applies the course font to both text boxes and fills
        /// the lesson combo box. A resume entry for the same course picks the lesson and chapter;
        /// out-of-range values fall back to lesson 0 and leave the chapter at 0. For example,
        /// Basic|2|5 for course Basic selects lesson index 2 if there are at least three lessons,
        /// then chapter index 5 if that lesson has more than five chapters.
        /// </summary>
        private void LoadLessons()
        {
            try
            {
                Course course = new Course(_courseItem.Name, _courseItem.Location, CourseSectionTypes.Tests);

                _section = course.TestsSection;
                practiceTextBox.FontFamily = course.CourseFont;
                practiceTextBox.FontSize = course.CourseFontSize;
                typeTextBox.FontFamily = course.CourseFont;
                typeTextBox.FontSize = course.CourseFontSize;

                lessonsComboBx.ItemsSource = _section.Lessons;

                int lessonIndex = 0;
                int charIndex = 0;
                // IndexOf greater than 0 requires a bar with a non-empty course name before it.
                if (!string.IsNullOrEmpty(Settings.Default.BlindfoldCurrent) && Settings.Default.BlindfoldCurrent.IndexOf("|") > 0)
                {
                    var sp = Settings.Default.BlindfoldCurrent.Split('|');
                    if (sp[0] == _courseItem.Name && sp.Length > 1)
                    {
                        lessonIndex = int.Parse(sp[1]);
                        charIndex = int.Parse(sp[2]);
                    }
                }

                if (lessonIndex >= 0 && lessonIndex < lessonsComboBx.Items.Count)
                {
                    lessonsComboBx.SelectedIndex = lessonIndex;
                }
                else
                {
                    lessonsComboBx.SelectedIndex = 0;
                }

                // LoadLesson resets Index to 0, so the saved chapter is applied after it and
                // before LoadChapter reads it.
                LoadLesson();
                if (charIndex >= 0 && charIndex < _lesson.Chapters.Count)
                {
                    _lesson.Index = charIndex;
                }
                LoadChapter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Takes the selected TestLesson and rewinds it to its first chapter; with no selection,
        /// _lesson keeps its previous value.
        /// </summary>
        private void LoadLesson()
        {
            try
            {
                if (lessonsComboBx.SelectedItem == null)
                {
                    return;
                }

                _lesson = (TestLesson)lessonsComboBx.SelectedItem;
                _lesson.Index = 0;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Shows the chapter at _lesson.Index with its one-based number in lessonIndexTextBox. It
        /// clears the typing, the timing flag and the error count so the next key press starts a
        /// fresh timed run, then speaks the opening according to the instruction type.
        /// </summary>
        private void LoadChapter(bool reload = false)
        {
            try
            {
                lessonIndexTextBox.Text = (_lesson.Index + 1).ToString();
                practiceTextBox.Text = _lesson.GetChapter();
                typeTextBox.Text = string.Empty;
                _typeStart = false;
                _errorCount = 0;
                FocusTextBox();
                SpeakWord();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Mirrors the typing caret as a one-character selection in practiceTextBox, whose
        /// SelectionStart is the position GetLetter, GetWord and GetSentence read. A start equal to
        /// the text length passes the check, and GetLetter then returns empty.
        /// </summary>
        private void SelectLessonChar(int slectionStart)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(practiceTextBox.Text) ||
                    practiceTextBox.Text.Length < slectionStart)
                {
                    return;
                }

                practiceTextBox.Select(slectionStart, 1);
                SpeakWord();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Letter mode speaks at every position; Word and Sentence modes speak only at a word or
        /// sentence start, so each unit is spoken once as the typist reaches it. Instruction and
        /// Key modes speak from KeyBoard_FingerStateChanged instead.
        /// </summary>
        private void SpeakWord()
        {
            try
            {
                if (_instructionType == InstructionTypes.Letter)
                {
                    Speak(GetLetter());
                }
                else if (_instructionType == InstructionTypes.Word)
                {
                    if (IsStartOfWord())
                    {
                        Speak(GetWord());
                    }
                }
                else if (_instructionType == InstructionTypes.Sentence)
                {
                    if (IsStartOfSentence())
                    {
                        Speak(GetSentence());
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #region Public Functions

        /// <summary>
        /// Runs on focus and on every caret move in the typing box. It first moves the practice
        /// selection, which may speak, then gives the keyboard control the next expected character
        /// to highlight.
        /// </summary>
        public void HighlightKey()
        {
            try
            {
                SelectLessonChar(typeTextBox.SelectionStart);

                if (practiceTextBox.Text.Length > typeTextBox.SelectionStart)
                {
                    // When the last key was a mismatch, _backKey is on, _stayOnError is off and
                    // the mode is Instruction, the keyboard receives the two-character string
                    // backslash b instead of the next expected character.
                    if (_isError && _backKey && !_stayOnError && _instructionType == InstructionTypes.Instruction)
                    {
                        keyBoard.HighlightKey("\\b");
                    }
                    else
                    {
                        string charStr = practiceTextBox.Text.Substring(typeTextBox.SelectionStart, 1);
                        keyBoard.HighlightKey(charStr);
                    }
                }
                else
                {
                    // At or past the end of the practice text no character is expected, so all
                    // highlights are cleared.
                    keyBoard.ClearHighlights();
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Measures from the first checked key press to now. When the lesson's WPM is above zero,
        /// it appends WPM, KPM, accuracy and the error text together, keeping the four lists the
        /// same length; empty typing records nothing. For example, a 90-second run stores 00:01:30
        /// in _duration.
        /// </summary>
        private void ShowResults()
        {
            try
            {
                if (string.IsNullOrEmpty(typeTextBox.Text))
                {
                    return;
                }

                TimeSpan ts = DateTime.Now - _startTime;
                double w = _lesson.GetWPM(typeTextBox.Text, ts);
                if (w > 0)
                {
                    _wpms.Add(w);
                    double k = _lesson.GetKPM(typeTextBox.Text, ts);
                    _kpms.Add(k);

                    _duration = ts.ToString(@"hh\:mm\:ss");
                    double a = _lesson.GetAccuracy(practiceTextBox.Text, typeTextBox.Text);
                    _accus.Add(a);
                    string e = _lesson.GetErrors(practiceTextBox.Text, typeTextBox.Text);
                    _errors.Add(e);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Replaces the practice text with the whole content of the chosen file and resets typing
        /// the way LoadChapter does, while the lesson and chapter number stay; whitespace-only
        /// files are ignored.
        /// </summary>
        private void OpenText()
        {
            try
            {
                FileDialogItem item = new FileDialogItem(FileDialogTypes.Open, "ALL|*.*");
                bool? result = new FileDialogView(item, this).ShowDialog();
                if (result == true)
                {
                    using (StreamReader reader = new StreamReader(item.FileName))
                    {
                        var text = reader.ReadToEnd();
                        if (!string.IsNullOrWhiteSpace(text))
                        {
                            practiceTextBox.Text = text;
                            typeTextBox.Text = string.Empty;
                            _typeStart = false;
                            _errorCount = 0;
                            FocusTextBox();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Text entered in the input dialog replaces the practice text in the same way; a blank
        /// result changes nothing.
        /// </summary>
        private void InputText()
        {
            try
            {
                var text = InputView.Show(this, "Enter practice text for typing", true);
                if (!string.IsNullOrWhiteSpace(text))
                {
                    practiceTextBox.Text = text;
                    typeTextBox.Text = string.Empty;
                    _typeStart = false;
                    _errorCount = 0;
                    FocusTextBox();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Fills each finger's template by replacing the word Key with the key name. Modifiers are
        /// named only when ModifierKey has a finger: Modifier2Key comes first, joined by and, and
        /// Modifier3Key is not used here. For example, Shift on LeftPinky with A on RightIndex
        /// gives the left pinky sentence for Shift, a space, then the right index sentence for A. A
        /// finger missing from the dictionary, such as None on the main key, throws, and the method
        /// returns empty.
        /// </summary>
        public string GetFingerPressString(FingerStateArgs e)
        {
            try
            {
                var str = String.Empty;

                if (e.ModifierKey != null && e.ModifierKey.Finger != Fingers.None)
                {
                    if (e.Modifier2Key != null && e.Modifier2Key.Finger != Fingers.None)
                    {
                        str = _fingerPressDict[e.Modifier2Key.Finger.ToString()].Replace("Key", e.Modifier2Key.KeyName)
                              + " and ";
                    }
                    str = str + _fingerPressDict[e.ModifierKey.Finger.ToString()].Replace("Key", e.ModifierKey.KeyName) +
                          " ";
                }

                str += _fingerPressDict[e.Key.Finger.ToString()].Replace("Key", e.Key.KeyName);

                return str;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// Maximized goes to Normal, and any other state, including Minimized, goes to Maximized.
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

        #endregion Public Functions

        #endregion Private Functions

        #region Event Functions

        /// <summary>
        /// A left double click toggles maximize, and a single left press drags the window.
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
        /// Opens the button's own context menu below it; MenuButton_MouseUp routes here and marks
        /// the event handled.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            var ctm = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (ctm == null)
            {
                return;
            }
            ctm.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            ctm.PlacementTarget = sender as UIElement;
            ctm.IsOpen = true;
        }

        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        /// <summary>
        /// All setup runs on load, when the named XAML controls exist.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }

        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            FocusTextBox();
        }

        private void Window_ContentRendered(object sender, EventArgs e)
        {
            FocusTextBox();
        }

        /// <summary>
        /// Saves the metrics and resume point, stops speech and recognition, and drops the command
        /// bindings and the owner; exceptions are swallowed so they do not stop the close.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                SaveProperties();
                StopSpeak();
                UnSetSpeechRecognition();
                if (this != null)
                {
                    CommandBindings.Clear();
                    Owner = null;
                }
            }
            catch
            {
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
        /// Shortcut keys also work while the practice box has focus.
        /// </summary>
        private void PracticeTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            e.Handled = HandleKeyDown(e.KeyCode);
        }

        /// <summary>
        /// KeyDown comes before KeyPress, so clearing _isError here lets only the key about to be
        /// checked set it again; a correct key therefore clears the back key highlight.
        /// </summary>
        private void TypeTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            _isError = false;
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
        /// Checks each typed character before it is inserted; the expected character is the
        /// practice text at the typing caret. Enter is judged differently: it must match a line
        /// feed in the practice text just before the caret, and Enter at caret 0 is never counted
        /// as a mismatch.
        /// </summary>
        private void TypeTextBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            try
            {
                // At or past the end of the practice text, keys are neither checked nor timed.
                if (practiceTextBox.Text.Length <= typeTextBox.SelectionStart)
                {
                    return;
                }

                // The timer starts at the first checked key of a chapter, not when the chapter
                // loads, so reading time before typing is not counted.
                if (!_typeStart)
                {
                    _startTime = DateTime.Now;
                    _typeStart = true;
                }

                if ((e.KeyChar != '\r' && practiceTextBox.Text.Substring(typeTextBox.SelectionStart, 1) != e.KeyChar.ToString())
                    || (e.KeyChar == '\r' && typeTextBox.SelectionStart > 0
                    && practiceTextBox.Text.Substring(typeTextBox.SelectionStart - 1, 1) != e.KeyChar.ToString().Replace('\r', '\n')))
                {
                    // Key char 8, backspace, does not set _isError, but when it differs from the
                    // expected character it is still colored, counted and pinged below.
                    if (e.KeyChar != 8)
                    {
                        _isError = true;
                    }

                    // The red underline is skipped while typing is hidden, since a colored
                    // character would show against the background.
                    if (hideTypingButton.IsChecked != true)
                    {
                        typeTextBox.SelectionColor = Colors.Red;
                        typeTextBox.SelectionFontUnderline = true;
                    }

                    MediaUtils.PlayPing(_keySound);
                    _errorCount++;

                    MediaUtils.PlayPing(_errorSound);
                    // Marking a mismatched key handled keeps the character from being accepted, so
                    // the caret stays until the correct key is typed.
                    if (_stayOnError)
                    {
                        e.Handled = true;
                    }
                }
                else
                {
                    // A correct character gets the themed color, unless typing is hidden, and
                    // loses any underline before the typing sound plays.
                    if (hideTypingButton.IsChecked != true)
                    {
                        typeTextBox.SelectionColor = _typeColor;
                    }

                    typeTextBox.SelectionFontUnderline = false;
                    MediaUtils.PlayType(_keySound);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// When the caret reaches the end of the practice text, the run is scored and Lesson
        /// finished is spoken; the next chapter is not loaded automatically.
        /// </summary>
        private void TypeTextBox_KeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                if (practiceTextBox.Text.Length <= typeTextBox.SelectionStart)
                {
                    ShowResults();
                    Speak(_lessonFinished);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Keeps the latest finger state for the voice commands and, in Instruction or Key mode,
        /// speaks it immediately. States without a key, and any state while no practice text
        /// exists, are ignored.
        /// </summary>
        private void KeyBoard_FingerStateChanged(object sender, FingerStateArgs e)
        {
            try
            {
                if (string.IsNullOrEmpty(practiceTextBox.Text))
                {
                    return;
                }

                if (e == null || e.Key == null)
                {
                    return;
                }

                _fingerStateArgs = e;
                if (_instructionType == InstructionTypes.Instruction)
                {
                    var text = GetFingerPressString(e);
                    Speak(text);
                }
                else if (_instructionType == InstructionTypes.Key)
                {
                    var text = GetKey();
                    Speak(text);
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
                HelpView.ShowHelp("Blindfold");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// After the options dialog returns true, the settings and finger texts are reread; the
        /// current chapter is not reloaded.
        /// </summary>
        private void OptionsButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                bool? result = new OptionsView(7) { Owner = this }.ShowDialog();
                if (result == true)
                {
                    SetProperties();
                    SetFingerText();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Moves back one chapter and reloads it, which resets typing and speaks again.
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
                Next();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Enter jumps to the typed one-based chapter number. An out-of-range number leaves the
        /// index as it is, and the chapter is reloaded either way: 3 loads index 2, while 0 reloads
        /// the current chapter. A number too large for int is reported by the catch.
        /// </summary>
        private void LessonIndexTextBox_PreviewKeyUp(object sender, System.Windows.Input.KeyEventArgs e)
        {
            try
            {
                if (e.Key == Key.Enter && !string.IsNullOrEmpty(lessonIndexTextBox.Text))
                {
                    var i = int.Parse(lessonIndexTextBox.Text);
                    if (i > 0 && i <= _lesson.Chapters.Count)
                    {
                        _lesson.Index = i - 1;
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
        /// Rejects each piece of input that does not parse as an int, so digits are accepted while
        /// a lone minus sign or a letter is not.
        /// </summary>
        private void LessonIndexTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            try
            {
                int value = 0;
                if (!int.TryParse(e.Text, out value))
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
        /// Changing the lesson rewinds it to its first chapter and loads that chapter.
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

        /// <summary>
        /// Recognition is set up asynchronously, and the listening animation starts only after
        /// setup finishes.
        /// </summary>
        private async void SpeechButton_Checked(object sender, RoutedEventArgs e)
        {
            try
            {
                await SetSpeechRecognition();
                if (_listeningAnimation != null)
                {
                    _listeningAnimation.Begin();

                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Unchecking removes the recognizer and stops the listening animation.
        /// </summary>
        private void SpeechButton_Unchecked(object sender, RoutedEventArgs e)
        {
            try
            {
                UnSetSpeechRecognition();
                if (_listeningAnimation != null)
                {
                    _listeningAnimation.Stop();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Hides the practice text while it keeps driving checking and speech.
        /// </summary>
        private void HideLessonButton_Checked(object sender, RoutedEventArgs e)
        {
            try
            {
                HideLesson();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void HideLessonButton_Unchecked(object sender, RoutedEventArgs e)
        {
            try
            {
                ShowLesson();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Makes typed text invisible until the toggle is unchecked.
        /// </summary>
        private void HideTypingButton_Checked(object sender, RoutedEventArgs e)
        {
            try
            {
                HideTyping();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void HideTypingButton_Unchecked(object sender, RoutedEventArgs e)
        {
            try
            {
                ShowTyping();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Returns focus to the typing box after any checkbox click.
        /// </summary>
        private void CheckBox_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                FocusTextBox();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #endregion

    }
}
