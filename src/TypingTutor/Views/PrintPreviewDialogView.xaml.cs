/*
 * Shows a print preview and print dialog for a FlowDocument passed in by the caller, with its
 * settings held in a PrintDialog that is never shown on screen. When the window loads, the
 * dialog's defaults and the local printers are copied into the controls, and the document is laid
 * out for the selected printer and written to a temporary XPS package for the viewer. Each later
 * change of printer, radio option or page range runs the same path: controls go into the dialog,
 * then the document is re-paginated and previewed again. Printing uses the same layout step but
 * sends the paginator to the printer and then closes the window.
 */
using System;
using System.IO;
using System.Linq;
using System.Printing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Xps.Packaging;

namespace TypingTutor.Views
{
    /// <summary>
    /// Логика взаимодействия для PrintPreviewDialogView.xaml
    /// </summary>
    public partial class PrintPreviewDialogView : Window
    {

        /// <summary>
        /// Default page margin, 50 device-independent units on every side, used only when the
        /// document has no top padding of its own.
        /// </summary>
        private Thickness Pading { get; set; } = new Thickness(50);
        private PrintDialog _printDialog;
        private FlowDocument _flowDocument;
        /// <summary>
        /// Stays false while the controls are being filled, so that the Checked, SelectionChanged
        /// and TextChanged events raised during set-up do not re-paginate the document before it is
        /// ready.
        /// </summary>
        private bool _isLoaded;

        public PrintPreviewDialogView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The document is only stored here; layout and preview wait for Window_Loaded, which needs
        /// the named controls and the printer list.
        /// </summary>
        public PrintPreviewDialogView(FlowDocument flowDocument)
        {
            InitializeComponent();
            _isLoaded = false;
            if(_printDialog == null)
            {
                _printDialog = new PrintDialog();
                // Allows the user-page-range option, which the page range text box relies on.
                _printDialog.UserPageRangeEnabled = true;
            }
            _flowDocument = flowDocument;
            _isLoaded = true;
        }

        /// <summary>
        /// Copies the dialog's current ticket and page range into the controls, then builds the
        /// first preview. A copy count of null is shown as 1.
        /// </summary>
        private void InitializeProperties()
        {
            LoadPrinters();
            if(_printDialog.PrintTicket.PageOrientation == PageOrientation.Landscape)
                landscapeRadioButton.IsChecked = true;
            else
                portraitRadioButton.IsChecked = true;
            
            copiesNumericControl.Value = _printDialog.PrintTicket.CopyCount == null ? 1 : _printDialog.PrintTicket.CopyCount.Value;

            if (_printDialog.PageRangeSelection == PageRangeSelection.AllPages)
                pageAllRadioButton.IsChecked = true;
            else if(_printDialog.PageRangeSelection == PageRangeSelection.CurrentPage)
                pageCurrentRadioButton.IsChecked = true;
            else if (_printDialog.PageRangeSelection == PageRangeSelection.SelectedPages)
                pageSelectionRadioButton.IsChecked = true;
            else
                pageRangeRadioButton.IsChecked = true;

            if(_printDialog.PageRange.PageFrom == 0)
            { 
                if(_printDialog.PageRange.PageTo == 0)
                {
                    pageRangeTextBox.Text = _printDialog.PageRange.PageFrom.ToString();
                    if(_printDialog.PageRange.PageTo > 0)
                        pageRangeTextBox.Text += "-" +  _printDialog.PageRange.PageTo.ToString();
                }
            }

            // Runs once here for the initial preview, because ResetDocument returns early while
            // _isLoaded is false.
            SetDocument();
        }

        /// <summary>
        /// Lists every queue on the local print server and selects the one whose name matches the
        /// default queue. If no name matches, nothing is selected.
        /// </summary>
        private void LoadPrinters()
        {
            var printServer = new LocalPrintServer();
            PrintQueueCollection printQueuesOnLocalServer = printServer.GetPrintQueues();
            printersListBox.ItemsSource = printQueuesOnLocalServer;
            foreach (var printer in printQueuesOnLocalServer)
            {
                if (printer.Name == printServer.DefaultPrintQueue.Name)
                {
                    printersListBox.SelectedItem = printer;
                    break;
                }
            }
        }

