/*
 * Window code for a course editor: it loads a course from the course list, shows its six lesson
 * sections in list boxes, and lets the user create, clone, import, rename, delete, export and save
 * courses. Opening a course shows it read-only through Disable(), and Edit, New, Clone or Import
 * unlock it through Enable(). Every edit sets _isChanged, and CheckChanges() runs before any
 * action that would drop the current course, so unsaved work prompts first. Lesson items are
 * edited in modal child editors and can be machine-translated between two keyboards through a
 * TranslationUtils that AddTranslator() builds. Two flags, _isSlecting and _isCancelSelection,
 * guard combo-box handlers against selections the code sets itself.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using TypingTutor.Models;
using TypingTutor.Properties;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for CourseEditorView.xaml
    /// </summary>
    public partial class CourseEditorView
    {
        /// <summary>
        /// Image resources offered to the lesson editors. Created once in InitializeProperties, so
        /// every handler that reads it assumes the window has finished loading.
        /// </summary>
        private LessonResources _lessonResources;
        /// <summary>
        /// Image resources for kids lessons, also created in InitializeProperties and passed to
        /// KidEditorView.
        /// </summary>
        private KidsResources _kidsResources;
        /// <summary>
        /// List entry for the loaded course. Rename and Delete use its Location and Name. Only
        /// LoadCourse sets it, so after New, Clone or Import it still points at the last course
        /// opened from the list.
        /// </summary>
        private CourseItem _courseItem;
        /// <summary>
        /// Course being shown or edited. Null means nothing is loaded, and most processors return
        /// early in that case.
        /// </summary>
        private Course _course;
        /// <summary>
        /// Set by every edit that changes the course and cleared by a successful Save or a fresh
        /// load. CheckChanges reads it to decide whether to prompt.
        /// </summary>
        private bool _isChanged;
        /// <summary>
        /// Mirrors the last Enable()/Disable() call. The Edit* methods check it so list
        /// double-clicks cannot open editors while the course is view-only.
        /// </summary>
        private bool _isEnabled;
        /// <summary>
        /// True while the course has not yet been saved under its own name. Save then checks for
        /// duplicate names, and language changes fill in suggested names.
        /// </summary>
        private bool _isNew = true;
        /// <summary>
        /// Set just before the course combo box is reverted after a cancelled switch. The handler
        /// call caused by that revert sees it, skips the prompt and the reload, and clears it.
        /// </summary>
        private bool _isCancelSelection;
        private string _addLabel = "Add";
        private string _updateLabel = "Update";
        /// <summary>
        /// Translator between two keyboards, built by AddTranslator and cleared by
        /// ClearTranslateKeyboard. The Translate* methods need it to be non-null.
        /// </summary>
        private TranslationUtils _translationUtils;
        /// <summary>
        /// Insert position for the next new item in each section. Each New*Button_Click sets it to
        /// -1 (append) or to the selected index when the insert menu was used.
        /// </summary>
        private int _practiceIndex = 0;
        private int _testIndex = 0;
        private int _kidIndex = 0;
        private int _numericIndex = 0;
        private int _gameIndex = 0;
        private int _lessonIndex = 0;
        /// <summary>
        /// Tells LanguageComboBox_SelectionChanged that the next selection change was made by code.
        /// The handler clears it and returns without prompting.
        /// </summary>
        private bool _isSlecting = false;
        /// <summary>
        /// True only while InitializeProperties runs, so selection events raised while the combo
        /// boxes are filled do not prompt the user.
        /// </summary>
        private bool _loading = false;

        public CourseEditorView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Current course. Reads and writes go straight to _course with no side effects, so callers
        /// must refresh the UI themselves, for example through SetCourse.
        /// </summary>
        public Course Course
        {
            get => _course;
            set => _course = value;
        }
        //Initialize
        private void InitializeProperties()
        {
            // Runs once from Window_Loaded. Any exception is shown in a message. The finally block
            // always clears _loading, even if setup fails partway.
            try
            {
                _loading = true;
                LoadLogo();
                // Starts in view-only mode, because no course is loaded yet.
                Disable();
                _updateLabel = AppUtils.GetLocalString("StrUpdate", "Update");
                _addLabel = AppUtils.GetLocalString("StrAdd", "Add");

                if (!string.IsNullOrWhiteSpace(Settings.Default.LogoText))
                {
                    logoTextBlock.Text = Settings.Default.LogoText;
                }

                //Populated Font sizes
                fontSizeComboBox.ItemsSource = LanguageUtils.FontSizes;

                //Populated languages
                PopulatedLanguages();

                //Populated fonts with defualt one
                try
                {
                    // Default font for the picker. A failure is only logged, so setup carries on.
                    fontComboBox.SelectedValue = "Arial";
                }
                catch (Exception ex) { LogUtils.Log(ex); }

                _lessonResources = new LessonResources();
                _kidsResources = new KidsResources();

                lessonsImagesListBox.ItemsSource = _lessonResources.ImageResources;
                kidsImagesListBox.ItemsSource = _kidsResources.ImageResources;

                //Populated courses
                PopulatedCoursesdNames();
                // Command bindings are built after the buttons exist, because each binding's
                // CanExecute reads the button's IsEnabled.
                InitializeShortcutKeys();
                // Runs while the window is already loaded. ResizeTabItems does nothing before
                // IsLoaded, and it runs again on size changes.
                ResizeTabItems();
            }
            catch (Exception ex) { MessageView.Show(null, ex); }
            finally { _loading = false; }
        }
        /// <summary>
        /// Builds the language list with languages that have a keyboard first, then the rest, each
        /// group keeping the order of LanguageUtils.AllLanguages. Each item gets one of two fixed
        /// vector path strings in PathData, chosen by its group, for the item template to draw.
        /// </summary>
        private void PopulatedLanguages()
        {
            var keyboardLangs = new List<LanguageItem>();
            var langs = new List<LanguageItem>();
            foreach (var item in LanguageUtils.AllLanguages)
            {
                if (IsKeyboardLanguageExists(item.Name))
                {
                    item.PathData = "M19,10H17V8H19M19,13H17V11H19M16,10H14V8H16M16,13H14V11H16M16,17H8V15H16M7,10H5V8H7M7,13H5V11H7M8,11H10V13H8M8,8H10V10H8M11,11H13V13H11M11,8H13V10H11M20,5H4C2.89,5 2,5.89 2,7V17A2,2 0 0,0 4,19H20A2,2 0 0,0 22,17V7C22,5.89 21.1,5 20,5Z";
                    keyboardLangs.Add(item);
                }
                else
                {
                    item.PathData = "M13.98 0C6.259 0 0 6.261 0 13.983c0 7.721 6.259 13.982 13.98 13.982c7.725 0 13.985-6.262 13.985-13.982    C27.965 6.261 21.705 0 13.98 0z M19.992 17.769l-2.227 2.224c0 0-3.523-3.78-3.786-3.78c-0.259 0-3.783 3.78-3.783 3.78    l-2.228-2.224c0 0 3.784-3.472 3.784-3.781c0-0.314-3.784-3.787-3.784-3.787l2.228-2.229c0 0 3.553 3.782 3.783 3.782    c0.232 0 3.786-3.782 3.786-3.782l2.227 2.229c0 0-3.785 3.523-3.785 3.787C16.207 14.239 19.992 17.769 19.992 17.769z";
                    langs.Add(item);
                }
            }

            // Appending the keyboard-less group after the keyboard group is what puts languages
            // with a keyboard at the top.
            keyboardLangs.AddRange(langs);
            languageComboBox.ItemsSource = keyboardLangs;
        }
        /// <summary>
        /// Linear scan of KeyboardUtils.Keyboards comparing Language with ==, so the match is exact
        /// and case-sensitive. Returns false for an empty keyboard list.
        /// </summary>
        private bool IsKeyboardLanguageExists(string language)
        {
            foreach (var item in KeyboardUtils.Keyboards)
            {
                if (item.Language == language)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Shows custom logo text and the image from AppData\Resources\Images\Logo.png when
        /// present, unless Settings.Default.DeleteLogo is set. Any failure is ignored, so the
        /// window opens without a logo rather than failing.
        /// </summary>
        private void LoadLogo()
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(Settings.Default.LogoText))
                {
                    logoTextBlock.Text = Settings.Default.LogoText;
                }
                var filePath = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", "Logo.png");

                if (File.Exists(filePath) && !Settings.Default.DeleteLogo)
                {
                    var image = new BitmapImage(new Uri(filePath));
                    logoImage.Source = image;
                }

            }
            catch { }
        }
        private void InitializeShortcutKeys()
        {
            // Clearing first means calling this again rebuilds the bindings instead of adding a
            // second set.
            CommandBindings.Clear();

            AddShorcut("Help", HelpButton, HelpButton_Click);
            AddShorcut("New", NewButton, NewButton_Click);
            AddShorcut("Edit", EditButton, EditButton_Click);
            AddShorcut("Clone", CloneButton, CloneButton_Click);
            AddShorcut("Save", SaveButton, SaveButton_Click);
            AddShorcut("Rename", RenameButton, RenameButton_Click);
            AddShorcut("Import", ImportButton, ImportButton_Click);
            AddShorcut("Export", ExportButton, ExportButton_Click);
        }
        /// <summary>
        /// Binds a configured keyboard gesture to the same handler as a button. Shortcut names with
        /// no gesture (GetGesture returns null) get no binding, and their tooltip is left as it is.
        /// </summary>
        private void AddShorcut(string shortcut, Button button, ExecutedRoutedEventHandler executed)
        {
            try
            {
                if (ShortcutUtils.GetGesture(shortcut) != null)
                {
                    KeyGesture gesture = ShortcutUtils.GetGesture(shortcut);
                    RoutedCommand routedCommand = new RoutedCommand();
                    routedCommand.InputGestures.Add(gesture);
                    // CanExecute follows button.IsEnabled, so the shortcut works only while its
                    // button is enabled. For example, Edit cannot be triggered by its key while a
                    // new course is being created.
                    CommandBindings.Add(new CommandBinding(routedCommand, executed, ((sender, e) => { e.CanExecute = button.IsEnabled; })));
                    // Appends the gesture text in the current culture to any existing tooltip. A
                    // button with no tooltip gets a leading space and the gesture text.
                    button.ToolTip = button.ToolTip?.ToString() + " " + gesture.GetDisplayStringForCulture(CultureInfo.CurrentCulture);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Reloads the course list. With a null name it clears the selection and unloads any
        /// current course. With a name it selects the matching CourseItem. It always ends in
        /// view-only mode, so callers that need editing must call Enable or Edit afterwards, as
        /// Save does.
        /// </summary>
        private void PopulatedCoursesdNames(string couserName = null)
        {
            CourseUtils.LoadCourseList();
            coursesComboBox.ItemsSource = CourseUtils.Courses;
            if (couserName == null)
            {
                coursesComboBox.SelectedItem = null;
                if (_course != null)
                {
                    _course = null;
                    ClearCourse();
                }
            }
            else
            {
                // Selecting an item here goes through the course combo box's selection handling,
                // just as a user choice would.
                coursesComboBox.SelectedItem = CourseUtils.GetCourseItem(couserName);
            }

            Disable();
        }
        private bool IsDebug()
        {
            return AppUtils.IsDebug();
        }
        /// <summary>
        /// Language code of the selected language, or an empty string when none is selected. Child
        /// editors receive it.
        /// </summary>
        private string GetLanguageCode()
        {
            if (languageComboBox.SelectedItem == null)
            {
                return string.Empty;
            }
            return ((LanguageItem)languageComboBox.SelectedItem).LangCode;
        }
        /// <summary>
        /// Shares the width of each tab strip evenly among its tabs. Example: tabsGrid 800 wide
        /// with 5 tabs gives 800/5 - 4 = 156 per tab. A result of 50 or less leaves the widths
        /// unchanged. Grids narrower than 10 are skipped, and errors are ignored.
        /// </summary>
        private void ResizeTabItems()
        {
            try
            {
                if (IsLoaded && tabsGrid != null)
                {
                    if (tabsGrid.ActualWidth > 10)
                    {
                        var width = tabsGrid.ActualWidth / tabControl.Items.Count - 4;
                        foreach (TabItem item in tabControl.Items)
                        {
                            if (width > 50)
                            {
                                item.Width = width;
                            }
                        }
                    }
                }
            }
            catch { }
            try
            {
                if (IsLoaded && resourcesGrid != null)
                {
                    if (resourcesGrid.ActualWidth > 10)
                    {
                        // The resource tabs subtract 6 instead of 4 per tab. Example: 600 wide
                        // with 2 tabs gives 294.
                        var width = resourcesGrid.ActualWidth / resourcesTabControl.Items.Count - 6;
                        foreach (TabItem item in resourcesTabControl.Items)
                        {
                            if (width > 50)
                            {
                                item.Width = width;
                            }
                        }
                    }
                }
            }
            catch { }
        }

        /// <summary>
        /// Stacks the tabs so the selected one is on top and each other tab sits lower the farther
        /// it is from the selection, left side first. Example: 4 tabs with index 2 selected get Z
        /// values index2=100, index1=99, index0=98, index3=97.
        /// </summary>
        private void ResetTabsZOrder()
        {
            try
            {
                var selectedIndex = tabControl.SelectedIndex;
                var zIndex = 100;
                if (tabControl.SelectedItem is TabItem) { Panel.SetZIndex((TabItem)tabControl.SelectedItem, zIndex); }
                // Walks left from the selection, lowering zIndex by one for each TabItem found.
                for (var i = selectedIndex - 1; i >= 0; i--)
                {
                    if (tabControl.Items[i] is TabItem)
                    {
                        zIndex -= 1;
                        Panel.SetZIndex((TabItem)tabControl.Items[i], zIndex);
                    }
                }

                // Then walks right, continuing the same countdown so tabs on the right sit below
                // every tab on the left.
                for (var i = selectedIndex + 1; i < tabControl.Items.Count; i++)
                {
                    if (tabControl.Items[i] is TabItem)
                    {
                        zIndex -= 1;
                        Panel.SetZIndex((TabItem)tabControl.Items[i], zIndex);
                    }
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Returns false when the user cancels or the save does not complete, and callers must
        /// then stop. "Yes" saves. "No" carries on and leaves the unsaved edits to be discarded by
        /// the caller. With no course, or no changes, it returns true without asking.
        /// </summary>
        private bool CheckChanges()
        {
            if (Course != null && _isChanged)
            {
                var message = AppUtils.GetLocalString("StrSaveChange", "Do you want to save the changes") + "?";
                var result = MessageView.Show(this, message, MessageTypes.Options);
                if (result == MessageResults.Cancel)
                {
                    return false;
                }
                if (result == MessageResults.Yes)
                {
                    // Save returns early without clearing _isChanged when validation or the
                    // duplicate-name check fails. A flag that is still set therefore means the
                    // save did not happen, and the caller is told to stop.
                    Save();
                    if (_isChanged)
                    {
                        return false;
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Unlocks course editing: section panels, image panels and context-menu buttons become
        /// usable. The language, font and size pickers take mouse input again through
        /// IsHitTestVisible rather than IsEnabled.
        /// </summary>
        private void Enable()
        {
            languageComboBox.IsHitTestVisible = true;
            fontComboBox.IsHitTestVisible = true;
            fontSizeComboBox.IsHitTestVisible = true;
            numericStackPanel.IsEnabled = true;
            kidsStackPanel.IsEnabled = true;
            gamesStackPanel.IsEnabled = true;
            testsStackPanel.IsEnabled = true;
            practiceStackPanel.IsEnabled = true;
            lessonStackPanel.IsEnabled = true;
            lessonImageStackPanel.IsEnabled = true;
            kidsImageStackPanel.IsEnabled = true;
            numericContextMenu.Visibility = Visibility.Visible;
            kidContextMenu.Visibility = Visibility.Visible;
            gameContextMenu.Visibility = Visibility.Visible;
            testContextMenu.Visibility = Visibility.Visible;
            practiceContextMenu.Visibility = Visibility.Visible;
            lessonContextMenu.Visibility = Visibility.Visible;
            _isEnabled = true;
        }
        /// <summary>
        /// Exact reverse of Enable. Context menus are Hidden, which keeps their layout space, and
        /// _isEnabled becomes false so the Edit* methods refuse to run.
        /// </summary>
        private void Disable()
        {
            languageComboBox.IsHitTestVisible = false;
            fontComboBox.IsHitTestVisible = false;
            fontSizeComboBox.IsHitTestVisible = false;
            numericStackPanel.IsEnabled = false;
            kidsStackPanel.IsEnabled = false;
            gamesStackPanel.IsEnabled = false;
            testsStackPanel.IsEnabled = false;
            practiceStackPanel.IsEnabled = false;
            lessonStackPanel.IsEnabled = false;
            lessonImageStackPanel.IsEnabled = false;
            kidsImageStackPanel.IsEnabled = false;
            numericContextMenu.Visibility = Visibility.Hidden;
            kidContextMenu.Visibility = Visibility.Hidden;
            gameContextMenu.Visibility = Visibility.Hidden;
            testContextMenu.Visibility = Visibility.Hidden;
            practiceContextMenu.Visibility = Visibility.Hidden;
            lessonContextMenu.Visibility = Visibility.Hidden;
            _isEnabled = false;
        }
        /// <summary>
        /// Opens the course selected in the list, with all sections, in view-only mode. The wait
        /// cursor is always restored in finally, including on the early return when nothing is
        /// selected.
        /// </summary>
        private void LoadCourse()
        {
            Cursor = Cursors.Wait;
            try
            {
                if (coursesComboBox.SelectedItem == null)
                {
                    return;
                }
                _courseItem = (CourseItem)coursesComboBox.SelectedItem;
                // A new Course is built from disk on every load, so edits that were not saved are
                // lost here. CheckChanges must already have run.
                Course = new Course(_courseItem.Name, _courseItem.Location, CourseSectionTypes.All);
                Course.CourseType = _courseItem.Type;
                courseNameTextBox.Text = Course.CourseName.Trim();
                localTextBox.Text = Course.LocalName;
                // Marks the language change as code-driven so the handler neither prompts about a
                // missing keyboard nor overwrites the names.
                _isSlecting = true;
                languageComboBox.SelectedValue = Course.CourseLanguage;
                _isSlecting = false;
                fontComboBox.SelectedValue = Course.CourseFont;
                fontSizeComboBox.SelectedItem = Course.CourseFontSize;
                // Names of an existing course are not edited in place. Rename handles that by
                // changing the folder and the file together.
                courseNameTextBox.IsReadOnly = true;
                localTextBox.IsReadOnly = true;
                SetCourse();
                SetFont();
                Disable();
                // Loading leaves the course unchanged and existing. Any translator chosen for a
                // previous course is discarded.
                _isChanged = false;
                _isNew = false;
                ClearTranslateKeyboard();
                EditButton.IsEnabled = true;
                CloneButton.IsEnabled = true;
                ExportButton.IsEnabled = true;
                RenameButton.IsEnabled = true;
                DeleteButton.IsEnabled = true;
            }

            catch (Exception ex) { MessageView.Show(null, ex); }
            finally { Cursor = Cursors.Arrow; }
        }
        /// <summary>
        /// Binds each section list box straight to its section's Lessons collection, so the
        /// New/Delete/Up/Down methods only change the collection and the list follows.
        /// </summary>
        private void SetCourse()
        {
            lessonsListBox.ItemsSource = Course.LessonsSection.Lessons;
            practicesListBox.ItemsSource = Course.PracticesSection.Lessons;
            testsListBox.ItemsSource = Course.TestsSection.Lessons;
            gamesListBox.ItemsSource = Course.GamesSection.Lessons;
            kidsListBox.ItemsSource = Course.KidsSection.Lessons;
            numericsListBox.ItemsSource = Course.NumericSection.Lessons;
        }
        /// <summary>
        /// Empties the name boxes and unbinds every section list. Course itself is left to the
        /// caller.
        /// </summary>
        private void ClearCourse()
        {
            courseNameTextBox.Text = "";
            localTextBox.Text = "";
            lessonsListBox.ItemsSource = null;
            practicesListBox.ItemsSource = null;
            testsListBox.ItemsSource = null;
            gamesListBox.ItemsSource = null;
            kidsListBox.ItemsSource = null;
            numericsListBox.ItemsSource = null;
        }
        /// <summary>
        /// Applies the course font to the name box and every section and image list. With no font
        /// family the current fonts stay as they are.
        /// </summary>
        private void SetFont()
        {
            if (Course.CourseFontFamily == null)
            {
                return;
            }
            localTextBox.FontFamily = Course.CourseFontFamily;
            lessonsListBox.FontFamily = Course.CourseFontFamily;
            lessonsImagesListBox.FontFamily = Course.CourseFontFamily;
            practicesListBox.FontFamily = Course.CourseFontFamily;
            testsListBox.FontFamily = Course.CourseFontFamily;
            gamesListBox.FontFamily = Course.CourseFontFamily;
            kidsListBox.FontFamily = Course.CourseFontFamily;
            kidsImagesListBox.FontFamily = Course.CourseFontFamily;
            numericsListBox.FontFamily = Course.CourseFontFamily;
        }
        //Event Handler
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
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // Only the left button acts: a double-click toggles size and a single press starts
            // dragging the window.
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
        /// Closing is cancelled when the user cancels the save prompt or a chosen save fails.
        /// Otherwise the shortcut bindings and the owner link are released before the window goes.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            if (!CheckChanges())
            {
                e.Cancel = true;
            }
            else
            {
                try
                {
                    CommandBindings.Clear();
                    if (this != null)
                    {
                        Owner = null;
                    }
                }
                catch { }
            }

        }
        /// <summary>
        /// Opens the sender's attached context menu below it. Buttons without one are ignored.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            var menuButton = sender as DependencyObject;
            var menu = ContextMenuService.GetContextMenu(menuButton);
            if (menu == null)
            {
                return;
            }
            menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            menu.PlacementTarget = menuButton as UIElement;
            menu.IsOpen = true;
        }
        /// <summary>
        /// Marks the mouse-up as handled so the menu that has just opened does not also get the
        /// click.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }
        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            HelpView.ShowHelp("Design Course");
        }
        private void SaveButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Save();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// Asks about unsaved changes before switching courses. On cancel it puts back the previous
        /// item from RemovedItems (or null) and returns. That put-back raises this event again, and
        /// _isCancelSelection makes the second call skip straight to clearing the flag.
        /// </summary>
        private void CoursesComboBx_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (!_isCancelSelection)
                {
                    if (!CheckChanges())
                    {
                        var cbx = (ComboBox)sender;
                        _isCancelSelection = true;
                        cbx.SelectedItem = e.RemovedItems.Count > 0 ? e.RemovedItems[0] : null;
                        return;
                    }
                    LoadCourse();
                }
                _isCancelSelection = false;
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// Copies the chosen font name into the course only when it differs, then reapplies the
        /// course font to the lists. Nothing happens until a course is loaded.
        /// </summary>
        private void FontDropdown_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (fontComboBox.SelectedValue == null || Course == null)
                {
                    return;
                }

                if (fontComboBox.SelectedValue.ToString() != Course.CourseFont)
                {
                    Course.CourseFont = fontComboBox.SelectedValue.ToString();
                }
                SetFont();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void TabControl_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                ResetTabsZOrder();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void NewButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                New();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// The toolbar button appends (index -1). The insert menu puts the new lesson at the
        /// selected position, and with no selection SelectedIndex is -1, so it also appends. The
        /// same pattern is used for every section below.
        /// </summary>
        private void NewLessonButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _lessonIndex = -1;
                if (sender == insertLessonMenu) { _lessonIndex = lessonsListBox.SelectedIndex; }
                NewLesson();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void EditLessonButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                EditLesson();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void EditLessonExternalButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                EditExternalLesson();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DeleteLessonButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DeleteLesson();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void UpLessonButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                UpLesson();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DownLessonButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DownLesson();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }

        private void NewPracticeButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _practiceIndex = -1;
                if (sender == insertPracticeMenu) { _practiceIndex = practicesListBox.SelectedIndex; }
                NewPractice();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void EditPracticeButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                EditPractice();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DeletePracticeButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DeletePractice();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void UpPracticeutton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                UpPractice();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DownPracticeButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DownPractice();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }

        private void NewTestButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _testIndex = -1;
                if (sender == insertTestMenu) { _testIndex = testsListBox.SelectedIndex; }
                NewTest();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void EditTestButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                EditTest();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DeleteTestButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DeleteTest();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void UpTestsButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                UpTest();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DownTestsutton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DownTest();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void NewGameButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _gameIndex = -1;
                if (sender == insertGameMenu) { _gameIndex = gamesListBox.SelectedIndex; }
                NewGame();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void EditGameButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                EditGame();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DeleteGameButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DeleteGame();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void UpGamesButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                UpGame();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DownGamesButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DownGame();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void NewKidButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _kidIndex = -1;
                if (sender == insertKidMenu) { _kidIndex = kidsListBox.SelectedIndex; }
                NewKid();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void EditKidButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                EditKid();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DeleteKidButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DeleteKid();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void UpKidsButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                UpKid();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DownKidsButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DownKid();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void NewNumericButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _numericIndex = -1;
                if (sender == insertNumericMenu) { _numericIndex = numericsListBox.SelectedIndex; }
                NewNumeric();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void EditNumericButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                EditNumeric();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DeleteNumericButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DeleteNumeric();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void UpNumericButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                UpNumeric();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DownNumericButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DownNumeric();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// Adds one or more PNG/JPEG files as lesson images. Each file whose name is already in
        /// ImagesDictionary (looked up in upper case) gets its own alert and is skipped, while the
        /// other files are still added.
        /// </summary>
        private void AddLessonImageButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var fd = new FileDialogItem(FileDialogTypes.Open, "PNG JPEG|*.png;*.jpg;*.jpeg", true, "");
                if (new FileDialogView(fd, this).ShowDialog() == true)
                {
                    foreach (var file in fd.FileNames)
                    {
                        var key = Path.GetFileName(file);
                        if (_lessonResources.ImagesDictionary.ContainsKey(key.ToUpper()))
                        {
                            var message = key + " " + AppUtils.GetLocalString("StrAlreadyExists", "already exists");
                            MessageView.Show(this, message, MessageTypes.Alert);
                        }
                        else
                        {
                            _lessonResources.AddImageResource(file);
                        }
                    }
                }
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// Removes the selected lesson image after a Yes confirmation. Images with ResourceType
        /// System are refused before any prompt.
        /// </summary>
        private void DeleteLessonImageButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (lessonsImagesListBox.SelectedItem == null)
                {
                    return;
                }
                var item = (ImageResource)lessonsImagesListBox.SelectedItem;
                if (item.ResourceType == ResourceTypes.System)
                {
                    var message = AppUtils.GetLocalString("StrSystemImgResourceCannotDelete", "System image resource cannot be deleted");
                    MessageView.Show(this, message, MessageTypes.Alert);
                    return;
                }
                var msg = AppUtils.GetLocalString("StrDoYouWantToDelete", "Are you sure you want to delete");
                if (MessageView.Show(this, msg, MessageTypes.Question) == MessageResults.Yes)
                {
                    _lessonResources.DeleteImageResource(item);
                }
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// Same flow as the lesson image add, but it writes into the kids resources.
        /// </summary>
        private void AddKidsImageButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var fd = new FileDialogItem(FileDialogTypes.Open, "PNG JPEG|*.png;*.jpg;*.jpeg", true, "");
                if (new FileDialogView(fd, this).ShowDialog() == true)
                {
                    foreach (var file in fd.FileNames)
                    {
                        var key = Path.GetFileName(file);
                        if (_kidsResources.ImagesDictionary.ContainsKey(key.ToUpper()))
                        {
                            var message = key + " " + AppUtils.GetLocalString("StrAlreadyExists", "already exists");
                            MessageView.Show(this, message, MessageTypes.Alert);
                        }
                        else
                        {
                            _kidsResources.AddImageResource(file);
                        }
                    }
                }
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// Same as the lesson image delete, for kids images: system images are refused and others
        /// need a Yes.
        /// </summary>
        private void DeleteKidsImageButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (kidsImagesListBox.SelectedItem == null)
                {
                    return;
                }
                var item = (ImageResource)kidsImagesListBox.SelectedItem;
                if (item.ResourceType == ResourceTypes.System)
                {
                    var message = AppUtils.GetLocalString("StrSystemImgResourceCannotDelete", "System image resource cannot be deleted");
                    MessageView.Show(this, message, MessageTypes.Alert);
                    return;
                }
                var msg = AppUtils.GetLocalString("StrDoYouWantToDelete", "Are you sure you want to delete");
                if (MessageView.Show(this, msg, MessageTypes.Question) == MessageResults.Yes)
                {
                    _kidsResources.DeleteImageResource(item);
                }
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DeleteCouseMenu_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Delete();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void CloneButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Clone();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void EditButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Edit();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void ImportButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Import();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void ExportButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Export();

            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void RenameButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Rename();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void DeleteButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Delete();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void TranslatorButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OpenTranslateKeyboards();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void AddTranslatorButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                AddTranslator();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void PracticeTranlateKeys_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                TranslatePractice(true);
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }

        private void PracticeTranlateText_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                TranslatePractice(false);
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }


        private void LessonTranlateText_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                TranslateLesson(false);
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }

        private void TestsTranlateText_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                TranslateTests();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }

        private void GamesTranlateText_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                TranslateGames();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }

        private void KidsTranlateText_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                TranslateKids();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// Handles a language choice in four cases: a code-driven change (return), startup
        /// (return), a language without a keyboard (confirm or revert) and a new course (suggest
        /// names). Any translator is dropped at the end, because the target keyboard depends on the
        /// language.
        /// </summary>
        private void LanguageComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // One change is skipped for each time code set _isSlecting. Clearing it here means
                // the next user change is handled normally.
                if (_isSlecting)
                {
                    _isSlecting = false;
                    return;
                }
                if (_loading) { return; }

                var cancel = false;

                if (languageComboBox.SelectedItem != null)
                {
                    var selLang = (LanguageItem)languageComboBox.SelectedItem;
                    if (selLang != null && !KeyboardUtils.IsLagunguageExists(selLang.Name))
                    {
                        var msg = selLang.Name + " " + AppUtils.GetLocalString("StrLanguage", "Language");
                        msg = msg + " " + AppUtils.GetLocalString("StrKeyboardDoesNotExists", "Keyboard does not exist, it is ideal to create keyboard before the course");
                        msg = msg + Environment.NewLine + AppUtils.GetLocalString("StrSureContinue", "Are you sure you want to continue") + "?";
                        if (MessageView.Show(this, msg, MessageTypes.Question) == MessageResults.No)
                        {
                            // Set before reverting so the revert's own SelectionChanged call is
                            // swallowed by the branch above instead of prompting again.
                            _isSlecting = true;
                            if (e.RemovedItems.Count > 0)
                            {
                                languageComboBox.SelectedItem = e.RemovedItems[0];
                            }
                            else
                            {
                                languageComboBox.SelectedItem = null;
                            }
                            cancel = true;
                        }
                        e.Handled = true;
                    }

                    // Names are suggested only for unsaved courses and only when the user kept the
                    // choice. A reverted selection leaves the existing names alone.
                    if (languageComboBox.SelectedItem != null && _isNew && !cancel)
                    {
                        PopulateNewNames(selLang);
                    }
                }
                ClearTranslateKeyboard();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                InitializeProperties();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Keeps the tab widths matched to the window as it is resized.
            ResizeTabItems();
        }
        private void GridSplitter_DragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e)
        {
            ResizeTabItems();
        }
        //Proccessor
        private void New()
        {
            if (!CheckChanges())
            {
                return;
            }
            _isChanged = false;
            // Clearing the list selection first runs the selection handler while _isChanged is
            // already false, so no second prompt appears.
            coursesComboBox.SelectedItem = null;
            Course = new Course();
            _isNew = true;
            if (IsDebug())
            {
                Course.CourseType = CourseTypes.System;
            }
            else
            {
                Course.CourseType = CourseTypes.User;
            }
            SetCourse();
            courseNameTextBox.IsReadOnly = false;
            localTextBox.IsReadOnly = false;
            Enable();
            EditButton.IsEnabled = false;
            CloneButton.IsEnabled = false;
            SaveButton.IsEnabled = true;
            ExportButton.IsEnabled = true;
            RenameButton.IsEnabled = true;
            DeleteButton.IsEnabled = true;
            _isChanged = false;
            _isNew = true;
            courseNameTextBox.Text = "";
            localTextBox.Text = "";
            courseNameTextBox.IsReadOnly = false;
            localTextBox.IsReadOnly = false;

            languageComboBox.Focus();
        }
        /// <summary>
        /// For a new course, sets the local name to the language's native name plus a space and the
        /// course name to a free "&lt;Name&gt; Qwerty" name. The caret goes to the end of the local
        /// name so typing continues it.
        /// </summary>
        private void PopulateNewNames(LanguageItem langItem)
        {
            if (_isNew && langItem != null)
            {
                localTextBox.Text = langItem.NativeName + " ";
                courseNameTextBox.Text = GetNewName(langItem.Name + " Qwerty");
                localTextBox.Focus();
                localTextBox.SelectionStart = localTextBox.Text.Length;
            }
        }
        /// <summary>
        /// Adds an increasing number until CourseUtils reports the name as free. Example: if
        /// "French Qwerty" and "French Qwerty 1" exist, it returns "French Qwerty 2". An unused
        /// name is returned unchanged.
        /// </summary>
        private string GetNewName(string name)
        {
            var i = 0;
            var baseName = name;

            while (CourseUtils.IsNameExists(name))
            {
                i++;
                name = baseName + " " + i.ToString();
            }
            return name;
        }
        /// <summary>
        /// Turns the loaded course into edit mode. It needs both a course and a list selection.
        /// Outside debug builds, system courses are refused with a hint to clone them. Names stay
        /// read-only and _isNew is cleared so Save skips the duplicate-name check.
        /// </summary>
        private void Edit()
        {
            if (Course == null)
            {
                return;
            }
            if (coursesComboBox.SelectedValue == null)
            {
                return;
            }
            if (!IsDebug() && Course.CourseType == CourseTypes.System)
            {
                var msg = AppUtils.GetLocalString("StrSystemCourseCannotEdit", "System course cannot be edited") + Environment.NewLine + AppUtils.GetLocalString("StrYouCanEditClone", "You clone and edit the course");
                MessageView.Show(this, msg, MessageTypes.Message);
                return;
            }
            courseNameTextBox.Text = Course.CourseName;
            localTextBox.Text = Course.LocalName;
            // Code-driven language selection, guarded the same way as in LoadCourse.
            _isSlecting = true;
            languageComboBox.SelectedValue = Course.CourseLanguage;
            _isSlecting = false;
            courseNameTextBox.IsReadOnly = true;
            localTextBox.IsReadOnly = true;
            SaveButton.IsEnabled = true;
            Enable();
            _isChanged = false;
            _isNew = false;
        }
        /// <summary>
        /// Keeps the loaded Course object with all its lessons but detaches it from its list entry.
        /// The names are cleared and it is marked new, so the next Save writes a separate course
        /// under a name the user gives.
        /// </summary>
        private void Clone()
        {
            if (!CheckChanges())
            {
                return;
            }
            if (Course == null)
            {
                var msg = AppUtils.GetLocalString("StrSelectCouseToClone", "Please select couse to clone");
                MessageView.Show(this, msg, MessageTypes.Message);
                return;
            }
            Enable();
            EditButton.IsEnabled = false;
            CloneButton.IsEnabled = false;
            SaveButton.IsEnabled = true;
            ExportButton.IsEnabled = true;
            RenameButton.IsEnabled = true;
            DeleteButton.IsEnabled = true;
            _isNew = true;
            if (IsDebug())
            {
                Course.CourseType = CourseTypes.System;
            }
            else
            {
                Course.CourseType = CourseTypes.User;
            }
            _isChanged = false;
            coursesComboBox.SelectedItem = null;
            courseNameTextBox.Text = "";
            localTextBox.Text = "";
            courseNameTextBox.IsReadOnly = false;
            localTextBox.IsReadOnly = false;
            // Marked changed so the clone cannot be dropped by switching or closing without a save
            // prompt.
            _isChanged = true;
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
            localTextBox.Focus();
        }
        /// <summary>
        /// Prompts for a single .course file after the unsaved-changes check and loads it as a new,
        /// unsaved course.
        /// </summary>
        private void Import()
        {
            if (!CheckChanges())
            {
                return;
            }
            var fd = new FileDialogItem(FileDialogTypes.Open, "Course File|*.course", false, "");
            if (new FileDialogView(fd, this).ShowDialog() == true)
            {
                Import(fd.FileName);
            }
        }
        /// <summary>
        /// The course name is taken from the folder that holds the file. Example: "D:\Share\French
        /// Basics\Course.course" gives "French Basics". Once loaded, the names are cleared and the
        /// course is marked new and changed, so it must be saved under an unused name.
        /// </summary>
        private void Import(string filePath)
        {
            var name = Path.GetFileName(Path.GetDirectoryName(filePath));

            Course = new Course(name, filePath, CourseSectionTypes.All);
            _isSlecting = true;
            // Code-driven language change, guarded so it neither prompts nor suggests names.
            languageComboBox.SelectedValue = Course.CourseLanguage;
            _isSlecting = false;
            SetCourse();
            _isChanged = false;
            coursesComboBox.SelectedItem = null;
            Enable();
            _isChanged = true;
            _isNew = true;
            Course.CourseName = "";
            courseNameTextBox.Text = "";
            localTextBox.Text = "";
            courseNameTextBox.IsReadOnly = false;
            localTextBox.IsReadOnly = false;
            localTextBox.Focus();
        }
        /// <summary>
        /// Writes the course to a folder the user picks. fd.FileName is the chosen folder. The
        /// check for unsaved changes and Validate both run first, so only a saved course with valid
        /// names is exported.
        /// </summary>
        private void Export()
        {
            if (!CheckChanges())
            {
                return;
            }
            if (!Validate())
            {
                return;
            }
            var fd = new FileDialogItem(FileDialogTypes.Folder, "ALL|*.*", false, "");
            if (new FileDialogView(fd, this).ShowDialog() == true)
            {
                Course.Export(fd.FileName);
                Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
            }
        }
        /// <summary>
        /// Renames a saved course by rewriting the course/name node in its Course.course file and
        /// then moving its folder to a sibling folder with the new name. Outside debug builds,
        /// system courses are refused. An empty name, or one equal to the current name ignoring
        /// case, does nothing.
        /// </summary>
        private void Rename()
        {
            if (Course == null)
            {
                return;
            }
            if (coursesComboBox.SelectedValue == null)
            {
                return;
            }
            if (!CheckChanges())
            {
                return;
            }
            if (!IsDebug() && Course.CourseType == CourseTypes.System)
            {
                var msg = AppUtils.GetLocalString("StrSystemCourseCannotRename", "System course cannot be re-named");
                MessageView.Show(this, msg, MessageTypes.Message);
                return;
            }
            if (_courseItem == null)
            {
                return;
            }
            var sourcePath = _courseItem.Location;
            var itemName = InputView.Show(this, AppUtils.GetLocalString("StrEnterNewCourseName", "Please enter new course name"), true);
            if (string.IsNullOrWhiteSpace(itemName) || itemName.ToLower() == _courseItem.Name.ToLower())
            {
                return;
            }
            // The new folder sits beside the old one. Example: "...\Courses\Old" renamed to "New"
            // moves to "...\Courses\New".
            var destPath = Path.Combine(Path.GetDirectoryName(sourcePath), itemName);

            if (CourseUtils.IsNameExists(itemName))
            {
                var message = AppUtils.GetLocalString("StrCourse", "Course") + " " + AppUtils.GetLocalString("StrName", "Name") + " " + AppUtils.GetLocalString("StrAlreadyExists", "already exists");
                MessageView.Show(this, message, MessageTypes.Message);
                return;
            }
            var filePath = Path.Combine(sourcePath, "Course.course");
            var xmlDoc = new XmlDocument();
            xmlDoc.Load(filePath);
            var node = xmlDoc.SelectSingleNode("course/name");
            if (node != null)
            {
                node.InnerText = itemName;
                // The file is saved before the folder is moved, because after the move filePath no
                // longer exists.
                xmlDoc.Save(filePath);
                xmlDoc = null;
                Directory.Move(sourcePath, destPath);
            }
            else
            {
                MessageView.Show(this, AppUtils.GetLocalString("StrUnableToFindFile", "Unable to find the file"), MessageTypes.Message);
            }
            // Runs even when the name node was missing. The list then reloads and looks for the
            // new name.
            PopulatedCoursesdNames(itemName);
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }
        /// <summary>
        /// Deletes a user course's folder for good after an explicit Yes. Unlike Edit and Rename,
        /// the system-course check here has no debug exemption. Afterwards the list is reloaded
        /// with no selection, which also unloads the course.
        /// </summary>
        private void Delete()
        {
            try
            {
                if (Course == null)
                {
                    return;
                }
                if (coursesComboBox.SelectedValue == null)
                {
                    return;
                }
                if (!CheckChanges())
                {
                    return;
                }
                if (Course.CourseType == CourseTypes.System)
                {
                    var msg = AppUtils.GetLocalString("StrSystemCourseCannotDelete", "System Keyboard cannot be deleted");
                    MessageView.Show(this, msg, MessageTypes.Message);
                    return;
                }
                var message = AppUtils.GetLocalString("StrNotAbletoRevert", "You will not be able to revert this action") + Environment.NewLine + AppUtils.GetLocalString("StrDeleteItem", "Are sure you want to delete") + " " + AppUtils.GetLocalString("StrCourse", "Course") + "?";
                if (MessageView.Show(this, message, MessageTypes.Question) != MessageResults.Yes)
                {
                    return;
                }
                FileUtils.DeleteDirectory(_courseItem.Location);
                PopulatedCoursesdNames();
                Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// Collects every problem before showing one message. A name must be non-blank and made
        /// only of ASCII letters, digits, whitespace and underscores. The local name must be
        /// non-blank, and a language must be selected. Example: "Café" fails both the non-ASCII
        /// test and the character-class test, so "Invalid name" appears twice.
        /// </summary>
        private bool Validate()
        {
            var msg = string.Empty;
            if (string.IsNullOrWhiteSpace(courseNameTextBox.Text))
            {
                msg = msg + AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
            }

            if (Regex.IsMatch(courseNameTextBox.Text, @"[^\x00-\x7F]+", RegexOptions.IgnoreCase))
            {
                msg = msg + AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
            }

            if (!Regex.IsMatch(courseNameTextBox.Text, @"^[a-zA-Z0-9\s_]+$"))
            {
                msg = msg + AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
            }

            if (string.IsNullOrWhiteSpace(localTextBox.Text))
            {
                msg = msg + AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
            }
            if (languageComboBox.SelectedItem == null)
            {
                msg = msg + AppUtils.GetLocalString("StrLanguage", "Language") + " " + AppUtils.GetLocalString("StrInvalid", "inavalid") + Environment.NewLine;
            }
            if (!string.IsNullOrWhiteSpace(msg))
            {
                MessageView.Show(this, msg, MessageTypes.Message);
                return false;
            }
            return true;
        }
        /// <summary>
        /// Validates, rejects a new course whose name is already taken, copies the name, local
        /// name, font, size and language from the UI into Course, and writes it. On any early
        /// return _isChanged stays set, which is how CheckChanges detects a failed save.
        /// </summary>
        private void Save()
        {
            if (!Validate()) { return; }
            if (_isNew && CourseUtils.IsNameExists(courseNameTextBox.Text.Trim()))
            {
                var msg = AppUtils.GetLocalString("StrCourse", "Couse") + " " + AppUtils.GetLocalString("StrName", "Name") + " " + AppUtils.GetLocalString("StrAlreadyExists", "already exists");
                MessageView.Show(this, msg, MessageTypes.Message);
                return;
            }
            Course.CourseName = courseNameTextBox.Text.Trim();
            Course.LocalName = localTextBox.Text.Trim();
            if (fontComboBox.SelectedItem != null)
            {
                Course.CourseFont = fontComboBox.SelectedItem.ToString();
            }
            if (fontSizeComboBox.SelectedItem != null)
            {
                // The size list items are parsed as whole numbers. Example: an item whose text is
                // "14" sets CourseFontSize to 14.
                Course.CourseFontSize = int.Parse(fontSizeComboBox.SelectedItem.ToString());
            }
            if (languageComboBox.SelectedItem != null)
            {
                Course.CourseLanguage = languageComboBox.SelectedValue.ToString();
            }
            Course.Save();
            _isChanged = false;

            // A first save refreshes the list with the new name selected. That list refresh leaves
            // the window view-only, so Edit() is called to keep the course editable.
            if (_isNew)
            {
                PopulatedCoursesdNames(Course.CourseName);
                Edit();
            }
            _isNew = false;

            //Update app source if debug
            if (IsDebug() && Course.CourseType == CourseTypes.System)
            {
                var resorucePath = Course.GetCoursePath();
                var solutionPath = Path.GetFullPath(Path.Combine(resorucePath, @"..\..\..\..\"));
                var destPath = Path.Combine(solutionPath, "Courses", Course.CourseName);

                //Create path
                if (!Directory.Exists(destPath))
                {
                    Directory.CreateDirectory(destPath);
                }

                // Create all of the directories
                foreach (var dirPath in Directory.GetDirectories(resorucePath, "*", SearchOption.AllDirectories))
                {
                    // Paths are moved by text replacement of the source root with the destination
                    // root, so each subfolder keeps its relative place.
                    var newPath = dirPath.Replace(resorucePath, destPath);
                    if (!Directory.Exists(newPath))
                    {
                        Directory.CreateDirectory(newPath);
                    }
                }

                // Copy all the files & Replaces any files with the same name
                foreach (var newPath in Directory.GetFiles(resorucePath, "*.*", SearchOption.AllDirectories))
                {
                    File.Copy(newPath, newPath.Replace(resorucePath, destPath), true);
                }

                // Removes mirrored files that no longer exist in the source. Example: if the
                // source has a.lesson and b.lesson and the mirror also has c.lesson, c.lesson is
                // deleted. Empty folders are left behind.
                foreach (var srcPath in Directory.GetFiles(destPath, "*.*", SearchOption.AllDirectories))
                {
                    var sourcePath = srcPath.Replace(destPath, resorucePath);
                    if (!File.Exists(sourcePath))
                    {
                        File.Delete(srcPath);
                    }
                }
            }
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }
        /// <summary>
        /// Opens the lesson editor on a fresh lesson with the image resources, course font,
        /// language code and current translator. Only an OK result adds it, at _lessonIndex or at
        /// the end.
        /// </summary>
        private void NewLesson()
        {
            var basicLesson = new BasicLesson();
            if (new LessonEditorView(basicLesson, _lessonResources.ImageResources, Course.CourseFontFamily, GetLanguageCode(), false, _translationUtils) { Owner = this }.ShowDialog() == true)
            {
                if (_lessonIndex >= 0)
                {
                    Course.LessonsSection.Lessons.Insert(_lessonIndex, basicLesson);
                }
                else
                {
                    Course.LessonsSection.Lessons.Add(basicLesson);
                }
                _isChanged = true;
            }
        }
        /// <summary>
        /// Edits the selected lesson in place. The editor works on the live object, so an OK result
        /// only needs to mark the course changed.
        /// </summary>
        private void EditLesson()
        {
            if (lessonsListBox.SelectedItem == null || !_isEnabled)
            {
                return;
            }
            if (new LessonEditorView((BasicLesson)lessonsListBox.SelectedItem, _lessonResources.ImageResources, Course.CourseFontFamily, GetLanguageCode(), true, _translationUtils) { Owner = this }.ShowDialog() == true)
            {
                _isChanged = true;
            }
        }
        /// <summary>
        /// Opens the selected lesson's .lesson file in WordPad, or in Word if starting WordPad
        /// throws, then closes this editor. The path is quoted so names with spaces pass as one
        /// argument.
        /// </summary>
        private void EditExternalLesson()
        {
            if (lessonsListBox.SelectedItem == null || !_isEnabled) { return; }
            if (!CheckChanges()) { return; }
            try
            {
                var lesson = (BasicLesson)lessonsListBox.SelectedItem;
                var fileName = "\"" + Path.Combine(Course.GetCoursePath(), "Lessons", lesson.LessonName + ".lesson") + "\"";
                try
                {
                    System.Diagnostics.Process.Start("WORDPAD.EXE", fileName);
                }
                catch
                {
                    System.Diagnostics.Process.Start("WINWORD.EXE", fileName);
                }
                Close();
            }
            catch (Exception ex) { MessageView.Show(this, ex); }
        }
        /// <summary>
        /// Translates the selected lesson: its practice keys through the key translator, and its
        /// local name and each RTF line through the text translator. Without a translator it asks
        /// the user to pick keyboards and opens the picker instead.
        /// </summary>
        private void TranslateLesson(bool keys = false)
        {
            if (lessonsListBox.SelectedItem == null || !_isEnabled) { return; }
            Cursor = Cursors.Wait;
            try
            {
                if (_translationUtils == null)
                {
                    var msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                    MessageView.Show(this, msg, MessageTypes.Message);
                    OpenTranslateKeyboards();
                    return;
                }

                var lessonItem = (BasicLesson)lessonsListBox.SelectedItem;
                var text = lessonItem.LessonText;
                var keys2 = lessonItem.PracticeText;

                if (!string.IsNullOrEmpty(keys2))
                {
                    var text2 = _translationUtils.TranslateKeyText(keys2);
                    lessonItem.PracticeText = text2;
                }
                try
                {
                    var localText = _translationUtils.TranslateText(lessonItem.LocalName);
                    lessonItem.LocalName = localText;
                    // With word wrap off, each entry in Lines is one real line, so the index from
                    // GetFirstCharIndexFromLine and the line length select exactly that line.
                    trBox.RTFBox.WordWrap = false;
                    trBox.RTFBox.Rtf = text;
                    var firstCharIndex = 0;
                    var nbrChars = 0;

                    for (var i = 0; i < trBox.RTFBox.Lines.Length; i++)
                    {
                        firstCharIndex = trBox.RTFBox.GetFirstCharIndexFromLine(i);
                        nbrChars = trBox.RTFBox.Lines[i].Length;
                        trBox.RTFBox.Select(firstCharIndex, nbrChars);

                        var selText = trBox.RTFBox.SelectedText;
                        // Blank lines and lines that hold an "<IMG_LINK:" marker are kept
                        // unchanged, so image links survive translation.
                        if (!string.IsNullOrWhiteSpace(selText) && selText.IndexOf("<IMG_LINK:") < 0)
                        {
                            selText = selText.Replace("’", "");
                            var texNew = _translationUtils.TranslateText(selText);
                            trBox.RTFBox.SelectedText = texNew;
                        }
                    }
                    // Writing the edited RTF back keeps the formatting, because only the selected
                    // text of each line was replaced.
                    lessonItem.LessonText = trBox.RTFBox.Rtf;
                }
                catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
                _isChanged = true;
                Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
            }
            catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
            finally { Cursor = Cursors.Arrow; }
        }
        /// <summary>
        /// Removes the selected lesson from its section. The bound list updates by itself.
        /// </summary>
        private void DeleteLesson()
        {
            if (lessonsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (BasicLesson)lessonsListBox.SelectedItem;
            Course.LessonsSection.Lessons.Remove(lesson);
            _isChanged = true;
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }
        /// <summary>
        /// Moves the selected lesson up one place and keeps it selected. Example: index 3 is
        /// removed and inserted at 2, then index 2 is selected. The first item does not move.
        /// </summary>
        private void UpLesson()
        {
            if (lessonsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (BasicLesson)lessonsListBox.SelectedItem;
            var index = Course.LessonsSection.Lessons.IndexOf(lesson);
            if (index > 0)
            {
                Course.LessonsSection.Lessons.Remove(lesson);
                Course.LessonsSection.Lessons.Insert(index - 1, lesson);
                lessonsListBox.SelectedIndex = index - 1;
                _isChanged = true;
            }
        }
        /// <summary>
        /// Mirror of UpLesson: an item not already last moves from index i to i+1 and stays
        /// selected.
        /// </summary>
        private void DownLesson()
        {
            if (lessonsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (BasicLesson)lessonsListBox.SelectedItem;
            var index = Course.LessonsSection.Lessons.IndexOf(lesson);
            if (index < Course.LessonsSection.Lessons.Count - 1)
            {
                Course.LessonsSection.Lessons.Remove(lesson);
                Course.LessonsSection.Lessons.Insert(index + 1, lesson);
                lessonsListBox.SelectedIndex = index + 1;
                _isChanged = true;
            }
        }
        /// <summary>
        /// Like NewLesson, but the practice editor gets no image resources and no translator.
        /// </summary>
        private void NewPractice()
        {
            var practiceLesson = new PracticeLesson();
            if (new PracticeEditorView(practiceLesson, Course.CourseFontFamily, GetLanguageCode(), false, null) { Owner = this }.ShowDialog() == true)
            {
                if (_practiceIndex >= 0)
                {
                    Course.PracticesSection.Lessons.Insert(_practiceIndex, practiceLesson);
                }
                else
                {
                    Course.PracticesSection.Lessons.Add(practiceLesson);
                }
                _isChanged = true;
            }
        }
        private void EditPractice()
        {
            if (practicesListBox.SelectedItem == null || !_isEnabled)
            {
                return;
            }
            if (new PracticeEditorView((PracticeLesson)practicesListBox.SelectedItem, Course.CourseFontFamily, GetLanguageCode(), true, null) { Owner = this }.ShowDialog() == true)
            {
                _isChanged = true;
            }
        }
        /// <summary>
        /// With keys=true each chapter is translated as key sequences. Otherwise each chapter is
        /// split on '\n' and each non-blank line is right-trimmed, translated and followed by
        /// Environment.NewLine. Example: "ab\ncd" becomes T(ab) + newline + T(cd) + newline. Blank
        /// lines are copied as they are, without an added newline.
        /// </summary>
        private void TranslatePractice(bool keys = false)
        {
            if (practicesListBox.SelectedItem == null || !_isEnabled) { return; }
            Cursor = Cursors.Wait;
            try
            {
                if (_translationUtils == null)
                {
                    var msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                    MessageView.Show(this, msg, MessageTypes.Message);
                    OpenTranslateKeyboards();
                    return;
                }
                var lessonItem = (PracticeLesson)practicesListBox.SelectedItem;

                try
                {
                    // The local name is translated in its own try, so a failure there is reported
                    // and the chapters are still translated.
                    var practiceText = _translationUtils.TranslateText(lessonItem.LocalName);
                    lessonItem.LocalName = practiceText;
                }
                catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }

                if (keys)
                {
                    for (var i = 0; i < lessonItem.Chapters.Count; i++)
                    {
                        var chapterKeys = lessonItem.Chapters[i];
                        var keysNew = _translationUtils.TranslateKeyText(chapterKeys);
                        lessonItem.Chapters[i] = keysNew;
                    }
                }
                else
                {
                    try
                    {
                        for (var i = 0; i < lessonItem.Chapters.Count; i++)
                        {
                            var lines = lessonItem.Chapters[i].Split("\n".ToCharArray());
                            var linesNew = "";
                            foreach (var line in lines)
                            {
                                if (!string.IsNullOrWhiteSpace(line))
                                {
                                    linesNew = linesNew + _translationUtils.TranslateText(line.TrimEnd()) + Environment.NewLine;
                                }
                                else
                                {
                                    linesNew += line;
                                }
                            }
                            lessonItem.Chapters[i] = linesNew;
                        }
                    }
                    catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
                }
                _isChanged = true;
                Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
            }
            catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
            finally { Cursor = Cursors.Arrow; }
        }
        private void DeletePractice()
        {
            if (practicesListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (PracticeLesson)practicesListBox.SelectedItem;
            Course.PracticesSection.Lessons.Remove(lesson);
            _isChanged = true;
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }
        private void UpPractice()
        {
            if (practicesListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (PracticeLesson)practicesListBox.SelectedItem;
            var index = Course.PracticesSection.Lessons.IndexOf(lesson);
            if (index > 0)
            {
                Course.PracticesSection.Lessons.Remove(lesson);
                Course.PracticesSection.Lessons.Insert(index - 1, lesson);
                practicesListBox.SelectedIndex = index - 1;
                _isChanged = true;
            }
        }
        private void DownPractice()
        {
            if (practicesListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (PracticeLesson)practicesListBox.SelectedItem;
            var index = Course.PracticesSection.Lessons.IndexOf(lesson);
            if (index < Course.PracticesSection.Lessons.Count - 1)
            {
                Course.PracticesSection.Lessons.Remove(lesson);
                Course.PracticesSection.Lessons.Insert(index + 1, lesson);
                practicesListBox.SelectedIndex = index + 1;
                _isChanged = true;
            }
        }
        /// <summary>
        /// Test lessons are created without a translator, while EditTest passes the current one.
        /// </summary>
        private void NewTest()
        {
            var testLesson = new TestLesson();
            if (new TestEditorView(testLesson, Course.CourseFontFamily, GetLanguageCode(), false, null) { Owner = this }.ShowDialog() == true)
            {
                if (_testIndex >= 0)
                {
                    Course.TestsSection.Lessons.Insert(_testIndex, testLesson);
                }
                else
                {
                    Course.TestsSection.Lessons.Add(testLesson);
                }
                _isChanged = true;
            }
        }
        private void EditTest()
        {
            if (testsListBox.SelectedItem == null || !_isEnabled)
            {
                return;
            }
            if (new TestEditorView((TestLesson)testsListBox.SelectedItem, Course.CourseFontFamily, GetLanguageCode(), true, _translationUtils) { Owner = this }.ShowDialog() == true)
            {
                _isChanged = true;
            }
        }
        /// <summary>
        /// Translates the selected test's local name and chapters line by line, like the text mode
        /// of TranslatePractice. Each chapter is then trimmed, so the trailing newline after its
        /// last line is dropped.
        /// </summary>
        private void TranslateTests()
        {
            if (testsListBox.SelectedItem == null || !_isEnabled) { return; }
            Cursor = Cursors.Wait;
            try
            {
                if (_translationUtils == null)
                {
                    var msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                    MessageView.Show(this, msg, MessageTypes.Message);
                    OpenTranslateKeyboards();
                    return;
                }
                var lessonItem = (TestLesson)testsListBox.SelectedItem;
                try
                {
                    var practiceText = _translationUtils.TranslateText(lessonItem.LocalName);
                    lessonItem.LocalName = practiceText;

                    for (var i = 0; i < lessonItem.Chapters.Count; i++)
                    {
                        var lines = lessonItem.Chapters[i].Split("\n".ToCharArray());
                        var linesNew = "";
                        foreach (var line in lines)
                        {
                            if (!string.IsNullOrWhiteSpace(line))
                            {
                                linesNew = linesNew + _translationUtils.TranslateText(line.TrimEnd()) + Environment.NewLine;
                            }
                            else
                            {
                                linesNew += line;
                            }
                        }
                        // Trim also removes leading and trailing blank lines of the chapter.
                        lessonItem.Chapters[i] = linesNew.Trim();
                    }
                    _isChanged = true;
                    Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
                }
                catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
            }
            catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
            finally { Cursor = Cursors.Arrow; }
        }
        private void DeleteTest()
        {
            if (testsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (TestLesson)testsListBox.SelectedItem;
            Course.TestsSection.Lessons.Remove(lesson);
            _isChanged = true;
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }
        private void UpTest()
        {
            if (testsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (TestLesson)testsListBox.SelectedItem;
            var index = Course.TestsSection.Lessons.IndexOf(lesson);
            if (index > 0)
            {
                Course.TestsSection.Lessons.Remove(lesson);
                Course.TestsSection.Lessons.Insert(index - 1, lesson);
                testsListBox.SelectedIndex = index - 1;
                _isChanged = true;
            }
        }
        private void DownTest()
        {
            if (testsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (TestLesson)testsListBox.SelectedItem;
            var index = Course.TestsSection.Lessons.IndexOf(lesson);
            if (index < Course.TestsSection.Lessons.Count - 1)
            {
                Course.TestsSection.Lessons.Remove(lesson);
                Course.TestsSection.Lessons.Insert(index + 1, lesson);
                testsListBox.SelectedIndex = index + 1;
                _isChanged = true;
            }
        }
        private void NewGame()
        {
            var gameLesson = new GameLesson();
            if (new GameEditorView(gameLesson, Course.CourseFontFamily, GetLanguageCode(), false, null) { Owner = this }.ShowDialog() == true)
            {
                if (_gameIndex >= 0)
                {
                    Course.GamesSection.Lessons.Insert(_gameIndex, gameLesson);
                }
                else
                {
                    Course.GamesSection.Lessons.Add(gameLesson);
                }
                _isChanged = true;
            }
        }
        private void EditGame()
        {
            if (gamesListBox.SelectedItem == null || !_isEnabled)
            {
                return;
            }
            if (new GameEditorView((GameLesson)gamesListBox.SelectedItem, Course.CourseFontFamily, GetLanguageCode(), true, null) { Owner = this }.ShowDialog() == true)
            {
                _isChanged = true;
            }
        }
        /// <summary>
        /// Translates the selected game's local name and its single LessonText line by line. As in
        /// practices, translated lines end with Environment.NewLine and blank lines are copied
        /// unchanged.
        /// </summary>
        private void TranslateGames()
        {
            if (gamesListBox.SelectedItem == null || !_isEnabled) { return; }
            Cursor = Cursors.Wait;
            try
            {
                if (_translationUtils == null)
                {
                    var msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                    MessageView.Show(this, msg, MessageTypes.Message);
                    OpenTranslateKeyboards();
                    return;
                }

                var lessonItem = (GameLesson)gamesListBox.SelectedItem;

                try
                {
                    var practiceText = _translationUtils.TranslateText(lessonItem.LocalName);
                    lessonItem.LocalName = practiceText;
                    var lines = lessonItem.LessonText.Split("\n".ToCharArray());
                    var linesNew = "";
                    foreach (var line in lines)
                    {
                        if (!string.IsNullOrWhiteSpace(line))
                        {
                            linesNew = linesNew + _translationUtils.TranslateText(line.TrimEnd()) + Environment.NewLine;
                        }
                        else
                        {
                            linesNew += line;
                        }
                    }
                    lessonItem.LessonText = linesNew;
                }
                catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
                _isChanged = true;
                Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
            }
            catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
            finally { Cursor = Cursors.Arrow; }
        }
        private void DeleteGame()
        {
            if (gamesListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (GameLesson)gamesListBox.SelectedItem;
            Course.GamesSection.Lessons.Remove(lesson);
            _isChanged = true;
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }
        private void UpGame()
        {
            if (gamesListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (GameLesson)gamesListBox.SelectedItem;
            var index = Course.GamesSection.Lessons.IndexOf(lesson);
            if (index > 0)
            {
                Course.GamesSection.Lessons.Remove(lesson);
                Course.GamesSection.Lessons.Insert(index - 1, lesson);
                gamesListBox.SelectedIndex = index - 1;
                _isChanged = true;
            }
        }
        private void DownGame()
        {
            if (gamesListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (GameLesson)gamesListBox.SelectedItem;
            var index = Course.GamesSection.Lessons.IndexOf(lesson);
            if (index < Course.GamesSection.Lessons.Count - 1)
            {
                Course.GamesSection.Lessons.Remove(lesson);
                Course.GamesSection.Lessons.Insert(index + 1, lesson);
                gamesListBox.SelectedIndex = index + 1;
                _isChanged = true;
            }
        }
        /// <summary>
        /// Kids lessons get the kids image resources instead of the lesson ones.
        /// </summary>
        private void NewKid()
        {
            var kidLesson = new KidLesson();
            if (new KidEditorView(kidLesson, _kidsResources.ImageResources, Course.CourseFontFamily, GetLanguageCode(), false, null) { Owner = this }.ShowDialog() == true)
            {
                if (_kidIndex >= 0)
                {
                    Course.KidsSection.Lessons.Insert(_kidIndex, kidLesson);
                }
                else
                {
                    Course.KidsSection.Lessons.Add(kidLesson);
                }
                _isChanged = true;
            }
        }
        private void EditKid()
        {
            if (kidsListBox.SelectedItem == null || !_isEnabled)
            {
                return;
            }
            if (new KidEditorView((KidLesson)kidsListBox.SelectedItem, _kidsResources.ImageResources, Course.CourseFontFamily, GetLanguageCode(), true, null) { Owner = this }.ShowDialog() == true)
            {
                _isChanged = true;
            }
        }
        /// <summary>
        /// Translates the selected kids lesson's local name and the text of each chapter in one
        /// call per chapter.
        /// </summary>
        private void TranslateKids()
        {
            if (kidsListBox.SelectedItem == null || !_isEnabled) { return; }
            Cursor = Cursors.Wait;
            try
            {
                if (_translationUtils == null)
                {
                    var msg = AppUtils.GetLocalString("StrSelectTranslation", "Please select translation from and to keyboards");
                    MessageView.Show(this, msg, MessageTypes.Message);
                    OpenTranslateKeyboards();
                    return;
                }
                var lessonItem = (KidLesson)kidsListBox.SelectedItem;
                try
                {
                    var localText = _translationUtils.TranslateText(lessonItem.LocalName);
                    lessonItem.LocalName = localText;
                    for (var i = 0; i < lessonItem.Chapters.Count; i++)
                    {
                        var practiceText = lessonItem.Chapters[i].Text;
                        var practiceTextNew = _translationUtils.TranslateText(practiceText);

                        lessonItem.Chapters[i].Text = practiceTextNew;
                        // Chapters whose original text is shorter than 3 characters lose their
                        // image link. Example: a chapter "a" keeps its translated text but
                        // ImageName becomes null.
                        if (practiceText.Length < 3)
                        {
                            lessonItem.Chapters[i].ImageName = null;
                        }
                    }
                }
                catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
                _isChanged = true;
                Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
            }
            catch (Exception ex) { MessageView.Show(this, ex.Message, MessageTypes.Message); }
            finally { Cursor = Cursors.Arrow; }
        }
        private void DeleteKid()
        {
            if (kidsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (KidLesson)kidsListBox.SelectedItem;
            Course.KidsSection.Lessons.Remove(lesson);
            _isChanged = true;
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }
        private void UpKid()
        {
            if (kidsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (KidLesson)kidsListBox.SelectedItem;
            var index = Course.KidsSection.Lessons.IndexOf(lesson);
            if (index > 0)
            {
                Course.KidsSection.Lessons.Remove(lesson);
                Course.KidsSection.Lessons.Insert(index - 1, lesson);
                kidsListBox.SelectedIndex = index - 1;
                _isChanged = true;
            }
        }
        private void DownKid()
        {
            if (kidsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (KidLesson)kidsListBox.SelectedItem;
            var index = Course.KidsSection.Lessons.IndexOf(lesson);
            if (index < Course.KidsSection.Lessons.Count - 1)
            {
                Course.KidsSection.Lessons.Remove(lesson);
                Course.KidsSection.Lessons.Insert(index + 1, lesson);
                kidsListBox.SelectedIndex = index + 1;
                _isChanged = true;
            }
        }
        /// <summary>
        /// The numeric editor takes no language code and no translator, only the course font.
        /// </summary>
        private void NewNumeric()
        {
            var numericLesson = new NumericLesson();
            if (new NumericEditorView(numericLesson, Course.CourseFontFamily, false, null) { Owner = this }.ShowDialog() == true)
            {
                if (_numericIndex >= 0)
                {
                    Course.NumericSection.Lessons.Insert(_numericIndex, numericLesson);
                }
                else
                {
                    Course.NumericSection.Lessons.Add(numericLesson);
                }
                _isChanged = true;
            }
        }
        private void EditNumeric()
        {
            if (numericsListBox.SelectedItem == null || !_isEnabled)
            {
                return;
            }
            if (new NumericEditorView((NumericLesson)numericsListBox.SelectedItem, Course.CourseFontFamily, true, null) { Owner = this }.ShowDialog() == true)
            {
                _isChanged = true;
            }
        }
        private void DeleteNumeric()
        {
            if (numericsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (NumericLesson)numericsListBox.SelectedItem;
            Course.NumericSection.Lessons.Remove(lesson);
            _isChanged = true;
            Toast.Show(AppUtils.GetLocalString("StrDone", "Done"), false);
        }
        private void UpNumeric()
        {
            if (numericsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (NumericLesson)numericsListBox.SelectedItem;
            var index = Course.NumericSection.Lessons.IndexOf(lesson);
            if (index > 0)
            {
                Course.NumericSection.Lessons.Remove(lesson);
                Course.NumericSection.Lessons.Insert(index - 1, lesson);
                numericsListBox.SelectedIndex = index - 1;
                _isChanged = true;
            }
        }
        private void DownNumeric()
        {
            if (numericsListBox.SelectedItem == null)
            {
                return;
            }
            var lesson = (NumericLesson)numericsListBox.SelectedItem;
            var index = Course.NumericSection.Lessons.IndexOf(lesson);
            if (index < Course.NumericSection.Lessons.Count - 1)
            {
                Course.NumericSection.Lessons.Remove(lesson);
                Course.NumericSection.Lessons.Insert(index + 1, lesson);
                numericsListBox.SelectedIndex = index + 1;
                _isChanged = true;
            }
        }
        /// <summary>
        /// Prepares the translation popup. The "from" list defaults to the first English keyboard
        /// whose name contains "UK" and, in any case, "QWERTY", or else to any English keyboard.
        /// The "to" list defaults to the first keyboard for the course language. Existing
        /// selections are kept. The popup only collects choices, and AddTranslator builds the
        /// translator.
        /// </summary>
        private void OpenTranslateKeyboards()
        {
            if (fromKeyboardsComboBox.ItemsSource == null)
            {
                fromKeyboardsComboBox.ItemsSource = KeyboardUtils.Keyboards;
            }

            if (fromKeyboardsComboBox.SelectedItem == null)
            {
                foreach (var keyb in KeyboardUtils.Keyboards)
                {
                    // "UK" is matched case-sensitively and "QWERTY" after upper-casing, so
                    // "English UK Qwerty" matches but "English uk Qwerty" does not.
                    if (keyb.Language == "English" && keyb.Name.IndexOf("UK") > -1 && keyb.Name.ToUpper().IndexOf("QWERTY") > -1)
                    {
                        fromKeyboardsComboBox.SelectedItem = keyb;
                        break;
                    }
                }
            }

            if (fromKeyboardsComboBox.SelectedItem == null)
            {
                foreach (var keyb in KeyboardUtils.Keyboards)
                {
                    if (keyb.Language == "English")
                    {
                        fromKeyboardsComboBox.SelectedItem = keyb;
                        break;
                    }
                }
            }

            if (toKeyboardsComboBox.ItemsSource == null)
            {
                toKeyboardsComboBox.ItemsSource = KeyboardUtils.Keyboards;
            }
            if (languageComboBox.SelectedItem != null && toKeyboardsComboBox.SelectedItem == null)
            {
                var lan = (LanguageItem)languageComboBox.SelectedItem;
                foreach (var keyb in KeyboardUtils.Keyboards)
                {
                    if (keyb.Language == lan.Name)
                    {
                        toKeyboardsComboBox.SelectedItem = keyb;
                        break;
                    }
                }
            }
            translationPopup.IsOpen = true;
        }
        /// <summary>
        /// Drops the translator and both keyboard choices. Called on course load and on language
        /// change, so the next translation asks for a fresh pair.
        /// </summary>
        private void ClearTranslateKeyboard()
        {
            _translationUtils = null;
            fromKeyboardsComboBox.SelectedIndex = -1;
            toKeyboardsComboBox.SelectedIndex = -1;
        }
        /// <summary>
        /// Builds the translator from the two chosen keyboards and closes the popup. If either
        /// keyboard is missing it does nothing and leaves the popup open.
        /// </summary>
        private void AddTranslator()
        {
            if (fromKeyboardsComboBox.SelectedItem == null || toKeyboardsComboBox.SelectedItem == null)
            {
                return;
            }
            var fromKeyboard = (KeyboardItem)fromKeyboardsComboBox.SelectedItem;
            var toKeyboard = (KeyboardItem)toKeyboardsComboBox.SelectedItem;
            _translationUtils = new TranslationUtils(fromKeyboard, toKeyboard);
            translationPopup.IsOpen = false;
        }
    }
}
