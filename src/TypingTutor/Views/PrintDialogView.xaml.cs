/*
 * Code-behind for a custom print-settings window that edits a WPF PrintDialog passed in by the
 * caller, plus a paginator that prints only a range of another paginator's pages. When the window
 * loads, it lists the local print queues and selects the default one. It then copies the dialog's
 * orientation, copy count and page range into the controls. The OK button writes the choices back
 * into the same dialog and closes the window with DialogResult true. The custom title bar and
 * buttons handle dragging, maximizing, minimizing and cancelling.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Printing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;

namespace TypingTutor.Views
{
    /// <summary>
    ///     Interaction logic for PrintDialogView.xaml
    /// </summary>
    public partial class PrintDialogView
    {
        private readonly PrintDialog _printDialog;

        public PrintDialogView(PrintDialog printItem)
        {
            InitializeComponent();
            // The same dialog instance supplies the initial values in InitializeProperties and
            // receives the user's choices in OKButton_Click.
            _printDialog = printItem;
        }

        // Method to initialize the properties of the Dialog
        private void InitializeProperties()
        {
            //Populate the printers collection
            LoadPrinters();

            //Set defaults
            var portraitOrientation = PageOrientation.Landscape;
            // A ticket already set to landscape checks the landscape button, and any other
            // orientation, including an unset one, falls back to portrait.
            if (_printDialog.PrintTicket.PageOrientation == portraitOrientation)
                landscapeRadioButton.IsChecked = true;
            else
                portraitRadioButton.IsChecked = true;

            // An unset copy count shows as 1.
            copiesNumericControl.Value = !_printDialog.PrintTicket.CopyCount.HasValue ? 1 : _printDialog.PrintTicket.CopyCount.Value;

            switch (_printDialog.PageRangeSelection)
            {
                case PageRangeSelection.AllPages:
                    pageAllRadioButton.IsChecked = true;
                    break;
                case PageRangeSelection.CurrentPage:
                    pageCurrentRadioButton.IsChecked = true;
                    break;
                case PageRangeSelection.SelectedPages:
                    pageSelectionRadioButton.IsChecked = true;
                    break;
                default:
                    // Any selection not listed above, such as UserPages, is shown as an explicit
                    // page range.
                    pageRangeRadioButton.IsChecked = true;
                    break;
            }

            // A PageFrom of 0 is treated as no range, so the text box stays empty; for example,
            // From 2 and To 5 gives "2-5", and From 2 with To 0 gives just "2".
            if (_printDialog.PageRange.PageFrom > 0)
            {
                pageRangeTextBox.Text = _printDialog.PageRange.PageFrom.ToString();
                if (_printDialog.PageRange.PageTo > 0) pageRangeTextBox.Text += "-" + _printDialog.PageRange.PageTo;
            }
        }

        // Method to populate the printers collection according to the queues found on the 
        // underlying print server
        private void LoadPrinters()
        {
            // The list binds directly to the PrintQueue objects, so SelectedItem can later be cast
            // back to PrintQueue.
            var localPrintServer = new LocalPrintServer();
            var printQueueCollection = localPrintServer.GetPrintQueues();
            printersListBox.ItemsSource = printQueueCollection;

            // Selects the item whose name matches the server's default queue; if none matches,
            // nothing is selected and no details are shown.
            foreach (var printQueue in printQueueCollection)
                if (printQueue.Name == localPrintServer.DefaultPrintQueue.Name)
                {
                    printersListBox.SelectedItem = printQueue;
                    break;
                }
        }

        // Method to show the details of the selected printer
        private void SelectPrinter()
        {
            if (printersListBox.SelectedItem == null)
                return;
            var printQueue = (PrintQueue)printersListBox.SelectedItem;
            statusTextBlock.Text = printQueue.QueueStatus.ToString();
            locationTextBlock.Text = printQueue.Location;
            commentextBlock.Text = printQueue.Comment;
        }

        private void AdjustWindowSize()
        {
            // Toggles between maximized and normal, shared by the title-bar double-click and the
            // maximize button.
            if (WindowState == WindowState.Maximized)
                WindowState = WindowState.Normal;
            else
                WindowState = WindowState.Maximized;
        }

        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                // A double-click toggles the size, while a single left press starts a window drag.
                if (e.ClickCount == 2)
                    AdjustWindowSize();
                else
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
            // Setting DialogResult closes the modal window, and ShowDialog returns false.
            DialogResult = false;
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                if (this != null)
                    Owner = null;
            }
            catch
            {
            }
        }

        // Initialize the dialog once the window is loaded
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // The controls are filled only after the window has loaded, once the constructor has
            // stored the dialog.
            InitializeProperties();
        }

        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            // The menu comes from the button's ContextMenu property and is opened below the
            // button; a button without a menu does nothing.
            var contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu is null)
                return;
            contextMenu.Placement = PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            // Marking the event handled stops the mouse-up from routing further after the menu
            // opens.
            e.Handled = true;
        }

        // Method to catch the OK button click event and send the user settings to the
        // print dialog
        private void OKButton_Click(object sender, RoutedEventArgs e)
        {
            _printDialog.PrintQueue = (PrintQueue)printersListBox.SelectedItem;
            if (landscapeRadioButton.IsChecked == true)
                _printDialog.PrintTicket.PageOrientation = PageOrientation.Landscape;
            else
                _printDialog.PrintTicket.PageOrientation = PageOrientation.Portrait;

            // The numeric control's value is copied directly into the ticket's copy count.
            _printDialog.PrintTicket.CopyCount = copiesNumericControl.Value;


            if (pageAllRadioButton.IsChecked == true)
            {
                _printDialog.PageRangeSelection = PageRangeSelection.AllPages;
            } // All Pages
            else if (pageCurrentRadioButton.IsChecked == true)
            {
                _printDialog.PageRangeSelection = PageRangeSelection.CurrentPage;
            } // Current
            else if (pageSelectionRadioButton.IsChecked == true)
            {
                _printDialog.PageRangeSelection = PageRangeSelection.SelectedPages;
            } // Selection
            else
            {
                // Custom range text is parsed as "from-to" or a single page. For example, "3-7"
                // becomes PageRange(3,7), and "5" becomes PageRange(5).
                _printDialog.PageRangeSelection = PageRangeSelection.UserPages; // Pages
                if (!string.IsNullOrEmpty(pageRangeTextBox.Text))
                    try
                    {
                        if (pageRangeTextBox.Text.IndexOf("-") >= 0)
                        {
                            var _Ranges = pageRangeTextBox.Text.Split('-');
                            // Only the first two parts are read, so "2-4-9" gives 2 to 4. Text
                            // like "3-" leaves an empty second part, which int.Parse rejects.
                            _printDialog.PageRange = new PageRange(int.Parse(_Ranges[0]), int.Parse(_Ranges[1]));
                        }
                        else
                        {
                            _printDialog.PageRange = new PageRange(int.Parse(pageRangeTextBox.Text));
                        }
                    }
                    catch
                    {
                        // Any parse failure, such as non-numeric text, falls back to printing all
                        // pages instead of keeping UserPages with an unparsed range.
                        _printDialog.PageRangeSelection = PageRangeSelection.AllPages;
                    }
            }

            // Setting DialogResult true closes the window, so the caller can read the updated
            // dialog.
            DialogResult = true;
        }

        private void printersListBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            SelectPrinter();
        }

        private void TextBlock_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            try
            {
                var s = (TextBlock)sender;
                // A label's Tag holds the radio button it stands for, so clicking the text checks
                // that button. A Tag of another type throws and is passed to Toast.Show.
                if (s.Tag != null)
                    ((RadioButton)s.Tag).IsChecked = true;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }
    }

    #region PrintDocumentrintPaginator Class

    /// <summary>
    /// Wraps another paginator and exposes only the pages from PageRange.PageFrom to PageTo,
    /// numbered from 0.
    /// </summary>
    public class PrintDocumentrintPaginator : DocumentPaginator
    {
        private int _startIndex;
        private int _endIndex;
        private readonly DocumentPaginator _paginator;

        public PrintDocumentrintPaginator(DocumentPaginator paginator, PageRange pageRange)
        {
            // Page count is computed first so the end index can be clamped to the real number of
            // pages.
            paginator.ComputePageCount();
            _paginator = paginator;
            _startIndex = pageRange.PageFrom - 1;
            // For example, range 3–10 on an 8-page document gives start 2 and end min(9, 7) = 7.
            _endIndex = Math.Min(pageRange.PageTo - 1, _paginator.PageCount - 1);
        }

        /// <summary>
        /// Always reports the count as valid, since the wrapped paginator's count was computed in
        /// the constructor.
        /// </summary>
        public override bool IsPageCountValid => true;

        public override System.Windows.Size PageSize
        {
            get => _paginator.PageSize;
            set => _paginator.PageSize = value;
        }

        public override IDocumentPaginatorSource Source => _paginator.Source;

        public override DocumentPage GetPage(int pageNumber)
        {
            // Shifts the requested page by the start index, so page 0 of this paginator is source
            // page PageFrom.
            return _paginator.GetPage(pageNumber + _startIndex);
        }


        public override int PageCount
        {
            get
            {
                // A start beyond the last source page, or a start after the end, yields zero
                // pages.
                if (_startIndex > _paginator.PageCount - 1)
                    return 0;
                if (_startIndex > _endIndex)
                    return 0;

                // The count is inclusive: with start 2 and end 7, it returns 6.
                return _endIndex - _startIndex + 1;
            }
        }
    }

    #endregion
}