        /// <summary>
        /// Select printer from setings
        /// </summary>
        private void SelectPrinter()
        {
            // With no printer selected, the dialog keeps its previous queue and the detail fields
            // keep their old text.
            if (printersListBox.SelectedItem == null)
                return;

            PrintQueue selectedPrinter = (PrintQueue)printersListBox.SelectedItem;
            // The PrintableArea sizes that SetDocument uses depend on the queue set here.
            _printDialog.PrintQueue = (PrintQueue)printersListBox.SelectedItem;
            statusTextBlock.Text = selectedPrinter.QueueStatus.ToString();
            locationTextBlock.Text = selectedPrinter.Location;
            commentextBlock.Text = selectedPrinter.Comment;
            var printerCapabilities = selectedPrinter.GetPrintCapabilities();
            //********** If duplexing capable****************
            if(printerCapabilities.DuplexingCapability != null && printerCapabilities.DuplexingCapability.Count > 1)
            {
                duplexmboBox.ItemsSource = printerCapabilities.DuplexingCapability;
                if(_printDialog.PrintTicket.Duplexing != null && printerCapabilities.DuplexingCapability.Contains(_printDialog.PrintTicket.Duplexing.Value))
                    duplexmboBox.SelectedItem = _printDialog.PrintTicket.Duplexing.Value;
                else if(printerCapabilities.DuplexingCapability.Contains(Duplexing.TwoSidedLongEdge))
                    duplexmboBox.SelectedItem = Duplexing.TwoSidedLongEdge;
                duplexGrid.IsEnabled = true;
            }
            else
            {
                duplexmboBox.ItemsSource = null;
                duplexGrid.IsEnabled = false;
            }

            //******* Output Color *********
            if (printerCapabilities.OutputColorCapability != null && printerCapabilities.OutputColorCapability.Count > 1)
            {
                outputColorComboBox.ItemsSource = printerCapabilities.OutputColorCapability;
                if (_printDialog.PrintTicket.OutputColor != null && printerCapabilities.OutputColorCapability.Contains(_printDialog.PrintTicket.OutputColor.Value))
                    outputColorComboBox.SelectedItem = _printDialog.PrintTicket.OutputColor.Value;
                else if (printerCapabilities.OutputColorCapability.Contains(OutputColor.Color))
                    outputColorComboBox.SelectedItem = OutputColor.Color;
                outputColorGrid.IsEnabled = true;
            }
            else
            {
                outputColorComboBox.ItemsSource = null;
                outputColorGrid.IsEnabled = false;
            }
        }

