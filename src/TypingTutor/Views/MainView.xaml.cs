/*
 * Runs the application's main window. On load it restores the window's size and position, applies
 * settings to the controls and keyboard shortcuts, picks a starting user and may show a welcome
 * window. Each feature button or shortcut calls an Open method, which checks the selected user,
 * course and keyboard where the feature needs them. Many of these record the learning section and
 * open a child window through OpenChildWindow, which hides this window until the child's Closing
 * event shows it again. User choice, window geometry and usage counts live in the application
 * settings and are saved on close. Accepting options that change theme or language, or that reset,
 * replaces this window with a new one built in reload mode.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Imaging;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    public partial class MainView
    {
        /// <summary>
        /// Name returned by UserUtils.GetCurrentWindowsUser during LoadUser. When it is not blank,
        /// picking a different user in the combo box asks for confirmation and logs the switch.
        /// </summary>
        private string _windowsUser;
        /// <summary>
        /// True only while a constructor runs. SelectionChanged returns before the Windows-user
        /// check while it is set, so no prompt appears during construction.
        /// </summary>
        private readonly bool _loading;
        /// <summary>
        /// Set just before the selection handler reverts the combo box to the previous user. The
        /// SelectionChanged event raised by that revert then returns without asking again, and
        /// clears the flag.
        /// </summary>
        private bool _isSlecting;
        /// <summary>
        /// Handed to LoadUser from Window_Loaded. When true, the saved user is restored before the
        /// Windows user is tried.
        /// </summary>
        private readonly bool _isReload;
        /// <summary>
        /// Copied from the FocusSound setting in SetProperties and passed to MediaUtils.PlayButton
        /// on every hover. A changed setting takes effect once options are accepted and
        /// SetProperties runs again.
        /// </summary>
        private bool _focusSound = true;

        /// <summary>
        /// Normal startup constructor. Language and theme are applied before InitializeComponent,
        /// so both are in place when the window's markup is loaded.
        /// </summary>
        public MainView()
        {
            _loading = true;
            SetLanguage();
            SetTheme();
            InitializeComponent();
            _isReload = false;
            _loading = false;
        }

        /// <summary>
        /// Used by OpenOptions to rebuild the window after a theme, language or reset change.
        /// isReload makes LoadUser prefer the previously selected user.
        /// </summary>
        public MainView(bool isReload)
        {
            _loading = true;
            SetLanguage();
            SetTheme();
            InitializeComponent();
            _isReload = isReload;
            _loading = false;
        }

        /// <summary>
        /// Runs from Window_Loaded. It restores the saved geometry, clamps it to the screen,
        /// applies settings to controls, then lets LogUtils manage its log. IsReset is cleared
        /// here, so OpenOptions rebuilds for a reset only if something sets it again after this
        /// window loads.
        /// </summary>
        private void InitializeProperties()
        {
            try
            {
                AppUtils.IsReset = false;
                SetInitialWindowSize();
                NormaliseWindow();
                SetProperties();                
                LogUtils.ManageLog();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Pushes settings into the controls. It runs on load and again after the options dialog is
        /// accepted, so each branch sets both the visible and the hidden state.
        /// </summary>
        private void SetProperties()
        {
            LoadLogo();
            _focusSound = Properties.Settings.Default.FocusSound;
            try
            {
                // The update menu is shown only for a direct install. An error from that check is
                // logged and the remaining settings still apply.
                if (AppUtils.IsDirectInstall())
                {
                    updateMenu.Visibility = Visibility.Visible;
                }
            }
            catch (Exception e)
            {
                LogUtils.Log(e);
            }

            if(Properties.Settings.Default.ExamDesignerVisible)
            {
                ExamButton.Visibility = Visibility.Visible;
            }
            else
            {
                ExamButton.Visibility = Visibility.Collapsed;
            }
            if(Properties.Settings.Default.CourseDesignerVisible)
            {
                CourseButton.Visibility = Visibility.Visible;
            }
            else
            {
                CourseButton.Visibility = Visibility.Collapsed;
            }
            if (Properties.Settings.Default.KeyboardDesignerVisible)
            {
                KeyboardButton.Visibility = Visibility.Visible;
            }
            else
            {
                KeyboardButton.Visibility = Visibility.Collapsed;
            }
            // The separator before the designer buttons is hidden only when all three designer
            // buttons are collapsed. With any one of them visible, it stays.
            if(ExamButton.Visibility == Visibility.Collapsed && CourseButton.Visibility == Visibility.Collapsed && KeyboardButton.Visibility == Visibility.Collapsed)
            {
                designersSeperatorGrid.Visibility = Visibility.Collapsed;
            }
            else
            {
                designersSeperatorGrid.Visibility = Visibility.Visible;
            }

            // Empty text when no course or keyboard is selected. ValidateSelection later stops the
            // features that need them.
            if (CourseUtils.SelectedCourse!= null)
            {
                courseTextBlock.Text = CourseUtils.SelectedCourse.LocalName;
            }
            else
            {
                courseTextBlock.Text = String.Empty;
            }
            if (KeyboardUtils.SelectedKeyboard != null)
            {
                keyboardTextBlock.Text  = KeyboardUtils.SelectedKeyboard.LocalName;
            }
            else
            {
                keyboardTextBlock.Text = String.Empty;
            }            
            // Rebuilt on each call, so shortcut changes made in options take effect without a
            // restart.
            InitializeShortcutKeys();
        }

        /// <summary>
        /// Picks the starting user in a fixed order. On reload it uses the saved user; otherwise it
        /// tries the current Windows user if that user exists, then the saved user, and finally
        /// adds an "Anonymous" user and selects the first item. Each match sets SelectedItem, which
        /// raises SelectionChanged and so updates UserUtils.SelectedUser.
        /// </summary>
        private void LoadUser(bool isReload = false)
        {
            try
            {
                PopulateUsers();

                UserUtils.AddFirstUser();

                if (isReload && !String.IsNullOrWhiteSpace(Properties.Settings.Default.SelectedUser) && UserUtils.IsUserExists(Properties.Settings.Default.SelectedUser))
                {
                    userComboBox.SelectedItem = UserUtils.GetUser(Properties.Settings.Default.SelectedUser);
                    return;
                }
                else
                {
                    _windowsUser = UserUtils.GetCurrentWindowsUser();
                    if (!string.IsNullOrEmpty(_windowsUser) && UserUtils.IsUserExists(_windowsUser))
                    {
                        userComboBox.SelectedItem = UserUtils.GetUser(_windowsUser);
                        return;
                    }
                    if (!String.IsNullOrWhiteSpace(Properties.Settings.Default.SelectedUser) && UserUtils.IsUserExists(Properties.Settings.Default.SelectedUser))
                    {
                        userComboBox.SelectedItem = UserUtils.GetUser(Properties.Settings.Default.SelectedUser);
                        return;
                    }

                    // Reached only when neither the Windows user nor the saved user exists.
                    AddUser("Anonymous", UserTypes.User);
                    SetFistUser();
                }

            }
            catch (Exception ex)
            {
                // On any failure the first listed user is still selected, so a user is available
                // whenever the list loaded.
                MessageView.Show(this, ex);
                SetFistUser();
            }
        }
     
        /// <summary>
        /// Loads the user list and binds it. If loading fails, the combo box is bound to whatever
        /// UserUtils.Users holds at that point.
        /// </summary>
        private void PopulateUsers()
        {
            try
            {
                UserUtils.LoadUsers();
                SetUsers();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
                userComboBox.ItemsSource = UserUtils.Users;
            }
        }

        /// <summary>
        /// Rebinds the combo box to UserUtils.Users while keeping the current selection.
        /// </summary>
        private void SetUsers()
        {
            try
            {
                UserItem target = null;
                if (userComboBox.ItemsSource != null && userComboBox.SelectedItem != null)
                {
                    target = userComboBox.SelectedItem as UserItem;
                }
                // Setting ItemsSource to null first forces the combo box to rebuild even when
                // UserUtils.Users is the same collection instance with changed contents.
                userComboBox.ItemsSource = null;
                userComboBox.ItemsSource = UserUtils.Users;
                // Clearing ItemsSource drops the selection, so the remembered item is put back.
                // Both changes pass through UserComboBox_SelectionChanged and update
                // UserUtils.SelectedUser.
                if(target != null)
                {
                    userComboBox.SelectedItem = target;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
                userComboBox.ItemsSource = UserUtils.Users;
            }
        }

        /// <summary>
        /// Selects the first user when there is one. An empty list leaves the selection unchanged.
        /// </summary>
        private void SetFistUser()
        {
            try
            {
                if (UserUtils.Users.Count > 0)
                {
                    userComboBox.SelectedItem = UserUtils.Users[0];
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Prompts for a user id. A null, empty or whitespace entry adds nothing.
        /// </summary>
        private void OpenAddUser()
        {
            string inputUser = InputView.Show(this, AppUtils.GetLocalString("StrEnterUserId", "Enter User Id"), false);

            if (!string.IsNullOrWhiteSpace(inputUser))
            {
                AddUser(inputUser, UserTypes.User);
            }
        }      

        /// <summary>
        /// Defaults to UserTypes.System, though both callers here pass UserTypes.User. If saving
        /// fails, the error is toasted and the user is added without saving. In that case the combo
        /// box is not rebound.
        /// </summary>
        private void AddUser(string user,UserTypes userType = UserTypes.System)
        {
            try
            {
                UserUtils.AddUser(user, userType);
                SetUsers();
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
                UserUtils.AddUserNoSave(user, userType);
            }
        }

        /// <summary>
        /// Sets the logo text and image. A non-blank LogoText setting wins; otherwise the localized
        /// title is used unless the text already equals "Typing Tutor". The image is Logo.png under
        /// the app data folder's Resources\Images. When the DeleteLogo setting is on, that file is
        /// removed and the ImgYourLogo resource is shown instead.
        /// </summary>
        private void LoadLogo()
        {
            try
            {         
                if (!String.IsNullOrWhiteSpace(Properties.Settings.Default.LogoText))
                {
                    logoTextBlock.Text = Properties.Settings.Default.LogoText;
                }
                else if (logoTextBlock.Text != "Typing Tutor")
                {
                    string instLogo = AppUtils.GetLocalString("StrInstTitle", "Typing Tutor");
                    logoTextBlock.Text = instLogo;
                }

                string logoImagePath = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");

                if (File.Exists(logoImagePath))
                {
                    if (Properties.Settings.Default.DeleteLogo)
                    {
                        try
                        {
                            // The image source is detached before the delete, so the control no
                            // longer refers to the file.
                            logoImage.Source = null;
                            File.Delete(logoImagePath);
                            // The flag is cleared only after a successful delete, so a failed
                            // delete is tried again on the next load.
                            Properties.Settings.Default.DeleteLogo = false;
                        }
                        catch (Exception ex)
                        {
                            LogUtils.Log(ex);
                        }

                        // If the resource is not found, the image stays empty.
                        object srcObj = TryFindResource("ImgYourLogo");
                        if (srcObj != null)
                        {
                            logoImage.Source = null;
                            BitmapImage btm = (BitmapImage)srcObj;
                            logoImage.Source = btm;
                        }
                        // A second delete attempt for the case where the first one failed. Its
                        // errors are ignored.
                        if (File.Exists(logoImagePath))
                        {
                            try
                            {
                                File.Delete(logoImagePath);
                                Properties.Settings.Default.DeleteLogo = false;
                            }
                            catch
                            {

                            }
                        }
                    }
                    else
                    {
                        // Without DeleteLogo the file is shown as it is. When no file exists at
                        // all, the image from the markup stays.
                        BitmapImage src = new BitmapImage(new Uri(logoImagePath));
                        logoImage.Source = src;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Binds each configured keyboard shortcut to its feature handler. Existing bindings are
        /// cleared first because this runs again every time SetProperties does.
        /// </summary>
        private void InitializeShortcutKeys()
        {
            try
            {              
                CommandBindings.Clear();

                AddShorcut("Typing Lessons", LessonsButton, lessonsMenu, LessonsButton_Click);
                AddShorcut("Typing Practice", PracticeButton, practiceMenu, PracticeButton_Click);
                AddShorcut("Typing Tests", TestsButton, testsMenu, TestsButton_Click);
                AddShorcut("Typing Games", GamesButton, gamesMenu, GamesButton_Click);
                AddShorcut("Kids Typing", KidsButton, kidsMenu, KidsButton_Click);
                AddShorcut("Numeric Typing", NumericButton, numericMenu, NumericButton_Click);
                AddShorcut("Exam", ExamButton, examMenu, ExamButton_Click);
                AddShorcut("Course", CourseButton, courceMenu, CourseButton_Click);
                AddShorcut("Keyboard", KeyboardButton, keyboardMenu, KeyboardButton_Click);
                // The virtual keyboard has no main button, so its shortcut is never disabled by a
                // button state.
                AddShorcut("Virtual", null, virtualMenu, VirtualButton_Click);
                AddShorcut("Certification", certificationButton, certificateMenu, CertificateButton_Click);
                AddShorcut("Help", HelpButton, helpMenu, HelpButton_Click);
                AddShorcut("Options", OptionsButton, optionsMenu, OptionsButton_Click);
                AddShorcut("About", AboutButton, aboutMenu, AboutButton_Click);
                AddShorcut("Progress", ProgressButton, progressMenu, ProgressButton_Click);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);

            }
        }

        /// <summary>
        /// Looks up a gesture by name. When one exists, a new RoutedCommand is created for it,
        /// bound to the handler, and its display text becomes the tooltip and menu gesture text. A
        /// name with no gesture adds nothing. The command can execute only while the button is
        /// enabled, so disabling a button also blocks its shortcut; a null button never blocks it.
        /// </summary>
        private void AddShorcut(string shortcut, Button button, MenuItem menuItem, ExecutedRoutedEventHandler executed)
        {
            try
            {
                if (ShortcutUtils.GetGesture(shortcut) != null)
                {
                    RoutedCommand routedCommand = new RoutedCommand();
                    KeyGesture gesture = ShortcutUtils.GetGesture(shortcut);
                    routedCommand.InputGestures.Add(gesture);
                    CommandBindings.Add(new CommandBinding(routedCommand, executed, (sender, e) => { e.CanExecute = button == null || button.IsEnabled; }));

                    if (button != null)
                    {
                        button.ToolTip = gesture.GetDisplayStringForCulture(CultureInfo.CurrentCulture);
                    }
                    if (menuItem != null)
                    {
                        menuItem.InputGestureText = gesture.GetDisplayStringForCulture(CultureInfo.CurrentCulture);
                        menuItem.ToolTip = gesture.GetDisplayStringForCulture(CultureInfo.CurrentCulture);
                    }
                }
            }
            catch  (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Applies the saved language through the App object. A blank setting leaves the current
        /// language unchanged.
        /// </summary>
        private void SetLanguage()
        {
            try
            {
                if (!String.IsNullOrWhiteSpace(Properties.Settings.Default.Language))
                {
                    (Application.Current as App).ChangeLanguage(Properties.Settings.Default.Language);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Finds the theme whose name equals the saved setting. When none matches, Theme.Original
        /// is applied.
        /// </summary>
        private void SetTheme()
        {
            try
            {
                Theme theme = Theme.Original;
                foreach (ThemeItem themeItem in AppUtils.Themes)
                {
                    if (themeItem.Name == Properties.Settings.Default.SelectedTheme)
                    {
                        theme = themeItem.Theme;
                        break;
                    }
                }
                (Application.Current as App).ChangeTheme(theme);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Restores the saved size and position only when they look usable. Width and height must
        /// be positive and below the screen size: 1024x700 on a 1920x1080 screen is kept, while 0x0
        /// is ignored. Left and top must be non-negative and under screen width or height minus 20,
        /// so a saved left of 1910 on a screen 1920 wide is dropped.
        /// </summary>
        private void SetInitialWindowSize()
        {
            try
            {
                double width = Properties.Settings.Default.MainWindowWidth;
                double height = Properties.Settings.Default.MainWindowHeight;

                if (width > 0 && height > 0 && width < SystemParameters.FullPrimaryScreenWidth && height < SystemParameters.PrimaryScreenHeight)
                {
                    Width = Properties.Settings.Default.MainWindowWidth;
                    Height = Properties.Settings.Default.MainWindowHeight;
                }
                double left = Properties.Settings.Default.MainWindowLeft;
                double top = Properties.Settings.Default.MainWindowTop;

                if (left >= 0 && top >= 0 && left < SystemParameters.FullPrimaryScreenWidth - 20 && top < SystemParameters.PrimaryScreenHeight - 20)
                {
                    Left = Properties.Settings.Default.MainWindowLeft;
                    Top = Properties.Settings.Default.MainWindowTop;
                }
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
            }
        }

        /// <summary>
        /// Keeps a normal-state window within bounds. A side larger than the screen becomes screen
        /// size minus 20, so 2000 wide on a 1920 screen becomes 1900. A width under 200 becomes 640
        /// and a height under 200 becomes 480, each on its own. Maximized or minimized windows are
        /// left alone.
        /// </summary>
        private void NormaliseWindow()
        {
            try
            {
                if (WindowState == WindowState.Maximized || WindowState == WindowState.Minimized)
                {
                    return;
                }

                if (Width > SystemParameters.PrimaryScreenWidth)
                {
                    Width = SystemParameters.PrimaryScreenWidth - 20;
                }
                if (Height > SystemParameters.PrimaryScreenHeight)
                {
                    Height = SystemParameters.PrimaryScreenHeight - 20;
                }
                if (Width < 200)
                {

                    Width = 640;
                }
                if (Height < 200)
                {
                    Height = 480;
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Stores the current size and position only for a normal window whose actual size is
        /// positive and smaller than the screen. A maximized or minimized state therefore never
        /// overwrites the stored geometry.
        /// </summary>
        private void SetSizeProperties()
        {
            try
            {
                if (WindowState != WindowState.Maximized && WindowState != WindowState.Minimized && ActualWidth > 0 && ActualHeight > 0 && ActualWidth < SystemParameters.FullPrimaryScreenWidth && ActualHeight < SystemParameters.PrimaryScreenHeight)
                {
                    Properties.Settings.Default.MainWindowWidth = ActualWidth;
                    Properties.Settings.Default.MainWindowHeight = ActualHeight;
                    Properties.Settings.Default.MainWindowLeft = Left;
                    Properties.Settings.Default.MainWindowTop = Top;
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Writes geometry, the selected user name and the usage counter, then saves the settings.
        /// The counter restarts at 1 when the stored version differs from AppUtils.GetVersion, and
        /// otherwise rises by one per call. OpenAutoReview reads both values. A failed save is
        /// reported as a critical message.
        /// </summary>
        private void SaveProperties()
        {
            try
            {
                SetSizeProperties();

                if (UserUtils.SelectedUser!=null)
                {
                    Properties.Settings.Default.SelectedUser = UserUtils.SelectedUser.Name;
                }

                if(Properties.Settings.Default.ApplicationVersion != AppUtils.GetVersion())
                {
                    Properties.Settings.Default.ApplicationVersion = AppUtils.GetVersion();
                    Properties.Settings.Default.ApplicationUsageCount = 1;
                }
                else
                {
                    Properties.Settings.Default.ApplicationUsageCount++;
                }

                try
                {
                    Properties.Settings.Default.Save();
                }
                catch (Exception ex)
                {

                    string alert = (AppUtils.GetLocalString("StrUnableToSave", "Unable to save")) + " " + (AppUtils.GetLocalString("StrProperties", "Properties"));
                    MessageView.Show(this, alert + Environment.NewLine + ex.Message, MessageTypes.Critical, true);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Collects one line for each missing course, keyboard or user and shows them together. It
        /// returns true only when all three are set; with no course and no user, for example, the
        /// alert has two lines and the caller stops.
        /// </summary>
        private bool ValidateSelection()
        {
            string alert = String.Empty;
            if (CourseUtils.SelectedCourse == null)
            {
                alert += AppUtils.GetLocalString("StrSelectCourseInOptions", "Please select course in options") + Environment.NewLine;
            }
            if (KeyboardUtils.SelectedKeyboard == null)
            {
                alert += AppUtils.GetLocalString("StrSelectKeyboardInOptions", "Please select keyboard in options") + Environment.NewLine;
            }
            if (UserUtils.SelectedUser == null)
            {
                alert += AppUtils.GetLocalString("StrSelectUser", "Please select or enter user") + Environment.NewLine;
            }
            if (!String.IsNullOrWhiteSpace(alert))
            {
                MessageView.Show(this, alert, MessageTypes.Alert);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Relies on ValidateSelection having passed, since it reads the selected course and
        /// keyboard without null checks. A course/keyboard mismatch and a keyboard/input-language
        /// mismatch each ask a question, and any answer other than Yes returns false. The voice and
        /// application-language checks that follow only show a toast and never block.
        /// </summary>
        private bool ValidateLanguage()
        {
            string alert;

            string courseLanguage = CourseUtils.SelectedCourse.Language;
            string keyboardLanguage = KeyboardUtils.SelectedKeyboard.Language;
            string appLanguage = Properties.Settings.Default.Language;
            string inputLanguage = LanguageUtils.CurrentInputLanguageName;
            
            if (courseLanguage != keyboardLanguage)
            {
                alert = AppUtils.GetLocalString("StrCourseKeyboardLanguagesDiffrent", "Course and keyboard languages are different");
                alert += Environment.NewLine + AppUtils.GetLocalString("StrSelectCorrectKeyboard", "Select correct keyboard for the course course");

                if (MessageView.Show(this, alert, MessageTypes.Question) != MessageResults.Yes)
                {
                    return false;
                }
            }
          
            if (keyboardLanguage != inputLanguage)
            {
                alert = AppUtils.GetLocalString("StrKeyboardInputLanguagesDiffrent", "Keyboard and Input languages are different");
                alert += Environment.NewLine + AppUtils.GetLocalString("StrSureContinue", "Are you sure you want to continue") + "?";

                if (MessageView.Show(this, alert, MessageTypes.Question) != MessageResults.Yes)
                {
                    return false;
                }
            }
            // With a voice present, a voice language that differs from the input language is
            // reported first. Only when those two match is the course compared with the
            // application language.
            try
            {
                VoiceItem voiceItem = SpeechUtils.GetCurrentVoiceItem();
                if (voiceItem != null)
                {
                    if (inputLanguage != voiceItem.Language )
                    {
                        alert = AppUtils.GetLocalString("StrAppSpeechLanguagesDiffrent", "Application and voice languages are different");
                        Toast.Show(alert, false);
                    } 
                    else if(courseLanguage != appLanguage)
                    {
                        alert = AppUtils.GetLocalString("StrAppCourseLanguagesDiffrent", "Application and course languages are different");
                        Toast.Show(alert, false);
                    }
                }
                else
                {
                    alert = AppUtils.GetLocalString("StrAppCourseLanguagesDiffrent", "Application and course languages are different");
                    Toast.Show(alert, false);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }

            return true;
        }

        /// <summary>
        /// Opens a feature window owned by this one at the same position, either maximized like
        /// this window or at its size. This window is then hidden. The Closing handler is attached
        /// before Show, so closing the child brings this window back through CloseChildWindow.
        /// </summary>
        private void OpenChildWindow(Window childWindow)
        {
            childWindow.Owner = this;
            childWindow.Left = Left;
            childWindow.Top = Top;

            if (WindowState == WindowState.Maximized)
            {
                childWindow.WindowState = WindowState.Maximized;
            }
            else
            {
                childWindow.Width = Width;
                childWindow.Height = Height;
            }
            
            childWindow.Closing += Child_Closing;
            childWindow.Show();
            
            Visibility = Visibility.Hidden;
        }

        /// <summary>
        /// Shows this window again, drops the child's owner and then may offer the review dialog.
        /// Visibility is restored first because OpenAutoReview returns early while the window is
        /// not visible.
        /// </summary>
        private void CloseChildWindow(Window childWindow)
        {
            Visibility = Visibility.Visible;
            if (childWindow != null)
            {
                childWindow.Owner = null;
            }
            OpenAutoReview();
        }

        /// <summary>
        /// Runs the selection and language checks, records "Lesson" as the current section and
        /// opens the lessons window. A failed check returns before anything opens.
        /// </summary>
        private void OpenLesson()
        {
            try
            {
                try
                {
                    if (!ValidateSelection())
                    {
                        return;
                    }

                    if (!ValidateLanguage())
                    {
                        return;
                    }

                    // Returning to lessons never prompts, whatever section was recorded.
                    if (Properties.Settings.Default.SelectedSection != "Lesson")
                    {
                        Properties.Settings.Default.SelectedSection = "Lesson";
                    }
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex);
                }

                LessonsView childWindow = new LessonsView(UserUtils.SelectedUser, CourseUtils.SelectedCourse, KeyboardUtils.SelectedKeyboard);

                OpenChildWindow(childWindow);

            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Runs both checks, then records "Practice" as the section. When the recorded section is
        /// "Lesson" or blank, the user is asked whether to skip lessons, and any answer other than
        /// Yes stops here. Coming from "Tests", the alert stays empty and the section becomes
        /// "Practice" with no prompt.
        /// </summary>
        private void OpenPractice()
        {
            try
            {
                try
                {
                    if (!ValidateSelection())
                    {
                        return;
                    }

                    if (!ValidateLanguage())
                    {
                        return;
                    }

                    if (Properties.Settings.Default.SelectedSection != "Practice")
                    {
                        string alert = String.Empty;
                        if (Properties.Settings.Default.SelectedSection == "Lesson" || string.IsNullOrWhiteSpace(Properties.Settings.Default.SelectedSection ))
                        {
                            alert = AppUtils.GetLocalString("StrNotCompletedBasicLessons", "You have not completed the basic lessons") +
                                                            Environment.NewLine + AppUtils.GetLocalString("StrSkipBasicLessons", "Do you want to skip lessons") + "?";

                        }

                        if (!String.IsNullOrWhiteSpace(alert))
                        {
                            if (MessageView.Show(this, alert, MessageTypes.Question) != MessageResults.Yes)
                            {
                                return;
                            }
                        }

                        Properties.Settings.Default.SelectedSection = "Practice";

                    }
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex);
                }

                PracticeView childWindow = new PracticeView(UserUtils.SelectedUser, CourseUtils.SelectedCourse, KeyboardUtils.SelectedKeyboard);

                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Follows the same pattern for tests. From "Lesson" the question mentions lessons and
        /// practice; from "Practice" it mentions only practice. A blank or other recorded section
        /// gets no question and becomes "Tests" directly.
        /// </summary>
        private void OpenTests()
        {
            try
            {
                try
                {
                    if (!ValidateSelection())
                    {
                        return;
                    }

                    if (!ValidateLanguage())
                    {
                        return;
                    }

                    if (Properties.Settings.Default.SelectedSection != "Tests")
                    {
                        string alert = String.Empty;
                        if (Properties.Settings.Default.SelectedSection == "Lesson")
                        {
                            alert = AppUtils.GetLocalString("StrNotCompletedBasicLessons", "You have not completed the basic lessons") +
                                                            Environment.NewLine + AppUtils.GetLocalString("StrSkipBasicLessonsAndPractice", "Do you want to skip lessons and practice") + "?";

                        }
                        else if (Properties.Settings.Default.SelectedSection == "Practice")
                        {
                            alert = AppUtils.GetLocalString("StrNotCompletedTypingPractice", "You have not completed the typing practice.") +
                                                            Environment.NewLine + AppUtils.GetLocalString("StrSkipTypingPractice", "Do you want to skip the practice") + "?";

                        }

                        if (!String.IsNullOrWhiteSpace(alert))
                        {
                            if (MessageView.Show(this, alert, MessageTypes.Question) != MessageResults.Yes)
                            {
                                return;
                            }
                        }

                        Properties.Settings.Default.SelectedSection = "Tests";

                    }
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex);
                }

                TestsView childWindow = new TestsView(UserUtils.SelectedUser, CourseUtils.SelectedCourse, KeyboardUtils.SelectedKeyboard);

                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Games need the selection and language checks but leave the recorded section unchanged.
        /// </summary>
        private void OpenGames()
        {
            try
            {
                try
                {
                    if (!ValidateSelection())
                    {
                        return;
                    }

                    if (!ValidateLanguage())
                    {
                        return;
                    }
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex);
                }

                GamesView childWindow = new GamesView(UserUtils.SelectedUser, CourseUtils.SelectedCourse, KeyboardUtils.SelectedKeyboard);

                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Same checks as OpenGames; the section is not changed.
        /// </summary>
        private void OpenKids()
        {
            try
            {
                try
                {
                    if (!ValidateSelection())
                    {
                        return;
                    }

                    if (!ValidateLanguage())
                    {
                        return;
                    }
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex);
                }

                KidsView childWindow = new KidsView(UserUtils.SelectedUser, CourseUtils.SelectedCourse, KeyboardUtils.SelectedKeyboard);

                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Numeric typing runs only the selection check, not the language check.
        /// </summary>
        private void OpenNumeric()
        {
            try
            {
                try
                {
                    if (!ValidateSelection())
                    {
                        return;
                    }
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex);
                }

                NumericView childWindow = new NumericView(UserUtils.SelectedUser, CourseUtils.SelectedCourse, KeyboardUtils.SelectedKeyboard);

                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Selection check only, as in OpenNumeric.
        /// </summary>
        private void OpenBlindfold()
        {
            try
            {
                try
                {
                    if (!ValidateSelection())
                    {
                        return;
                    }
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex);
                }

                BlindfoldView childWindow = new BlindfoldView(UserUtils.SelectedUser, CourseUtils.SelectedCourse, KeyboardUtils.SelectedKeyboard);
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Needs no user, course or keyboard, so it opens without any checks.
        /// </summary>
        private void OpenTypewriter()
        {
            try
            {
                TypewriterView childWindow = new TypewriterView();
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// After the selection check the more popup is closed, then the window opens as a child.
        /// </summary>
        private void OpenRapid()
        {
            try
            {
                try
                {
                    if (!ValidateSelection())
                    {
                        return;
                    }
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex);
                }

                CloseMorePopup();
                RapidView childWindow = new RapidView(UserUtils.SelectedUser, CourseUtils.SelectedCourse, KeyboardUtils.SelectedKeyboard);
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Needs only a user. The exam window is owned but not opened through OpenChildWindow, so
        /// this window stays visible and no review check follows when it closes.
        /// </summary>
        private void OpenCertification()
        {
            try
            {
                if (UserUtils.SelectedUser == null)
                {
                    string alert = AppUtils.GetLocalString("StrSelectUser", "Please select or enter user") + Environment.NewLine;
                    MessageView.Show(this, alert, MessageTypes.Alert);
                    return;
                }

                CloseMorePopup();
                new ExamView( UserUtils.SelectedUser ) 
                { 
                    Owner = this 
                }.Show();             
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Selection check only; the more popup is closed before the child opens.
        /// </summary>
        private void OpenVirtual()
        {
            try
            {
                try
                {
                    if (!ValidateSelection())
                    {
                        return;
                    }
                }
                catch (Exception ex)
                {
                    MessageView.Show(this, ex);
                }

                CloseMorePopup();
                VirtualView childWindow = new VirtualView(UserUtils.SelectedUser, CourseUtils.SelectedCourse, KeyboardUtils.SelectedKeyboard);
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Compare, typed text and typing pad tools need no selection. Each closes the more popup
        /// and opens as a child window.
        /// </summary>
        private void OpenCompare()
        {
            try
            {
                CloseMorePopup();
                CompareView childWindow = new CompareView();
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpeTypedText()
        {
            try
            {
                CloseMorePopup();
                ImageTextView childWindow = new ImageTextView();
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpenTypingPad()
        {
            try
            {
                CloseMorePopup();
                TypingPadView childWindow = new TypingPadView();
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpenMorePopup()
        {
            morePopup.IsOpen = true;
        }

        private void CloseMorePopup()
        {
            morePopup.IsOpen = false;
        }

        /// <summary>
        /// Modal dialog. OpenAutoReview returns while an about window is open.
        /// </summary>
        private void OpenAbout()
        {
            try
            {
                new AboutView() { Owner = this }.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// The update dialog opens only for a direct install, the same check SetProperties uses to
        /// show the update menu.
        /// </summary>
        private void CheckUpdate()
        {
            try
            {
                if (AppUtils.IsDirectInstall())
                {
                    new TypingTutor.views.UpdateView() { Owner = this }.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void OpenHelp()
        {
            try
            {
                HelpView.ShowHelp("Home");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpenFeedback()
        {
            try
            {
                new FeedbackView() { Owner = this }.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Places the share window at the mouse pointer, raised by its own height so it sits above
        /// the pointer. The pointer position is relative to this window, so this window's Left and
        /// Top are added. The window is not modal.
        /// </summary>
        private void OpenShare()
        {
            try
            {
                ShareView shareWindow = new ShareView();
                shareWindow.Left = this.Left + Mouse.GetPosition(this).X;
                shareWindow.Top = this.Top + Mouse.GetPosition(this).Y - shareWindow.Height;
                shareWindow.Owner = this;
                shareWindow.Show();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Same placement as OpenShare, using the follow variant of the share window.
        /// </summary>
        private void OpenFollow()
        {
            try
            {
                ShareView shareWindow = new ShareView(ShareView.ShareTypes.Follow);
                shareWindow.Left = this.Left + Mouse.GetPosition(this).X;
                shareWindow.Top = this.Top + Mouse.GetPosition(this).Y - shareWindow.Height;
                shareWindow.Owner = this;
                shareWindow.Show();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Opens the review dialog on request, passing false where OpenAutoReview passes true.
        /// </summary>
        private void OpenReview()
        {
            try
            {
                new ReviewView(false) { Owner = this }.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Offers the review dialog at random after a child window closes, once every guard passes.
        /// The setting must allow it, this window must be visible and not minimized, and the stored
        /// version must be current with a usage count of at least 1. No welcome, options or about
        /// window may be open, and no reload may be in progress.
        /// </summary>
        private void OpenAutoReview()
        {
            try
            {
                if (!Properties.Settings.Default.ShowReviewWindow)
                {
                    return;
                }

                if (Visibility != Visibility.Visible || WindowState == WindowState.Minimized)
                {
                    return;
                }

                // Version and count change only in SaveProperties, so after an update no automatic
                // review appears until settings have been saved once under the new version.
                if (Properties.Settings.Default.ApplicationVersion != AppUtils.GetVersion())
                {
                    return;
                }

                if(Properties.Settings.Default.ApplicationUsageCount < 1)
                {
                    return;
                }

                // The welcome, options and about windows are searched among all open application
                // windows; any of them being open postpones the review.
                if (Application.Current.Windows.OfType<WelcomeView>().FirstOrDefault() != null)
                {
                    return;
                }

                if (Application.Current.Windows.OfType<OptionsView>().FirstOrDefault() != null)
                {
                    return;
                }

                if (Application.Current.Windows.OfType<AboutView>().FirstOrDefault() != null)
                {
                    return;
                }
                if(AppUtils.IsReload)
                {
                    return;
                }
           
                // Next(1, 16) returns 1 to 15, so this step passes one time in 15.
                Random rnd = new Random();
                int result = rnd.Next(1, 16);
                if(result != 6)
                {
                    return;
                }

                // The extra draws stack. Next(1, 30) gives 1 to 29 and Next(1, 10) gives 1 to 9.
                // Up to 10 earlier openings the chance is 1 in 15; from 11 to 100 it is 1 in 135.
                // Above 100 both draws apply, giving 1 in 3915.
                if(Properties.Settings.Default.ReviewWindowOpenCount > 100)
                {
                    int resultHC = rnd.Next(1, 30);
                    if (resultHC != 6)
                    {
                        return;
                    }
                } 
                if(Properties.Settings.Default.ReviewWindowOpenCount > 10)
                {
                    int resultHC = rnd.Next(1, 10);
                    if (resultHC != 6)
                    {
                        return;
                    }
                }

                // Counted before the dialog shows, so the count rises however the dialog is
                // dismissed.
                Properties.Settings.Default.ReviewWindowOpenCount++;

                new ReviewView(true) { Owner = this }.ShowDialog();
            }
            catch(Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Skipped during a reload, so a rebuilt window does not show the welcome window again.
        /// </summary>
        private void OpenWelcomeStartup()
        {
            if (!AppUtils.IsReload && Properties.Settings.Default.ShowWelcomeAtStartup)
            {
                OpenWelcome();
            }
        }

        private void OpenWelcome()
        {
            try
            {
                new WelcomeView() { Owner = this }.Show();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Remembers theme and language before the dialog, so a change can be detected once it is
        /// accepted. On acceptance, settings and users are reapplied under a wait cursor. A theme
        /// or language change, or a reset, replaces this window with a new MainView in reload mode.
        /// </summary>
        private void OpenOptions()
        {
            try
            {
                OptionsView optionsView = new OptionsView(-1) { Owner = this };
                string selectedTheme = Properties.Settings.Default.SelectedTheme;
                string lang = Properties.Settings.Default.Language;
                if (optionsView.ShowDialog() == true)
                {
                    Cursor = Cursors.Wait;
                    try
                    {
                        SetProperties();
                        SetUsers();
                    }
                    finally
                    {
                        Cursor = Cursors.Arrow;
                    }
                    if (selectedTheme != Properties.Settings.Default.SelectedTheme || lang != Properties.Settings.Default.Language || AppUtils.IsReset)
                    {
                        if (optionsView != null)
                        {
                            optionsView.Owner = null;
                            optionsView = null;
                        }
                        // Saves this window's geometry first, since the new window reads it from
                        // the settings when it loads.
                        SetSizeProperties();
                        // Set before the new window exists, so its load skips the welcome window
                        // and OpenAutoReview returns meanwhile. The new window's Window_Loaded
                        // clears it again.
                        AppUtils.IsReload = true;
                        MainView mainView = new MainView(true);
                        // After a reset, this window's position is not copied to the new one.
                        if (!AppUtils.IsReset)
                        {
                            mainView.Left = this.Left;
                            mainView.Top = this.Top;
                        }
                        mainView.Show();
                        // Closing raises Window_Closing, which saves the settings again.
                        Close();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Progress uses the selected user and keyboard but not the course.
        /// </summary>
        private void OpenProgress()
        {
            try
            {
                ProgressView childWindow = new ProgressView(UserUtils.SelectedUser, KeyboardUtils.SelectedKeyboard);
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Designer windows need no selection. Each closes the more popup first.
        /// </summary>
        private void OpenCourses()
        {
            try
            {
                CloseMorePopup();
                CourseEditorView childWindow = new CourseEditorView();
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpenKeyboard()
        {
            try
            {
                CloseMorePopup();
                KeyboardEditorView childWindow = new KeyboardEditorView();
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpenExam()
        {
            try
            {
                CloseMorePopup();
                ExamEditorView childWindow = new ExamEditorView();
                OpenChildWindow(childWindow);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Toggles between maximized and normal. A minimized window becomes maximized.
        /// </summary>
        private void AdjustWindowSize()
        {
            try
            {
                if(WindowState == WindowState.Maximized)
                {
                    WindowState = WindowState.Normal;
                }
                else
                {
                    WindowState = WindowState.Maximized;
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Load order matters. Geometry and settings come first, then the user using the reload
        /// flag, then the welcome check, which reads AppUtils.IsReload before this method clears
        /// it.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {             
                InitializeProperties();
                LoadUser(_isReload);           
                OpenWelcomeStartup();
                // Cleared after the welcome check, so later welcome and review calls behave as
                // outside a reload.
                AppUtils.IsReload = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }       

        /// <summary>
        /// Only the left button acts: a double click toggles maximize and a single press drags the
        /// window. Returning after the toggle keeps DragMove from running on the second click.
        /// </summary>
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if(e.ChangedButton !=  MouseButton.Left)
            {
                return;
            }
            if(e.ClickCount == 2)
            {
                AdjustWindowSize();
                return;
            }
            DragMove();
        }
        private void MaximizeButton_Click(object sender, RoutedEventArgs e)
        {
            AdjustWindowSize();
        }

        private void MinimizeButton_Click(object sender, RoutedEventArgs e)
        {
            WindowState = WindowState.Minimized;
        }

        /// <summary>
        /// Saves settings and ends the whole application, not just this window. Errors are
        /// swallowed so they cannot block shutdown.
        /// </summary>
        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                SaveProperties();
                CommandBindings.Clear();
                Application.Current.Shutdown();
            }
            catch
            {

            }
        }

        /// <summary>
        /// Also saves when the window closes another way, such as the rebuild in OpenOptions.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                SaveProperties();
                CommandBindings.Clear();
            }
            catch
            {

            }
        }

        /// <summary>
        /// Opens the button's context menu directly below it. A button without a context menu does
        /// nothing.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Controls.ContextMenu contextMenu = System.Windows.Controls.ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null)
            {
                return;
            }
            contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        /// <summary>
        /// Marks the mouse-up as handled after opening the menu, so it is not routed further.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        /// <summary>
        /// The sender is the child window whose Closing event OpenChildWindow attached.
        /// </summary>
        private void Child_Closing(object sender, CancelEventArgs e)
        {
            CloseChildWindow((Window)sender);
        }

        private void AboutButton_Click(object sender, RoutedEventArgs e)
        {
            OpenAbout();
        }

        private void UpdateButton_Click(object sender, RoutedEventArgs e)
        {
            CheckUpdate();
        }

        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            OpenHelp();
        }

        private void FeedbackButton_Click(object sender, RoutedEventArgs e)
        {
            OpenFeedback();
        }

        private void ShareButton_Click(object sender, RoutedEventArgs e)
        {
            OpenShare();
        }

        private void FollowButton_Click(object sender, RoutedEventArgs e)
        {
            OpenFollow();
        }

        private void ReviewButton_Click(object sender, RoutedEventArgs e)
        {
            OpenReview();
        }

        private void WecomeButton_Click(object sender, RoutedEventArgs e)
        {
            OpenWelcome();
        }

        private void OptionsButton_Click(object sender, RoutedEventArgs e)
        {
            OpenOptions();
        }

        private void ProgressButton_Click(object sender, RoutedEventArgs e)
        {
            OpenProgress();
        }

        private void CourseButton_Click(object sender, RoutedEventArgs e)
        {
            OpenCourses();
        }

        private void KeyboardButton_Click(object sender, RoutedEventArgs e)
        {
            OpenKeyboard();
        }

        private void ExamButton_Click(object sender, RoutedEventArgs e)
        {
            OpenExam();
        }

        private void CertificateButton_Click(object sender, RoutedEventArgs e)
        {
            OpenCertification();
        }

        private void TestsButton_Click(object sender, RoutedEventArgs e)
        {
            OpenTests();
        }

        private void LessonsButton_Click(object sender, RoutedEventArgs e)
        {
            OpenLesson();
        }

        private void PracticeButton_Click(object sender, RoutedEventArgs e)
        {
            OpenPractice();
        }

        private void GamesButton_Click(object sender, RoutedEventArgs e)
        {
            OpenGames();
        }

        private void KidsButton_Click(object sender, RoutedEventArgs e)
        {
            OpenKids();
        }
        private void NumericButton_Click(object sender, RoutedEventArgs e)
        {
            OpenNumeric();
        }
        private void RapidButton_Click(object sender, RoutedEventArgs e)
        {
            OpenRapid();
        }

        private void BlindfoldButton_Click(object sender, RoutedEventArgs e)
        {
            OpenBlindfold();
        }

        private void VirtualButton_Click(object sender, RoutedEventArgs e)
        {
            OpenVirtual();
        }

        private void CompareButton_Click(object sender, RoutedEventArgs e)
        {
            OpenCompare();
        }

        private void TypedTextButton_Click(object sender, RoutedEventArgs e)
        {
            OpeTypedText();
        }

        private void TypingPadButton_Click(object sender, RoutedEventArgs e)
        {
            OpenTypingPad();
        }

        private void TypeWriterButton_Click(object sender, RoutedEventArgs e)
        {
            OpenTypewriter();
        }

        private void MoreButton_Click(object sender, RoutedEventArgs e)
        {
            OpenMorePopup();
        }

        /// <summary>
        /// Both hover handlers play the button sound, passing the FocusSound setting held in
        /// _focusSound.
        /// </summary>
        private void MainButton_MouseEnter(object sender, MouseEventArgs e)
        {
            MediaUtils.PlayButton(_focusSound);
        }

        private void Button_MouseEnter(object sender, MouseEventArgs e)
        {
            MediaUtils.PlayButton(_focusSound);
        }

        private void AddUserButton_Click(object sender, RoutedEventArgs e)
        {
            OpenAddUser();
        }

        /// <summary>
        /// Keeps UserUtils.SelectedUser and the SelectedUser setting in step with the combo box.
        /// When a Windows user is known and a different user is picked, it asks for confirmation.
        /// Answering No reverts to the previously selected item, or to none; any other answer logs
        /// the switch.
        /// </summary>
        private void UserComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (userComboBox.SelectedItem != null)
                {
                    UserUtils.SelectedUser = (UserItem)userComboBox.SelectedItem;
                    Properties.Settings.Default.SelectedUser = UserUtils.SelectedUser.Name;
                }
                else
                {
                    UserUtils.SelectedUser = null;
                }
                // Consumes the event raised by the revert below. The selected user was already
                // updated above to the restored item.
                if(_isSlecting)
                {
                    _isSlecting = false;
                    return;
                }
                // No prompt while a constructor is running.
                if (_loading)
                {
                    return;
                }         
                if (!string.IsNullOrWhiteSpace(_windowsUser) && userComboBox.SelectedItem != null)
                {
                    UserItem uitem = (UserItem)userComboBox.SelectedItem;

                    // Compared ignoring case and surrounding spaces, so " UserA " matches "usera"
                    // and raises no question.
                    if (uitem != null && uitem.Name.ToLower().Trim() != _windowsUser.ToLower().Trim())
                    {

                        string alert = AppUtils.GetLocalString("StrNonWindowUser", "Selected user and windows user are different" +
                            Environment.NewLine + "This information will be loged" + Environment.NewLine + "Do you want to continue selecting the user?");
                        // Only an explicit No reverts. Any other result continues with the new
                        // user and logs the switch.
                        if (MessageView.Show(this, alert, MessageTypes.Question) == MessageResults.No)
                        {
                            // Set before changing SelectedItem, because that change raises this
                            // handler again straight away.
                            _isSlecting = true;
                            if (e.RemovedItems.Count > 0)
                            {
                                userComboBox.SelectedItem = e.RemovedItems[0];
                            }
                            else
                            {
                                userComboBox.SelectedItem = null;
                            }
                        }
                        else
                        {
                            LogUtils.Log(_windowsUser + " logged as " + uitem.Name);
                        }

                        e.Handled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
    }
}
