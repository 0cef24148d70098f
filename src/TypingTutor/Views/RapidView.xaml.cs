/*
 * A WPF window for timed free-typing practice on any text file. The user loads a file into the
 * practice box, then checks the Begin toggle to clear and unlock the typing box and start the
 * clock. Unchecking the toggle locks the box and scores the typed text against the practice text.
 * Each score is appended to an in-memory history that a popup lists, and any entry can be opened
 * in a modal comparison view. Begin must run before scoring, because it sets the start time that
 * the result's duration is measured from.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Threading;
using TypingTutor.Properties;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for RapidView.xaml
    /// </summary>
    public partial class RapidView : System.Windows.Window
    {
        /// <summary>
        /// Starts as black and is replaced in SetTypeForeColor when a TypeForeColor resource
        /// exists.
        /// </summary>
        Color _typeColor = Colors.Black;
        UserItem _userItem;
        CourseItem _courseItem;

        KeyboardItem _keyboard;

        /// <summary>
        /// Set in Begin. The end time is set both in End and again in ShowResult, which is the
        /// value used in the result.
        /// </summary>
        DateTime _startTime;
        DateTime _endTime;
        /// <summary>
        /// Copied from the latest result in ShowResult.
        /// </summary>
        TimeSpan _durationTimeSpan;
        /// <summary>
        /// Holds only the Minutes component of the duration, not the total, so 1 h 5 min gives 5.
        /// </summary>
        double _durationMinutes;
        int _givenWordCount;
        int _givenLength;


        List<double> _wpms = new List<double>();
        List<double> _kpms = new List<double>();
        List<double> _accus = new List<double>();
        List<string> _errors = new List<string>();
        /// <summary>
        /// Detailed per-item comparison of the latest round. It is assigned only when CompareText
        /// succeeds, so a fallback result leaves the previous value in place.
        /// </summary>
        List<CompareItem> _compareItems;
        /// <summary>
        /// History of every scored round in this window, bound to previousListview in
        /// ShowPreviousResults.
        /// </summary>
        List<CompareResult> _compareResults = new List<CompareResult>();

        public RapidView(UserItem user, CourseItem course, KeyboardItem keyboard)
        {
            // Font sizes and colour are applied later, in Window_Loaded, rather than here.
            InitializeComponent();

            _userItem = user;
            _courseItem = course;
            _keyboard = keyboard;
        }

        #region Methods....

        void InitializeProperties()
        {
            // Font sizes come from the application Settings and are applied on each load.
            practiceTextBox.FontSize = Settings.Default.PracticeTextFontSize;
            typeTextBox.FontSize = Settings.Default.PracticeTypingFontSize;
            SetTypeForeColor();
        }
        void SetTypeForeColor()
        {
            // TryFindResource returns null for a missing key, so the default colour is kept. The
            // cast throws if the resource is not a Color.
            object obj = TryFindResource("TypeForeColor");

            if (obj != null)
            {
                _typeColor = (Color)obj;
            }
        }
        void FocusTextBox()
        {
            // Queued at Background priority so the focus call runs after work already queued, such
            // as the toggle button's own click processing.
            Dispatcher.BeginInvoke(DispatcherPriority.Background, new Action(() => typeTextBox.Focus()));
        }

        /// <summary>
        /// Reached from End only when the typed box is nonblank.
        /// </summary>
        public void ShowResult()
        {
            _endTime = DateTime.Now;

            CompareResult compareResult = null;
            try
            {
                CompareUtils compareUtils = new CompareUtils();
                _compareItems = compareUtils.CompareText(practiceTextBox.Text, typeTextBox.Text);
                compareResult = new CompareResult(_startTime, _endTime, _compareItems);
            }
            catch (Exception ex)
            {
                Toast.Show(ex);//just in case...
                int length = CompareUtils.GetRawLength(practiceTextBox.Text);
                int words = CompareUtils.GetRawWordCount(practiceTextBox.Text);
                int errors = CompareUtils.GetRawErrorCount(practiceTextBox.Text, typeTextBox.Text);
                int typos = CompareUtils.GetRawTypoCount(practiceTextBox.Text, typeTextBox.Text);
                int typEdWords = CompareUtils.GetRawWordCount(typeTextBox.Text);//typWords...

                compareResult = new CompareResult(_startTime, _endTime, words, length, errors, typos, typEdWords);
            }
         
            durationTextBlock.Text = compareResult.DurationString;
            wordsTextBlock.Text = compareResult.Words.ToString();
            wpmTextBlock.Text = compareResult.WPM.ToString();
            // Accuracy is shown with at most two decimals, e.g. 93.456 becomes "93.46%" and 95
            // becomes "95%".
            accuracyTextBlock.Text = compareResult.Accuracy.ToString("0.##") + "%";
            netTextBlock.Text = compareResult.NWPM.ToString();

            _durationTimeSpan = compareResult.Duration;
            _durationMinutes = compareResult.Duration.Minutes;

            _compareResults.Add(compareResult);
           
            // Raises ExpandeButton_Checked, which sizes the result row to its content.
            expandeButton.IsChecked = true;//show result panel
        }

        void OpenText()
        {
            // Offers all files in the open dialog. The file is read only when the dialog returns
            // true.
            FileDialogItem fileItem = new FileDialogItem(FileDialogTypes.Open, "ALL|*.*", false, "");
            bool? result = new FileDialogView(fileItem, this).ShowDialog();

            if (result == true) 
            {
                using (StreamReader reader = new StreamReader(fileItem.FileName))
                {
                    string text = reader.ReadToEnd();
                    // Empty or whitespace-only files are ignored, and the current practice text
                    // stays. Read errors propagate to OpenButton_Click.
                    if (!string.IsNullOrWhiteSpace(text))
                    {
                        LoadText(text);
                    }
                }
            }
        }
        /// <summary>
        /// Replaces the practice text and resets the stats display. The word count is computed once
        /// here and reused by Begin.
        /// </summary>
        void LoadText(string text)
        {
            practiceTextBox.Text = text;
          
            _givenWordCount = CompareUtils.GetRawWordCount(practiceTextBox.Text);
            _givenLength = practiceTextBox.Text.Length;
            wordsTextBlock.Text = _givenWordCount.ToString();

            durationTextBlock.Text = "00:00:00:000";
            wordsTextBlock.Text = _givenWordCount.ToString();
            wpmTextBlock.Text = "";
            accuracyTextBlock.Text = "";
            netTextBlock.Text = "";

            typeTextBox.Text = string.Empty;
            // Begin becomes available only after a text has been loaded.
            BeginButton.IsEnabled = true;
        }
        void Begin()
        {
            // With no practice text, the toggle is reverted. That raises BeginButton_Unchecked and
            // End, which scores nothing while the typed box is blank.
            if (string.IsNullOrEmpty(practiceTextBox.Text)) { BeginButton.IsChecked = false;  return; }

            typeTextBox.Text = "";
            typeTextBox.IsReadOnly = false;

            durationTextBlock.Text = "000:00:000";
            wordsTextBlock.Text = _givenWordCount.ToString();
            wpmTextBlock.Text = "";
            accuracyTextBlock.Text = "";
            netTextBlock.Text = "";

            // Timing starts after the UI reset. The start is shown to the millisecond, e.g.
            // 14:03:07:250.
            _startTime = DateTime.Now;

            startTextBox.Text = _startTime.ToString("HH:mm:ss:fff");

            // Collapses the result panel through ExpandeButton_Unchecked while a round is running.
            expandeButton.IsChecked = false;
            FocusTextBox();
        }

        /// <summary>
        /// BeginButton Uncheckd..
        /// </summary>
        void End()
        {
            // Typing is locked before the end time is taken. A blank attempt ends the round
            // without adding anything to the history.
            typeTextBox.IsReadOnly = true;

            _endTime = DateTime.Now;

            if (!string.IsNullOrWhiteSpace(typeTextBox.Text))
            {
                ShowResult();
            }
        }
        void ShowPreviousResults()
        {
            // Clearing ItemsSource first forces the list to re-read _compareResults. A List raises
            // no change notifications, and reassigning the same instance would not refresh the
            // view.
            previousListview.ItemsSource = null;
            previousListview.ItemsSource = _compareResults;
            previousPopup.IsOpen = true;
        }

        void ShowComparison()
        {
            ShowComparison(_compareItems);
        }
        /// <summary>
        /// A null list, for example before any detailed comparison succeeds, opens an empty
        /// CompareView. The view is modal and owned by this window.
        /// </summary>
        void ShowComparison(List<CompareItem> compareItems)
        {
            CompareView view = null;

            if (compareItems != null)
            {
                view = new CompareView(compareItems);
            }
            else
            {
                view = new CompareView();
            }

            view.Owner = this;
            view.ShowDialog();
        }
        /// <summary>
        /// Toggles between maximized and normal.
        /// </summary>
        void AdjustWindowSize()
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

        #region Event Handlers.....

        private void TitleBar_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // Only the left button acts: a double click toggles the size and a single press drags
            // the window. DragMove is called while that button is down.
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

        void MaximizeButton_Click(object sender, RoutedEventArgs e)
        {
            AdjustWindowSize();
        }

        void MinimizeButton_Click(object sender, RoutedEventArgs e)
        {
            WindowState = WindowState.Minimized;
        }

        void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            // Opens the button's own context menu just below it, and does nothing if the button
            // has none.
            var contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null)
                return;

            contextMenu.Placement = PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            // Reuses the click logic and marks the event handled so it stops routing up the tree.
            e.Handled = true;
        }

        void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }

        void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Returns focus to the typing box after resizing and after the first render, so
            // keystrokes go straight into it.
            typeTextBox.Focus();
        }

        void Window_ContentRendered(object sender, EventArgs e)
        {
            typeTextBox.Focus();
        }

        /// <summary>
        /// Removes all bindings when closing.....
        /// </summary>
        void Window_Closing(object sender, CancelEventArgs e)
        {
            // Drops command bindings and the owner reference. Any exception is swallowed so
            // closing always continues.
            try
            {
                if (this != null)
                {
                    // Clear all CommandBindings:
                    this.CommandBindings.Clear();

                    // Release the link to the Owner:
                    this.Owner = null;
                }
            }
            catch { }
        }

        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Opens the help topic for this mode, and failures are shown in a message dialog.
                HelpView.ShowHelp("Rapid Typing");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        void TextBox_PreviewCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            // Cut, copy and paste are refused in the text boxes, so typed text cannot be pasted in
            // or copied from the practice text. Handled stops further command evaluation.
            if (e.Command == ApplicationCommands.Cut || e.Command == ApplicationCommands.Copy || e.Command == ApplicationCommands.Paste)
            {
                e.CanExecute = false;
                e.Handled = true;
            }
        }

        void OpenButton_Click(object sender, RoutedEventArgs e)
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

        void BeginButton_Checked(object sender, RoutedEventArgs e)
        {
            // Each UI handler below catches exceptions and shows them in a message dialog owned by
            // this window.
            try
            {
                Begin();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        void BeginButton_Unchecked(object sender, RoutedEventArgs e)
        {
            try
            {
                End();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        void PrevButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ShowPreviousResults();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        void ClosePopupButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                previousPopup.IsOpen = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        void ExpandCollapseProperties()
        {
            // Auto sizes the result row to its content, and zero height hides it. Both toggle
            // states of expandeButton route here.
            if (expandeButton.IsChecked == true)
            {
                expandRow.Height = GridLength.Auto;
            }
            else
            {
                expandRow.Height = new GridLength(0);
            }
        }
        void ExpandeButton_Checked(object sender, RoutedEventArgs e)
        {
            try
            {
                ExpandCollapseProperties();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        void Expand_MouseDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                // Flips the toggle, which in turn runs the Checked or Unchecked handler.
                if (expandeButton.IsChecked == true)
                {
                    expandeButton.IsChecked = false;
                }
                else
                {
                    expandeButton.IsChecked = true;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        void ExpandeButton_Unchecked(object sender, RoutedEventArgs e)
        {
            try
            {
                ExpandCollapseProperties();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        void OnPrevListDoubleClick(object sender, MouseButtonEventArgs e)
        {
            try
            {
                // A double click with no selected entry is ignored. The popup is closed before the
                // modal comparison opens.
                if (previousListview.SelectedItem == null) return;

                previousPopup.IsOpen = false;

                CompareResult compareResult = (CompareResult)previousListview.SelectedItem;
                ShowComparison(compareResult.CompareItems);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        void ComparisonButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Shows the comparison of the latest successful detailed comparison held in
                // _compareItems.
                ShowComparison();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }

        }
        #endregion
    }
}