        /// <summary>
        /// Open printer preferences
        /// </summary>
        private void OpenPrinterPrperties(bool properties = false)
        {
            try
            {
                // Double quotes are removed from the name because it is placed inside a quoted
                // argument. The /p switch opens the printer properties and /e the printing
                // preferences, and any failure to start the process is shown in a message.
                string printerName = ((PrintQueue)printersListBox.SelectedItem).Name.Replace("\"", string.Empty);
                if(properties == true)
                    System.Diagnostics.Process.Start("rundll32", "printui.dll,PrintUIEntry /p /n \"" + printerName + "\"");
                else
                    System.Diagnostics.Process.Start("rundll32", "printui.dll,PrintUIEntry /e /n \"" + printerName + "\"");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Moves every control value into the dialog and its print ticket; SetDocument reads them
        /// afterwards, so this must run first.
        /// </summary>
        private void SetPrinterSettings()
        {
            _printDialog.PrintQueue = (PrintQueue)printersListBox.SelectedItem;
            if (landscapeRadioButton.IsChecked == true)
                _printDialog.PrintTicket.PageOrientation = PageOrientation.Landscape;
            else
                _printDialog.PrintTicket.PageOrientation = PageOrientation.Portrait;

            _printDialog.PrintTicket.CopyCount = copiesNumericControl.Value;

            if(pageAllRadioButton.IsChecked == true)
                _printDialog.PageRangeSelection = PageRangeSelection.AllPages;
            else if (pageCurrentRadioButton.IsChecked == true)
                _printDialog.PageRangeSelection = PageRangeSelection.CurrentPage;
            else if (pageSelectionRadioButton.IsChecked == true)
                _printDialog.PageRangeSelection = PageRangeSelection.SelectedPages;
            else
            {
                _printDialog.PageRangeSelection = PageRangeSelection.UserPages;
                
                // An empty box leaves the dialog's earlier PageRange in place.
                if (!string.IsNullOrEmpty(pageRangeTextBox.Text))
                {
                    try
                    {
                        // Example: "3-5" splits into "3" and "5" and gives PageRange(3, 5), while
                        // "7" gives PageRange(7). Text after a second dash is ignored.
                        if (pageRangeTextBox.Text.IndexOf("-") >= 0)
                        {
                            string[] arr = pageRangeTextBox.Text.Split('-');
                            _printDialog.PageRange = new PageRange(int.Parse(arr[0]), int.Parse(arr[1]));
                        }
                        else
                            _printDialog.PageRange = new PageRange(int.Parse(pageRangeTextBox.Text));
                    }
                    catch
                    {
                        // Any text that does not parse, such as "3-" or "a", switches the
                        // selection back to all pages instead of reporting an error.
                        _printDialog.PageRangeSelection = PageRangeSelection.AllPages;
                    }
                }
            }
            // Ticket values are written only when the option panels are enabled, so a printer
            // offering a single option keeps its own setting.
            if(duplexGrid.IsEnabled && duplexmboBox.SelectedItem != null)
                _printDialog.PrintTicket.Duplexing = (Duplexing)duplexmboBox.SelectedItem;

            if(outputColorGrid.IsEnabled && outputColorComboBox.SelectedItem != null)
                _printDialog.PrintTicket.OutputColor = (OutputColor)outputColorComboBox.SelectedItem;
        }

        /// <summary>
        /// Formats the document for the dialog's printable area, paginates it, and either prints it
        /// or shows it in the preview. The same paginator is used for both, so the preview matches
        /// what will be printed.
        /// </summary>
        private void SetDocument(bool print = false)
        {
            FlowDocument doc = _flowDocument;
            _flowDocument.PageHeight = _printDialog.PrintableAreaHeight;
            _flowDocument.PageWidth = _printDialog.PrintableAreaWidth;
            // Padding the document already has is kept; the default applies only when the top
            // padding is zero.
            if (_flowDocument.PagePadding.Top == 0)
                _flowDocument.PagePadding = Pading;
            _flowDocument.ColumnGap = 0;
            // A zero gap and a column as wide as the page give one column per page instead of the
            // FlowDocument's automatic columns.
            _flowDocument.ColumnWidth = _printDialog.PrintableAreaWidth;
            DocumentPaginator paginator = ((IDocumentPaginatorSource)doc).DocumentPaginator;
            // Forces pagination to finish so that PageCount is valid in the check below.
            paginator.ComputePageCount();
            // For a user page range, and only when the document has pages, the paginator is
            // wrapped together with the chosen range.
            if (_printDialog.PageRangeSelection == PageRangeSelection.UserPages && paginator.PageCount > 0)
            {
                paginator = new PrintDocumentrintPaginator(paginator, _printDialog.PageRange);
            }
            if (print)
            {
                // The print background is white, while the preview uses the theme brush when that
                // resource exists.
                _flowDocument.Background = Brushes.White;
                _printDialog.PrintDocument(paginator, "Talsator's Typing Tutor Help");
            }
            else
            {
                var defaultBrush = TryFindResource("LightBackgroundBrush");
                if(defaultBrush != null)
                    _flowDocument.Background = (Brush)defaultBrush;

                ShowPreview(paginator);
            }
        }

        /// <summary>
        /// Writes the paginated pages into a new XPS package in a temporary file and shows its
        /// fixed document sequence in the viewer.
        /// </summary>
        private void ShowPreview(DocumentPaginator docPaginator)
        {
            var tempFile = Path.GetTempFileName();
            // GetTempFileName creates an empty file, which is deleted so that XpsDocument can
            // create a fresh package at that path.
            if (File.Exists(tempFile))
                File.Delete(tempFile);
            var xps = new XpsDocument(tempFile, FileAccess.ReadWrite);
            var xpsWriter = XpsDocument.CreateXpsDocumentWriter(xps);
            xpsWriter.Write(docPaginator);
            documentViewer.Document = xps.GetFixedDocumentSequence();
            xps.Close();
        }

        /// <summary>
        /// Called by every control handler. It does nothing during set-up and then reapplies the
        /// settings and rebuilds the preview.
        /// </summary>
        private void ResetDocument()
        {
            if (!_isLoaded)
                return;

            // An empty or "0" range becomes "1-1". Setting the text raises TextChanged, which
            // calls this method again; the second call keeps "1-1", so it does not repeat.
            if(pageRangeRadioButton.IsChecked == true)
                if (string.IsNullOrWhiteSpace(pageRangeTextBox.Text) || pageRangeTextBox.Text == "0")
                    pageRangeTextBox.Text = "1-1";

            SetPrinterSettings();
            SetDocument();
        }

        /// <summary>
        /// Blocks printing with an empty or "0" range and moves focus to the box so the user can
        /// type one.
        /// </summary>
        private bool Validate()
        {
            if (pageRangeRadioButton.IsChecked == true)
                if (string.IsNullOrWhiteSpace(pageRangeTextBox.Text) || pageRangeTextBox.Text == "0")
                {
                    pageRangeTextBox.Focus();
                    return false;
                }

            return true;
        }

        /// <summary>
        /// Printing applies the current settings once more, so the output follows the controls even
        /// if an earlier preview step fell back to all pages.
        /// </summary>
        private void Print()
        {
            if (!_isLoaded)
                return;

            if (!Validate())
                return;

            SetPrinterSettings();
            SetDocument(true);
            try
            {
                // Setting DialogResult closes a window opened with ShowDialog. For a window not
                // shown as a dialog WPF throws, and the catch closes it instead.
                DialogResult = true;
            }
            catch
            {
                Close();
            }
        }

        private void AdjustWindowSize()
        {
            if (WindowState == WindowState.Maximized)
                WindowState = WindowState.Normal;
            else
                WindowState = WindowState.Maximized;
        }
        #region Events

        #region Title bar events
        /// <summary>
        /// A double left click toggles maximised state. A single left click drags the window, and
        /// DragMove needs the left button to be down, which this check ensures.
        /// </summary>
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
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
            try
            {
                DialogResult = true;
            }
            catch
            {
                Close();
            }
        }
        #endregion

        /// <summary>
        /// Clears Owner while the window closes and ignores any exception from doing so.
        /// </summary>
        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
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

        /// <summary>
        /// The flag is cleared around set-up because filling the controls raises their change
        /// events.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            _isLoaded = false;
            InitializeProperties();
            _isLoaded = true;
        }

