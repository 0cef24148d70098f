/*
 * Runs a timed typing exam in one window, from loading the exam file to saving a certificate
 * image. The tab control is driven in code through SelectedIndex: index 0 is the details page that
 * Load fills in, index 1 is shown by StartExam for typing, and index 2 is selected by Submit after
 * GenerateCertificate fills in the certificate. Calls must follow this order: Load sets _exam,
 * StartExam arms _toBeStarted, the first key press inside the text starts the clock and the
 * DispatcherTimer, and each tick checks the time limit. Submit then scores the typed text, and
 * once the certificate page has rendered it saves a PNG to the desktop.
 */
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using TypingTutor.Utils;
using TypingTutor.Properties;
using TypingTutor.Models;
using System.Windows.Media.Imaging;
using System.Windows.Media;
using DrawingF = System.Drawing;
using FormsF = System.Windows.Forms;
using WindowsF = System.Windows.Forms;
using IOPath = System.IO.Path;
using System.Windows.Threading;
using TypingTutor.Controls;
using System.Printing;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for ExamView.xaml
    /// </summary>
    public partial class ExamView : Window
    {
        # region Object Declaration

        /// <summary>
        /// Set once by the constructor; InitializeProperties later reads its Name, so the window
        /// must be constructed before it loads.
        /// </summary>
        UserItem _userItem;
        /// <summary>
        /// Path of the exam file most recently chosen; Load reads it instead of taking a parameter,
        /// so LoadExam and LoadKCT assign it first.
        /// </summary>
        string _filePath = "";
        /// <summary>
        /// Stays null until Load succeeds; most exam methods dereference it without a null check
        /// and depend on the start button being usable only after a load.
        /// </summary>
        Exam _exam = null;

        /// <summary>
        /// Reset to now by CancelExam, then overwritten on the first key press that counts, so
        /// elapsed time is measured from that key press and not from the Start button.
        /// </summary>
        DateTime _startTime;
        DateTime _endTime;
        /// <summary>
        /// Shared by CalculateTime and its callers; both fields are only refreshed when
        /// CalculateTime runs, on each timer tick and during certificate generation.
        /// </summary>
        TimeSpan _durationTimeSpan;
        double _durationMinutes;
        /// <summary>
        /// Set by StartExam and cleared by the first key press that counts, so the timer starts
        /// only once for each exam attempt.
        /// </summary>
        bool _toBeStarted = false;
        /// <summary>
        /// Ticks every 40 ms, about 25 times a second, to refresh the elapsed and remaining time
        /// shown on screen.
        /// </summary>
        protected DispatcherTimer _examTimer = new DispatcherTimer();
        /// <summary>
        /// Kept after GenerateCertificate so the comparison button can open the detailed view; it
        /// stays null when the comparison fails and the raw count fallback is used.
        /// </summary>
        List<CompareItem> _compareItems = null;

        #endregion

        #region Initialize
        /// <summary>
        /// Only stores the user; event wiring and the default field values are set up in
        /// InitializeProperties, which runs from Window_Loaded.
        /// </summary>
        public ExamView(UserItem user)
        {
            //To initialize
            InitializeComponent();
            _userItem = user;
        }

        /// <summary>
        /// Wires every typing box event here instead of in XAML, so this method must run only once;
        /// a second call would attach every handler twice.
        /// </summary>
        private void InitializeProperties()
        {
            try
            {
                //Font size
                practiceTextBox.FontSize = Settings.Default.PracticeTextFontSize;
                // Both sizes come from the user settings, so the text being copied and the text
                // being typed can be sized separately.
                typeTextBox.FontSize = Settings.Default.PracticeTypingFontSize;


                //To set rich text box properties
                practiceTextBox.ShortcutsEnabled = false;
                // Stops keyboard shortcuts in both boxes, so the exam text cannot simply be copied
                // and pasted into the answer.
                typeTextBox.ShortcutsEnabled = false;

                //To set timer
                _examTimer.Interval = TimeSpan.FromMilliseconds(40);
                _examTimer.Tick += new EventHandler(ExamTimer_Tick);
                typeTextBox.KeyPress += TypeTextBox_KeyPress;
                typeTextBox.SelectionChanged += TypeTextBox_SelectionChanged;
                typeTextBox.GotFocus += TypeTextBox_GotFocus;
                practiceTextBox.TextChanged += PracticeTextBox_TextChanged;

                //To set tab items height
                detailsTabItem.Height = 0;
                // A height of zero hides the tab headers, so the user cannot move between pages
                // except through the buttons that set SelectedIndex.
                examTabItem.Height = 0;
                certificateTabItem.Height = 0;

                //TO set default fields
                studentNameTextBox.Text = _userItem.Name;
            }
            catch (Exception ex)
            {
                // Any failure during setup is reported to the user rather than stopping the window
                // from opening.
                MessageView.Show(this,ex);
            }
        }

        #endregion

        #region Load
        /// <summary>
        /// Resets any running exam first, then asks for a .typeexam file; if the dialog is
        /// cancelled nothing else changes, apart from the reset already done.
        /// </summary>
        private void LoadExam()
        {
            //Properties
            CancelExam();


            //Get Save file
            FileDialogItem item = new FileDialogItem(FileDialogTypes.Open, "Exam file|*.typeexam");

            //initialize file dialog
            FileDialogView view = new FileDialogView(item, this);

            //Get result
            bool? result = view.ShowDialog();
            if (result == true)
            {
                //Get File Path
                _filePath = item.FileName;

                //Load
                Load();

            }
        }

        /// <summary>
        /// Loads the exam bundled under the application folder at Resources/Exam/KCT.typeexam,
        /// resetting any running exam first in the same way LoadExam does.
        /// </summary>
        private void LoadKCT()
        {
            //Cancel
            CancelExam();

            //Get file path
            string filePath = IOPath.Combine(FileUtils.GetAppPath(), "Resources", "Exam","KCT.typeexam");

            _filePath = filePath;

            //Load
            Load();
        }

        /// <summary>
        /// Returns without any message if the path is blank or the file does not exist, so a
        /// missing bundled exam leaves the window as it was after CancelExam.
        /// </summary>
        private void Load()
        {
            //Get file path
            if (string.IsNullOrWhiteSpace(_filePath))
            {
                return;
            }

            if (!File.Exists(_filePath))
            {
                return;
            }

            //To get exam
            Exam exam = new Exam();
            // Errors thrown while reading the file reach the button handler's catch, and _exam
            // keeps its previous value because it is assigned only after this call.
            exam.Load(_filePath);


            //Set exam
            _exam = exam;

            //Enable tab control
            tabControl.IsEnabled = true;



            //To populate fields
            PopulateFields();
        }

        /// <summary>
        /// Copies the exam's settings into both the details page and the top bar, and sets up the
        /// certificate, photo and typing areas for this exam.
        /// </summary>
        private void PopulateFields()
        {
            //To populate top section
            idTextBlock.Text = _exam.Id;
            examIdTopTextBlock.Text = _exam.Id;
            titleTextBlock.Text = _exam.Title;
            titleTopTextBlock.Text = _exam.Title;
            languageTextBlock.Text = _exam.Language;
            // Duration is stored in minutes; for example 90 becomes 01:30 on screen.
            durationTextBlock.Text = TimeSpan.FromMinutes(_exam.Duration).ToString(@"hh\:mm");
            durationTopTextBlock.Text = durationTextBlock.Text;
            wpmTextBlock.Text = _exam.WPM.ToString();
            // The pass accuracy is shown with a percent sign appended, so a value of 90 appears as
            // 90%.
            accuracyTextBlock.Text = _exam.Accuracy.ToString() + "%";



            //To certificate parameters
            if (_exam.Certificate)
            {
                certificateTitleTextBox.Visibility = Visibility.Visible;

                logoImage.Visibility = Visibility.Visible;

                certificateTitleTextBox.Text = _exam.CertificateTitle;
                resultCertificateTitleTextBox.Text = _exam.CertificateTitle;

                // With no logo stored in the exam, a packaged logo is used only when the
                // certificate title contains a specific marker string; in any other case logoImage
                // keeps whatever source it had.
                if (_exam.Logo == null)
                {                   
                        // The match ignores case because the title is lowercased before the
                        // search.
                        if (_exam.CertificateTitle.ToLower().IndexOf("talsator") >= 0)
                        {
                            BitmapImage bmp = new BitmapImage(new Uri("pack://application:,,,/TypingTutor;component/Images/General/CertificateLogo.png"));
                            logoImage.Source = bmp;
                        }
                 
                }
                else
                {
                    // A logo carried by the exam file always takes priority over the packaged one.
                    logoImage.Source = _exam.Logo;
                }

            }
            else
            {
                // For exams without a certificate, both the title box and the logo are hidden.
                certificateTitleTextBox.Visibility = Visibility.Collapsed;

                logoImage.Visibility = Visibility.Collapsed;
               
            }


            //To populate photo section
            if (_exam.PhotoRequired)
            {
                photoGrid.IsEnabled = true;
                resultPhotoGrid.Visibility = Visibility.Visible;

                // The stamp is shown only when the exam title contains the same marker string
                // checked for the logo.
                stampImage.Visibility = _exam.Title.ToLower().IndexOf("talsator") > -1 ? Visibility.Visible : Visibility.Collapsed;

                photoRequiredTextBlock.Text = AppUtils.GetLocalString("StrRequired", "Required");

            }
            else
            {
                // Clears any photo left from an earlier exam, so a photo is not carried onto the
                // certificate of an exam that does not require one.
                RemovePhoto();
                photoGrid.IsEnabled = true;
                resultPhotoGrid.Visibility = Visibility.Collapsed;
                stampImage.Visibility = Visibility.Collapsed;
                photoRequiredTextBlock.Text = AppUtils.GetLocalString("StrNotRequired", "Not required");
            }


            //To populate practice area
            practiceTextBox.Text = _exam.Text;
            // Clears the previous result and typed text so that a new load starts from a blank
            // answer.
            resultNetTextBox.Text = string.Empty;
            typeTextBox.Text = string.Empty;

            //To student details section
            studentGroup.IsEnabled = true;

            //To populate agency section
            agencyGroup.IsEnabled = true;

            //To set focus
            studentNameTextBox.Focus();
            // Enabled only here, after _exam is set, so Validate and StartExam can rely on an exam
            // being loaded.
            startButton.IsEnabled = true;
        }


        #endregion

        #region  Exam
        /// <summary>
        /// The same bitmap is shown in the details photo and in the certificate photo, so the two
        /// always match.
        /// </summary>
        private void OpenPhoto()
        {
            FileDialogItem fileDialogItem = new FileDialogItem(FileDialogTypes.Open, "PNG JPEG|*.png;*.jpg;*.jpeg");
            bool? result = new FileDialogView(fileDialogItem, this).ShowDialog();

            if (result == true)
            {
                // The image is built from the file path that the dialog returned.
                BitmapImage bmp = new BitmapImage(new Uri(fileDialogItem.FileName));
                photoImage.Source = bmp;
                resultPhotoImage.Source = bmp;
            }
        }

        /// <summary>
        /// Clears both photo sources; Validate treats a null photoImage source as a missing photo.
        /// </summary>
        private void RemovePhoto()
        {
            photoImage.Source = null;
            resultPhotoImage.Source = null;
        }

        /// <summary>
        /// Requires a student name, an agent name, an agency name and a ticked agency box, plus a
        /// photo when the exam asks for one; an unset agency box (null) passes this check because
        /// only an explicit false fails it.
        /// </summary>
        private bool Validate()
        {
            if (string.IsNullOrWhiteSpace(studentNameTextBox.Text) || string.IsNullOrWhiteSpace(agentNameTextBox.Text) || string.IsNullOrWhiteSpace(agencyNameTextBox.Text) || agnecyCheckBox.IsChecked == false || (_exam.PhotoRequired && photoImage.Source == null))
            {
                string message = AppUtils.GetLocalString("StrEnterMandatoryFields", "Please enter mandatory fields");
                MessageView.Show(this, message, MessageTypes.Message);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Prepares the typing page without starting the clock: the timer starts on the first key
        /// press that counts, through _toBeStarted.
        /// </summary>
        private void StartExam()
        {
            //To validate
            if (!Validate())
            {
                return;
            }

            //Tab view
            tabControl.SelectedIndex = 1;
            // Resets the elapsed minutes so CheckTime does not work from the value of an earlier
            // attempt.
            _durationMinutes = 0;


            //To init values
            typeTextBox.Text = "";
            typeTextBox.Focus();
            backButton.IsEnabled = true;
            // Submit stays disabled until typing actually begins, and Back stays enabled until
            // then.
            submitButton.IsEnabled = false;
            _toBeStarted = true;

        }

        /// <summary>
        /// Stops the timer and returns to the details page; _startTime is reset to now so the top
        /// bar shows a start time even before typing begins.
        /// </summary>
        private void CancelExam()
        {
            //To stop timer
            _examTimer.Stop();

            //To go back
            tabControl.SelectedIndex = 0;

            //To initialize timer
            _startTime = DateTime.Now;
            startTimeTopTextBlock.Text = _startTime.ToString("HH:mm:ss");
            _durationMinutes = 0;
        }

        /// <summary>
        /// Runs on each tick: refreshes the elapsed time, shows the time left, and submits once the
        /// limit is reached.
        /// </summary>
        private void CheckTime()
        {
            CalculateTime();
            timeTakenDigitalControl.Text = _durationTimeSpan.ToString(@"hh\:mm\:ss");

            // For example, with a 10 minute exam and 7.5 minutes elapsed, 2.5 minutes are left and
            // the top bar shows 00:02:30.
            double leftMinutes = _exam.Duration - _durationMinutes;
            timeLeftTopTextBlock.Text = TimeSpan.FromMinutes(leftMinutes).ToString(@"hh\:mm\:ss");
            // The comparison uses greater-than-or-equal, so submission happens on the first tick
            // at or after the limit, which can be up to about 40 ms late.
            if (_durationMinutes>= _exam.Duration)
            {
                // The timer stops before the modal message appears; otherwise ticks queued while
                // the message is open could submit the exam a second time.
                _examTimer.Stop();
                MessageView.Show(this, AppUtils.GetLocalString("StrExamTimeFinished", "Your exam time has been finished"), MessageTypes.Message);
                Submit();
            }
        }

        /// <summary>
        /// Elapsed time is measured from _startTime to now, so the value keeps growing while the
        /// window is open even if the timer is stopped.
        /// </summary>
        private void CalculateTime()
        {
            _durationTimeSpan = DateTime.Now - _startTime;
            _durationMinutes = _durationTimeSpan.TotalMinutes;
        }

        /// <summary>
        /// Records the end time, fills in the certificate, then switches to the certificate page.
        /// </summary>
        private void Submit()
        {
            //To get end time
            _examTimer.Stop();
            _endTime = DateTime.Now;

            //To generate result
            GenerateCertificate();

            //Go to result
            tabControl.SelectedIndex = 2;

            //To save
            Dispatcher.BeginInvoke(DispatcherPriority.ContextIdle,
                  new Action(() =>
                  {

                      SaveCertificate(true);
                  }));
        }

        /// <summary>
        /// Both limits include their threshold: with an exam WPM of 30 and accuracy of 90, a result
        /// of 30 WPM at 90% passes, while 32 WPM at 89% fails.
        /// </summary>
        private bool IsPassed(double wpm, double accuracy)
        {
            if (wpm < _exam.WPM)
            {
                return false;
            }

            if (accuracy < _exam.Accuracy)
            {
                return false;
            }

            return true;
        }
        /// <summary>
        /// Scores the typed text against the exam text and fills in every certificate field; the
        /// certificate is filled in whether the exam is passed or failed, and only the wording
        /// changes.
        /// </summary>
        private void GenerateCertificate()
        {
            try
            {
                // Refreshes _durationTimeSpan and _durationMinutes just before scoring, so the
                // stored duration values match the moment of submission.
                CalculateTime();

                //To get comparsion
                CompareResult result = null;
                try
                {
                    CompareUtils compareUtils = new CompareUtils();

                    // The detailed comparison works on _exam.Text, while the fallback below uses
                    // practiceTextBox.Text; PopulateFields set the practice box from _exam.Text,
                    // so both hold the same text.
                    _compareItems = compareUtils.CompareText(_exam.Text, typeTextBox.Text);
                    result = new CompareResult(_startTime, _endTime,_compareItems);
                }
                catch (Exception ex)
                {
                    // If the detailed comparison throws, the error is shown as a toast and the
                    // score is rebuilt from raw character, word, error and typo counts, so a
                    // certificate is still produced.
                    Toast.Show(ex);

                    int totalRaw = CompareUtils.GetRawLength(practiceTextBox.Text);
                    int wordsRaw = CompareUtils.GetRawWordCount(practiceTextBox.Text);
                    int errorsRaw = CompareUtils.GetRawErrorCount(practiceTextBox.Text, typeTextBox.Text);
                    int typosRaw = CompareUtils.GetRawTypoCount(practiceTextBox.Text, typeTextBox.Text);
                    int totalWordsRaw = CompareUtils.GetRawWordCount(typeTextBox.Text);
                    result = new CompareResult(_startTime, _endTime, wordsRaw, totalRaw, errorsRaw, typosRaw, totalWordsRaw);
                }

                //To get values

                resultTextBox.Text = "has successfully  completed";
                // The pass test runs twice, once for the certificate wording and once for the
                // message, with the same inputs each time.
                if (!IsPassed(result.WPM, result.Accuracy))
                    resultTextBox.Text = "has failed to complete";

                resultStudentNameTextBlock.Text = studentNameTextBox.Text;
                resultAgencyTextBox.Text = agencyNameTextBox.Text;
                resultAgentTextBox.Text = agentNameTextBox.Text;
                resultDateTextBox.Text = DateTime.Now.ToString("dd-MMM-yyyy");
                resultWordsTextBox.Text = result.Words.ToString();
                resultWpmTextBox.Text = result.WPM.ToString();
                // Accuracy keeps at most two decimal places, so 97.456 shows as 97.46% and 98
                // shows as 98%.
                resultAccuracyTextBox.Text = result.Accuracy.ToString("0.##")+"%";
                resultNetTextBox.Text = result.NWPM.ToString();
                // The result id is the exam id, a dash, and the current time down to fractions of
                // a second; FFF drops trailing zeros, so the id can vary in length.
                resultIdTextBox.Text = _exam.Id + "-" + DateTime.Now.ToString("yyyyMMddHHmmssFFF");


                // The message says the certificate was saved on the desktop, but it is shown
                // before Submit moves to the certificate page and before the queued save runs.
                string message = AppUtils.GetLocalString("StrExamContrats", "Conratulations you have passed the exam");

                if (!IsPassed(result.WPM, result.Accuracy))
                {
                    message = AppUtils.GetLocalString("StrExamSorry", "Sorry! you have failed the exam");
                }

                message = message + Environment.NewLine + AppUtils.GetLocalString("StrCertificateSaved", "Certificate saved on your desktop");

                MessageView.Show(this, message, MessageTypes.Message);
                
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #endregion
        #region Certificate
        /// <summary>
        /// Opens the application's own print dialog with portrait orientation already set, and
        /// prints only the certificate grid.
        /// </summary>
        private void PrintCertificate()
        {
            try
            {
                //To open print dialog
                PrintDialog dialog = new PrintDialog();

                dialog.PrintTicket.PageOrientation = PageOrientation.Portrait;
              
                bool? result = new PrintDialogView(dialog) { Owner = this }.ShowDialog();

                if (result == true)
                {
                    // PrintVisual sends the grid as it is currently laid out, so the certificate
                    // page is the one being printed.
                    dialog.PrintVisual(certificateGrid, "Typing Cetificate");
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Does nothing before a detailed comparison exists; after a fallback score, _compareItems
        /// is null and the button does nothing.
        /// </summary>
        private void ShowComparison()
        {
            if (_compareItems == null) { return; }

            new CompareView(_compareItems) { Owner = this }.ShowDialog();


        }

        #endregion

        #region Save
        /// <summary>
        /// Builds the file name from the student name with spaces removed; for example, First Last
        /// becomes FirstLast.png.
        /// </summary>
        private void SaveCertificate(bool toDesktop = false)
        {
            //Get file name
            string fileName = studentNameTextBox.Text.Replace(" ","");

            // The automatic save after submission never overwrites a file: it tries FirstLast.png,
            // then FirstLast1.png, FirstLast2.png and so on until it finds a free name.
            if (toDesktop)
            {
                //Get desktop path
                string desktopPath = FileUtils.GetDesktopPath();

                //To get file path
                string filePath = IOPath.Combine(desktopPath, fileName + ".png");

                int counter = 1;
                while (File.Exists(filePath))
                {
                    filePath = IOPath.Combine(desktopPath, fileName + counter.ToString() + ".png");
                    counter = counter + 1;
                }

                //To save
                SaveCertificate(filePath);
                return;
            }
            //Get Save file
            FileDialogItem item = new FileDialogItem(FileDialogTypes.Save, "PNG|*.png");

            // The manual save suggests the same base name, and the save dialog decides whether an
            // existing file is replaced.
            item.SaveName = fileName + ".png";

            //initialize file dialog
            FileDialogView view = new FileDialogView(item, this);

            //Get result
            bool? result = view.ShowDialog();
            if (result == true)
            {
                SaveCertificate(item.FileName);
            }
        }

        /// <summary>
        /// Refuses to save while the certificate grid has no rendered size, which can happen when
        /// its page has not been laid out yet.
        /// </summary>
        private void SaveCertificate(string filePath)
        {
            //To verify
            if (certificateGrid.ActualWidth < 1 || certificateGrid.ActualHeight < 1)
            {
                string message = AppUtils.GetLocalString("StrFailedToSaveCertificate", "Faild to save the certificate.Please save or print");
                MessageView.Show(this, message, MessageTypes.Message);
                return;
            }

            try
            {
                //To save image
                RenderTargetBitmap rtb = new RenderTargetBitmap((int)certificateGrid.ActualWidth, (int)certificateGrid.ActualHeight, 96d, 96d, PixelFormats.Pbgra32);
                rtb.Render(certificateGrid);

                PngBitmapEncoder encoder = new PngBitmapEncoder();
                encoder.Frames.Add(BitmapFrame.Create(rtb));

                // FileMode.Create truncates any existing file at the path chosen in the save
                // dialog.
                using (FileStream stream = new FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.None))
                {
                    encoder.Save(stream);
                }
            }
            catch (Exception ex)
            {
                // Write errors are shown with the exception text appended instead of being passed
                // on to the caller.
                string message = AppUtils.GetLocalString("StrFailedToSaveCertificate", "Faild to save the certificate.Please save or print");
                message = message + Environment.NewLine + ex.Message;
                MessageView.Show(this, message, MessageTypes.Error);
            }
        }

        #endregion

        #region Selection
        /// <summary>
        /// Moves the practice box caret to the same offset as the typing caret with a zero-length
        /// selection, which marks the next character to type.
        /// </summary>
        private void SelectLessonChar(int slectionStart)
        {
            if (string.IsNullOrWhiteSpace(practiceTextBox.Text))
            {
                return;
            }

            // An offset equal to the text length is still allowed, so the caret can sit after the
            // last character; only larger offsets are ignored.
            if (practiceTextBox.Text.Length < slectionStart)
                return;

            //Select lesson character only
            practiceTextBox.Select(slectionStart, 0);
        }

        /// <summary>
        /// Called whenever the typing caret moves, the typing box gains focus or the practice text
        /// changes, keeping both carets at the same position.
        /// </summary>
        public void HighlightKey()
        {
            SelectLessonChar(typeTextBox.SelectionStart);
        }


        #endregion

        #region WinoowProperties
        /// <summary>
        /// Switches between maximized and normal, and is shared by the maximize button and a
        /// double-click on the title bar.
        /// </summary>
        private void AdjustWindowSize()
        {
            //To open restore window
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

        #region Event Handlers

        #region TopBar

        /// <summary>
        /// A left double-click changes the window size; a single left press drags the window, and
        /// DragMove is called only while the left button is down.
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
        /// Opens the button's own context menu just below the button; a button without a menu is
        /// ignored.
        /// </summary>
        void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            ContextMenu menu = ContextMenuService.GetContextMenu(sender as DependencyObject) as System.Windows.Controls.ContextMenu;
            if (menu == null)
                return;
            menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            menu.PlacementTarget = sender as UIElement;
            menu.IsOpen = true;
        }

        /// <summary>
        /// Marks the mouse-up as handled after opening the menu, so the event is not routed any
        /// further.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;

        }
        #endregion



        /// <summary>
        /// Stops the timer so no more ticks reach this window after it closes, then detaches it
        /// from its owner; any exception during this step is ignored so closing always proceeds.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
          
            try
            {
                _examTimer.Stop();
                if (Owner != null)
                    Owner = null;
            }
            catch
            { }
        }
        #endregion

        /// <summary>
        /// Setup runs on Loaded rather than in the constructor, once the XAML controls exist.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }

        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                HelpView.ShowHelp("Certification");
            }
            catch(Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpenButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                LoadExam();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpenKCTButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                LoadKCT();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// All time checks and any automatic submission run on the UI thread, because
        /// DispatcherTimer raises ticks through the dispatcher.
        /// </summary>
        private void ExamTimer_Tick(object sender, EventArgs e)
        {
            CheckTime();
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
        /// Key presses at or past the end of the exam text are ignored completely, so they neither
        /// start the clock nor get coloured.
        /// </summary>
        private void TypeTextBox_KeyPress(object sender, FormsF.KeyPressEventArgs e)
        {
            try
            {
                if (practiceTextBox.Text.Length <= typeTextBox.SelectionStart)
                {
                    return;
                }


                //To start exam
                if (_toBeStarted)
                {
                    _toBeStarted = false;
                    _startTime = DateTime.Now;
                    startTimeTopTextBlock.Text = _startTime.ToString("HH:mm:ss");
                    backButton.IsEnabled = false;
                    submitButton.IsEnabled = true;
                    _examTimer.Start();
                }

                // Wrong characters are marked in red with an underline only for exams without a
                // certificate; certificate exams give no feedback during typing.
                if (!_exam.Certificate)
                {
                    // Compares the key with the exam character at the caret position; for example,
                    // typing b where the text has a at that position marks the input red.
                    if (practiceTextBox.Text.Substring(typeTextBox.SelectionStart, 1) != e.KeyChar.ToString())
                    {
                        // The colour is set on the current selection before the character is
                        // inserted, so the new character takes on this formatting.
                        typeTextBox.SelectionColor = Colors.Red;
                        typeTextBox.SelectionFontUnderline = true;
                    }
                    else
                    {
                        typeTextBox.SelectionColor = Colors.Black;
                        typeTextBox.SelectionFontUnderline = false;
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

        private void StartButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                StartExam();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void BackButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Back only changes the page; it does not stop the timer, but it is enabled only
                // before typing starts, when the timer is not running.
                tabControl.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void SubmitButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                //To stop timer
                _examTimer.Stop();
                // Submit stops the timer again itself, so the stop above has no effect on the
                // result.
                Submit();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void SaveButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Saving by button always shows the save dialog, unlike the automatic save to the
                // desktop after submission.
                SaveCertificate();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void PrintButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                PrintCertificate();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ComparisonButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ShowComparison();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }

        }


        private void OpenPhotoButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OpenPhoto();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Clicking the photo area opens the same picker as the photo button.
        /// </summary>
        private void PhotoImage_PreviewMouseUp(object sender, MouseButtonEventArgs e)
        {
            try
            {
                OpenPhoto();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void StudentNameTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {
                // Keeps the name on the certificate in step with the name field as it is edited,
                // even before the exam is submitted.
                resultStudentNameTextBlock.Text = studentNameTextBox.Text;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void AgnecyCheckBoxTextBlock_MouseUp(object sender, MouseButtonEventArgs e)
        {
            try
            {
                // Clicking the label text toggles the box: unchecked or unset becomes checked, and
                // checked becomes unchecked.
                agnecyCheckBox.IsChecked = !(agnecyCheckBox.IsChecked == true) ? true : false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
    }

}
