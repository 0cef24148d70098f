/*
 * Hosts a typing game in which a game control runs one of its games over the text of a chosen
 * lesson from the current course, and the player types words into a text box. Nothing is loaded in
 * the constructor: Window_Loaded fills the game and lesson lists, restores the last game, lesson
 * and speed saved for this course, and only then attaches the selection and game-event handlers.
 * Key-up events send the typed text to the game for a word test, and the game reports back through
 * GameEvent to update the meters, clear the box or offer a restart. Shortcut gestures from
 * settings are routed by hand from the text box's PreviewKeyDown to commands bound on the window.
 * On closing, the game is stopped and the current game index, lesson index and speed angle are
 * saved back to settings.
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
using System.Windows.Input;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using System.Windows.Media.Animation;
using TypingTutor.Views;
using TypingTutor.Utils;
using TypingTutor.Models;
using System.Windows.Media;
using TypingTutor.Controls;

namespace TypingTutor.Views
{
    public partial class GamesView : Window
    {
        #region Local Data
        /// <summary>
        /// The user, course and keyboard objects are passed in by the caller; the course supplies
        /// both the lesson location and the key under which the game position is saved.
        /// </summary>
        private UserItem _userItem;
        private CourseItem _courseItem;
        private KeyboardItem _keyboard;
        private GamesSection _section;
        private GameLesson _lesson;
        /// <summary>
        /// Maps each configured shortcut gesture to its command, so HandleKeyDown can find and run
        /// a command when the text box swallows the key.
        /// </summary>
        private Dictionary<KeyGesture, RoutedCommand> _keyCommands = new Dictionary<KeyGesture, RoutedCommand>();

        /// <summary>
        /// Passed to MediaUtils.PlayType on every key press; reloaded from settings by
        /// SetProperties.
        /// </summary>
        private bool _keySound = true;
        /// <summary>
        /// When true, a drawn caret shape follows the text box caret; PositionCaret sets it to
        /// false for the rest of the session if positioning throws.
        /// </summary>
        private bool _animCaret = true;
        private bool _runTimeMeasures = true;
        #endregion

        #region Constructor
        public GamesView(UserItem user, CourseItem course, KeyboardItem keyboard)
        {
            // Only stores the arguments; controls are filled later by Window_Loaded, after the
            // XAML tree is built.
            InitializeComponent();
            _userItem = user;
            _courseItem = course;
            _keyboard = keyboard;
        }
        #endregion

        #region Private Methods
        // Loads data when the window opens.
        private void InitializeProperties()
        {
            courseTextBlock.Text = _courseItem.Name;
            keyboardTextBlock.Text = _keyboard.Name;
            LoadLogo();
            SetProperties();
            LoadLessons();

            // The defaults (first game, first lesson, a 90 degree wheel) are used when there is no
            // saved state or it belongs to another course.
            int gameIndex = 0;
            int lessonIndex = 0;
            double angle = 90;
            try
            {
                // The saved value has the form course|game|lesson|angle; for example
                // "Basic|1|3|180.5" restores game 1, lesson 3 and an angle of 180.5. IndexOf > 0
                // also rejects a value that starts with the separator.
                if (!string.IsNullOrEmpty(Properties.Settings.Default.GamesCurrent) && Properties.Settings.Default.GamesCurrent.IndexOf("|") > 0)
                {
                    string[] current = Properties.Settings.Default.GamesCurrent.Split('|');
                    // State saved for a different course is ignored, and at least course, game and
                    // lesson fields are required.
                    if (current[0] == _courseItem.Name && current.Length > 2)
                    {
                        try
                        {
                            // If parsing fails after the game index was read, that index is kept
                            // and the lesson index stays at 0.
                            gameIndex = int.Parse(current[1]);
                            lessonIndex = int.Parse(current[2]);
                        }
                        catch (Exception ex)
                        {
                            Toast.Show(ex);
                        }

                        if (current.Length > 3)
                        {
                            try
                            {
                                // SaveProperties writes the angle with the current culture, so
                                // invariant parsing is tried first and culture-sensitive parsing
                                // is the fallback; a failure there lands in the outer catch.
                                angle = double.Parse(current[3], CultureInfo.InvariantCulture);
                            }
                            catch
                            {
                                angle = double.Parse(current[3]);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }

            // Saved indices are range-checked against the lists filled by LoadLessons, so a course
            // with fewer lessons than before keeps the defaults.
            if (gameIndex >= 0 && gameIndex < gamessComboBx.Items.Count)
            {
                gamessComboBx.SelectedIndex = gameIndex;
            }

            if (lessonIndex >= 0 && lessonIndex < lessonsComboBx.Items.Count)
            {
                lessonsComboBx.SelectedIndex = lessonIndex;
            }

            // Only angles strictly between 0 and 360 are applied; 0, 360 or a negative value
            // leaves the wheel at its current angle.
            if (angle > 0 && angle < 360)
            {
                SpeedWheelControl.Angle = angle;
            }

            // Called explicitly because the selection handlers are not attached yet, so the index
            // changes above have not loaded anything.
            LoadLesson();

            // Handlers are attached after the restored selection is set, which avoids a reload of
            // the game for each restored index.
            gamessComboBx.SelectionChanged += GameComboBx_SelectionChanged;
            lessonsComboBx.SelectionChanged += LessonsComboBx_SelectionChanged;
            gameControl.GameEvent += GameControl_GameEvent;
            InitializeShortcutKeys();
            FocusTextBox();
        }

        private void InitializeShortcutKeys()
        {
            try
            {
                // Existing bindings are cleared so the command bindings match the current shortcut
                // settings.
                CommandBindings.Clear();
                AddShorcut("Start", StartButton, Start_Click);
                AddShorcut("Stop", StopButton, StopButton_Click);
                AddShorcut("Help", HelpButton, HelpButton_Click);
                AddShorcut("Options", OptionsButton, OptionsButton_Click);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void AddShorcut(string shortcut, Control control, ExecutedRoutedEventHandler executed)
        {
            try
            {
                // A null gesture means no shortcut is configured for this name, so no command,
                // binding or tooltip text is added.
                if (ShortcutUtils.GetGesture(shortcut) != null)
                {
                    RoutedCommand command = new RoutedCommand();
                    KeyGesture gesture = ShortcutUtils.GetGesture(shortcut);
                    command.InputGestures.Add(gesture);
                    // CanExecute reports the target control's IsEnabled, so the shortcut follows
                    // the enabled state of its button.
                    CommandBindings.Add(new CommandBinding(command, executed, (sender, e) => { e.CanExecute = control.IsEnabled; }));
                    // Dictionary.Add throws if the gesture is already present; the catch below
                    // shows that error.
                    _keyCommands.Add(gesture, command);
                    // Appends the gesture's display text for the current culture, so a tooltip
                    // "Start" with a gesture of Ctrl+S becomes "Start Ctrl+S"; a null tooltip
                    // gives a text that begins with a space.
                    control.ToolTip = control.ToolTip?.ToString() + " " + gesture.GetDisplayStringForCulture(CultureInfo.CurrentCulture);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Converts a Windows Forms key code to a WPF Key through its virtual-key value and runs
        /// the same gesture lookup; any conversion error counts as not handled.
        /// </summary>
        private bool HandleKeyDown(System.Windows.Forms.Keys winKey)
        {
            try
            {
                Key key = KeyInterop.KeyFromVirtualKey((int)winKey);
                return HandleKeyDown(key);
            }
            catch
            {
                return false;
            }
        }

        private bool HandleKeyDown(Key key)
        {
            try
            {
                foreach (KeyGesture gesture in _keyCommands.Keys)
                {
                    // A gesture matches only when the key and the exact current modifier set are
                    // equal, so Ctrl+Shift+S does not fire a Ctrl+S shortcut.
                    if (gesture.Key == key && gesture.Modifiers == Keyboard.Modifiers)
                    {
                        // Runs the command with the window as target, where its CommandBinding is
                        // registered; returning true lets the caller mark the key as handled.
                        _keyCommands[gesture].Execute(0, this);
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

        private void SetProperties()
        {
            // Game settings
            _keySound = Properties.Settings.Default.GamesTypeSound;
            _runTimeMeasures = Properties.Settings.Default.GamesRuntimeMeasures;
            // Font size and centered alignment affect PositionCaret, which expects the text to be
            // centered in the box.
            typeTextBox.FontSize = Properties.Settings.Default.GamesTypingFontSize;
            typeTextBox.TextAlignment = System.Windows.TextAlignment.Center;
        }

        private void LoadLogo()
        {
            try
            {
                // A blank LogoText keeps the text the XAML set.
                if (!string.IsNullOrWhiteSpace(Properties.Settings.Default.LogoText))
                {
                    logoTextBlock.Text = Properties.Settings.Default.LogoText;
                }

                string logoFilePath = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");
                // The image is loaded from the app data folder only when the file exists and the
                // DeleteLogo setting is off; otherwise the current image is kept.
                if (File.Exists(logoFilePath) && !Properties.Settings.Default.DeleteLogo)
                {
                    BitmapImage bitmap = new BitmapImage(new Uri(logoFilePath));
                    logoImage.Source = bitmap;
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        // Loads all different lesson types into lessons Combobox.
        private void LoadLessons()
        {
            try
            {
                // Lessons come from the course's location; the game list comes from the game
                // control, and each selection is reset to the first entry.
                _section = new GamesSection(_courseItem.Location);
                lessonsComboBx.ItemsSource = _section.Lessons;
                lessonsComboBx.SelectedIndex = 0;
                gamessComboBx.ItemsSource = gameControl.GameList;
                gamessComboBx.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                // Failures are reported as critical with a localized "Unable to load Lessons" text
                // followed by the exception message.
                string msg = AppUtils.GetLocalString("UnableToLoad", "Unable to load") + " " + AppUtils.GetLocalString("StrLessons", "Lessons");
                MessageView.Show(this, msg + Environment.NewLine + ex.Message, MessageTypes.Critical);
            }
        }

        private void LoadLesson()
        {
            try
            {
                // With no lesson selected (for example an empty lesson list) nothing is loaded and
                // _lesson keeps its previous value.
                if (lessonsComboBx.SelectedItem == null)
                {
                    return;
                }

                // LoadGame reads _lesson.LessonText, so the lesson must be set before the game is
                // loaded.
                _lesson = (GameLesson)lessonsComboBx.SelectedItem;
                LoadGame();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        // Initialize game to start typing.
        private void LoadGame()
        {
            try
            {
                if (gamessComboBx.SelectedItem == null)
                {
                    return;
                }

                // Game list entries are name and image pairs; only the name is passed to the game
                // control to pick the game.
                KeyValuePair<string, BitmapImage> pair = (KeyValuePair<string, BitmapImage>)gamessComboBx.SelectedItem;
                gameControl.LoadGame(pair.Key, _lesson.LessonText);
                gameControl.ResizeGame();
                // The new game takes the speed from the current wheel angle, so a restored or
                // adjusted speed carries over when the game or lesson changes.
                gameControl.SetSpeed360(SpeedWheelControl.Angle);
                typeTextBox.Text = string.Empty;

                // A reload while the start toggle is checked starts the new game at once;
                // otherwise it waits for Start.
                if (StartButton.IsChecked == true)
                {
                    gameControl.Start();
                }

                SetCaret();
                FocusTextBox();
            }
            catch (Exception ex)
            {
                string msg = AppUtils.GetLocalString("UnableToLoad", "Unable to load") + " " + AppUtils.GetLocalString("StrGames", "Games");
                MessageView.Show(this, msg + Environment.NewLine + ex.Message, MessageTypes.Critical, true);
            }
        }

        /// <summary>
        /// The game control supplies the caret shape as path markup; with the drawn caret disabled,
        /// the text box's own caret is shown in black instead.
        /// </summary>
        private void SetCaret()
        {
            try
            {
                if (_animCaret)
                {
                    Caret.Data = Geometry.Parse(gameControl.CaretData);
                }
                else
                {
                    Caret.Visibility = Visibility.Collapsed;
                    typeTextBox.CaretBrush = System.Windows.Media.Brushes.Black;
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        public void HighlightKey()
        {
        }

        private void FocusTextBox()
        {
            if (typeTextBox != null && typeTextBox.Visibility == Visibility.Visible)
            {
                // Focus is deferred to ContextIdle so it happens after pending layout and input
                // work, such as a combo box or dialog giving up focus, and is not taken back at
                // once.
                Dispatcher.BeginInvoke((Action)(() => { typeTextBox.Focus(); }), DispatcherPriority.ContextIdle);
            }
        }

        private void SaveProperties()
        {
            try
            {
                SaveScores();
                // Writes the same course|game|lesson|angle form that InitializeProperties reads
                // back; the angle uses the current culture.
                Properties.Settings.Default.GamesCurrent = _courseItem.Name + "|" +
                    gamessComboBx.SelectedIndex.ToString() + "|" + lessonsComboBx.SelectedIndex.ToString() + "|" + SpeedWheelControl.Angle.ToString();
                Properties.Settings.Default.Save();
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        private void SaveScores()
        {
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// checkStatus syncs the start toggle to checked; StartButton_Click passes false because
        /// the toggle is already checked there.
        /// </summary>
        private void Start(bool checkStatus = true)
        {
            try
            {
                gameControl.Start();
                FocusTextBox();

                if (checkStatus)
                {
                    if (StartButton.IsChecked == false)
                    {
                        StartButton.IsChecked = true;
                    }
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        private void Pause()
        {
            try
            {
                gameControl.Pause();
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// checkStatus syncs the start toggle to unchecked, so a later reload in LoadGame does not
        /// start the game again.
        /// </summary>
        private void Stop(bool checkStatus = true)
        {
            try
            {
                gameControl.Stop();

                if (checkStatus)
                {
                    if (StartButton.IsChecked == true)
                    {
                        StartButton.IsChecked = false;
                    }
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        // Positions caret to current input mark.
        private void PositionCaret()
        {
            try
            {
                if (_animCaret)
                {
                    // Takes the top-left of the character at the caret index as the drawn caret's
                    // position on its canvas.
                    Point caretPoint1 = typeTextBox.GetRectFromCharacterIndex(typeTextBox.CaretIndex).Location;
                    // An X below 5 is moved to just right of the center, matching centered text;
                    // with a width of 400 the caret is placed at X 205.
                    if (caretPoint1.X < 5)
                    {
                        caretPoint1 = new Point(typeTextBox.ActualWidth / 2d + 5, caretPoint1.Y);
                    }
                    // Keeps the caret inside the box; an infinite X, as from an empty rectangle
                    // before layout, is also clamped to the width here.
                    if (caretPoint1.X > typeTextBox.ActualWidth)
                    {
                        caretPoint1 = new Point(typeTextBox.ActualWidth, caretPoint1.Y);
                    }
                    // Infinite coordinates are skipped so the caret keeps its last position on
                    // that axis.
                    if (!double.IsInfinity(caretPoint1.X))
                    {
                        Canvas.SetLeft(Caret, caretPoint1.X);
                    }

                    if (!double.IsInfinity(caretPoint1.Y))
                    {
                        Canvas.SetTop(Caret, caretPoint1.Y);
                    }
                }
            }
            catch
            {
                // Any failure switches to the text box's black caret for the rest of the session,
                // since _animCaret is not set back to true.
                _animCaret = false;
                Caret.Visibility = Visibility.Collapsed;
                typeTextBox.CaretBrush = System.Windows.Media.Brushes.Black;
            }
        }

        private void ShowDuration()
        {
            try
            {
                // A zero duration is skipped so the display keeps its last value; for example 65
                // seconds shows as 00:01:05.
                if (gameControl.Game.Duration != TimeSpan.Zero)
                {
                    timeTakenDigitalControl.Text =  gameControl.Game.Duration.ToString(@"hh\:mm\:ss");
                }
            }
            catch
            {
            }
        }

        // Restores the window to normal size or maximizes the window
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
        /// Drags the window, or toggles its size on a double click.
        /// </summary>
        /// <param name="e">Mouse data received from MouseDown event.</param>
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // DragMove needs the left button held down, which this check ensures; a double click
            // toggles maximized instead.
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
        #endregion

        #region Event Handlers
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
            this.Close();
        }

        // Shows the popup menu when the left mouse button is down.
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            // The menu is the one attached to the sender in XAML; without one the click does
            // nothing.
            ContextMenu cm = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (cm == null)
            {
                return;
            }
            cm.Placement = PlacementMode.Bottom;
            cm.PlacementTarget = sender as UIElement;
            cm.IsOpen = true;
        }

        // Shows the popup menu when the mouse click is released.
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            // Marks the event handled so the mouse-up goes no further up the tree after the menu
            // is opened.
            e.Handled = true;
        }

        private void OptionsButton_Click(object sender, RoutedEventArgs e)
        {
            OptionsView optionsView = new OptionsView(OptionsViewTabs.Games) { Owner = this };
            // Settings are re-read only when the dialog returns true; other results keep the
            // current values.
            if (optionsView.ShowDialog() == true)
            {
                SetProperties();
            }
        }

        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            HelpView.ShowHelp("Typing Games");
        }

        private void AboutButton_Click(object sender, RoutedEventArgs e)
        {
        }

        private void ProgressButton_Click(object sender, RoutedEventArgs e)
        {
        }

        private void TypeTextBox_GotFocus(object sender, RoutedEventArgs e)
        {
            try
            {
                // The drawn caret is shown only while animated, and PositionCaret moves it to the
                // current caret index.
                if (_animCaret)
                {
                    Caret.Visibility = Visibility.Visible;
                }

                PositionCaret();
                HighlightKey();
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        private void TypeTextBox_LostFocus(object sender, RoutedEventArgs e)
        {
            // The drawn caret is hidden whenever the text box loses focus; GotFocus shows it
            // again.
            Caret.Visibility = Visibility.Collapsed;
        }

        private void TypeTextBox_SelectionChanged(object sender, EventArgs e)
        {
            try
            {
                HighlightKey();
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        private void TypeTextBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // NumLock is ignored entirely: no shortcut lookup and no key sound.
                if (e.Key == Key.NumLock)
                {
                    return;
                }

                // A matching shortcut marks the key handled so the text box does not also type it;
                // the key sound plays for every other key, shortcuts included.
                e.Handled = HandleKeyDown(e.Key);
                MediaUtils.PlayType(_keySound);
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        private void TypeTextBox_PreviewKeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.Key == Key.NumLock)
                {
                    return;
                }

                // Runs on key-up, so the text already holds the typed character; when the game
                // accepts the text as a word, the box is cleared for the next word.
                if (gameControl.WordTest(typeTextBox.Text))
                {
                    typeTextBox.Text = string.Empty;
                    typeTextBox.Focus();
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        private void TypeTextBox_SelectionChanged(object sender, RoutedEventArgs e)
        {
            try
            {
                PositionCaret();
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        private void TypeTextBox_TextInput(object sender, TextCompositionEventArgs e)
        {
        }

        private void SelectLessonText(TextPointer textPosition)
        {
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                InitializeProperties();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        // Window needs manual resizing.
        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // The game layout does not follow the window size by itself, so it is resized here.
            gameControl.ResizeGame();
            // Moving focus away and back makes the text box raise GotFocus again, which
            // repositions the drawn caret for the new size.
            lessonsComboBx.Focus();
            typeTextBox.Focus();
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                if (gameControl != null)
                {
                    // The game is stopped before saving, and any exception is swallowed so it does
                    // not escape the close.
                    gameControl.Stop();
                }

                SaveProperties();

                if (this != null)
                {
                    // Clears the shortcut bindings and detaches the owner window before the window
                    // goes away.
                    CommandBindings.Clear();
                    Owner = null;
                }
            }
            catch
            {
            }
        }

        private void Window_Closed(object sender, EventArgs e)
        {
            try
            {
                if (gameControl != null)
                {
                    gameControl.Stop();
                }
            }
            catch
            {
            }
        }

        private void GameComboBx_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                LoadGame();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void LessonsComboBx_SelectionChanged(object sender, SelectionChangedEventArgs e)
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

        private void TypeTextBox_TextChanged(object sender, EventArgs e)
        {
        }
        #endregion

        #region Menu Events
        private void StopButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Stop();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Used by the keyboard shortcut, which does not click the toggle itself, so the toggle is
        /// flipped here before running the same start or pause logic.
        /// </summary>
        private void Start_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (StartButton.IsChecked == true)
                {
                    StartButton.IsChecked = false;
                }
                else
                {
                    StartButton.IsChecked = true;
                }

                StartButton_Click(sender, e);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void StartButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The toggle's new state decides the action: checked starts or resumes, unchecked
                // pauses rather than stopping.
                if (StartButton.IsChecked == true)
                {
                    Start(false);
                }
                else
                {
                    Pause();                    
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        #endregion

        #region Game Events
        private void GameControl_GameEvent(object sender, GameEventArgs e)
        {
            try
            {
                // Any end state clears the typed text and asks whether to restart; Yes starts
                // again and any other answer stops the game and unchecks the start toggle.
                if (e.GameStatuse == GameStatuses.Finished || e.GameStatuse == GameStatuses.Won || e.GameStatuse == GameStatuses.Lost)
                {
                    typeTextBox.Text = string.Empty;
                    string msg = e.Message + Environment.NewLine +
                        AppUtils.GetLocalString("StrDoYouWantRestart", "Do you want to restart") + "?";
                    // A Yes restarts the game; any other result stops it and unchecks
                    // the toggle.
                    if (MessageView.Show(this, msg, MessageTypes.Question) == MessageResults.Yes)
                    {
                        Start();
                    }
                    else
                    {
                        Stop();
                    }
                }
                else if (e.GameStatuse == GameStatuses.Score)
                {
                    // Score comes from the event; WPM and KPM are read from the running game, and
                    // the elapsed time is refreshed with them.
                    this.scoreMeter.CurrentValue = e.Score;
                    this.wpmMeter.CurrentValue = gameControl.Game.WPM;
                    this.kpmMeter.CurrentValue = gameControl.Game.KPM;
                    ShowDuration();
                }
                else if (e.GameStatuse == GameStatuses.Clear)
                {
                    // An empty message clears the box; otherwise the typed text is kept while it
                    // is still the start of the message and of some word in WordList. For example
                    // "ca" with words cat and dog stays, while "cx" with the same words is
                    // cleared.
                    if (e.Message == string.Empty)
                    {
                        typeTextBox.Text = string.Empty;
                    }
                    else if (e.Message.StartsWith(typeTextBox.Text))
                    {
                        foreach (string word in e.WordList)
                        {
                            if (word.StartsWith(typeTextBox.Text))
                            {
                                typeTextBox.Focus();
                                // Returns early so the typed prefix is kept when some word still
                                // starts with it.
                                return;
                            }
                        }

                        typeTextBox.Text = string.Empty;
                    }
                }

                typeTextBox.Focus();
            }
            catch (Exception ex)
            {
                // Any error while handling a game event stops the game and unchecks the start
                // toggle before the error is shown.
                Stop();
                MessageView.Show(this, ex);
            }
        }

        private void SpeedWheelControl_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            try
            {
                // The speed is applied only when the mouse button is released on the wheel, so
                // turning it does not change the game until then.
                gameControl.SetSpeed360(SpeedWheelControl.Angle); 
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }
        #endregion
    }
}