        /// <summary>
        /// Opens the context menu attached to the clicked element just below it. Elements without a
        /// menu are ignored.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            ContextMenu contextMenu =
                ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null)
                return;
            contextMenu.Placement =
                System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
            contextMenu.Focus();
        }

        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            //when clicked on title bar icon show context menu
            MenuButton_Click(sender, e);
            // Marks the event handled so that the mouse-up does not route further after the menu
            // opens.
            e.Handled = true;
        }

        private void ZoomInButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                documentViewer.IncreaseZoom();
            }
            catch(Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ZoomOutButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                documentViewer.DecreaseZoom();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ActaulSizeButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                documentViewer.Zoom = 100.0;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void FitToWidthButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                documentViewer.FitToWidth();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void WholePageButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // One page across fits a whole page in view, and two pages across shows them side
                // by side.
                documentViewer.FitToMaxPagesAcross(1);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TwoPageButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                documentViewer.FitToMaxPagesAcross(2);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// A label's Tag holds the RadioButton it stands for, so clicking the text checks that
        /// option. A Tag of any other type throws, and the exception is shown as a toast.
        /// </summary>
        private void TextBlock_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            try
            {
                TextBlock textBlock = (TextBlock)sender;
                if (textBlock.Tag != null)
                    ((RadioButton)textBlock.Tag).IsChecked = true;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        /// <summary>
        /// Updates the printer details and options first, so that the rebuilt preview uses the new
        /// queue's printable area.
        /// </summary>
        private void PrinterComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            SelectPrinter();
            ResetDocument();
        }

        /// <summary>
        /// Shared by the orientation and page-selection radio buttons; a change to any of them
        /// rebuilds the preview.
        /// </summary>
        private void RadioButton_Checked(object sender, RoutedEventArgs e)
        {
            ResetDocument();
        }

        private void PageRangeTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            ResetDocument();
        }

        private void OKButton_Click(object sender, RoutedEventArgs e)
        {
            Print();
        }

        private void PropertiesButton_Click(object sender, RoutedEventArgs e)
        {
            OpenPrinterPrperties(true);
        }
        private void PreferencesButton_Click(object sender, RoutedEventArgs e)
        {
            OpenPrinterPrperties();
        }
        
        /// <summary>
        /// Auto height shows the extra settings row and zero height hides it, following the toggle
        /// button's state.
        /// </summary>
        private void ExpandCollapseProperties()
        {
            if(expandeButton.IsChecked == true)
            {
                expandRow.Height = GridLength.Auto;
                return;
            }

            expandRow.Height = new GridLength(0);
        }

        private void ExpandeButton_Checked(object sender, RoutedEventArgs e)
        {
            ExpandCollapseProperties();
        }
        private void ExpandeButton_Unchecked(object sender, RoutedEventArgs e)
        {
            ExpandCollapseProperties();
        }

        /// <summary>
        /// Clicking the expander area flips the toggle button, and its Checked or Unchecked handler
        /// then resizes the row.
        /// </summary>
        private void Expand_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            
            if(expandeButton.IsChecked == true)
            {
                expandeButton.IsChecked = false;
                return;
            }
            expandeButton.IsChecked = true;
        }

        #endregion
    }
}
