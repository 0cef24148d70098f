/*
 * Lets the user pick a scanner, scan a page, preview it and hand the image path back to the
 * caller. On load it creates a ScanUtils, attaches its events, starts it and binds its scanner
 * list. Those events may arrive off the UI thread, so each state change is marshalled with
 * Dispatcher.Invoke. Selecting a scanner enables Scan. Scan locks the UI and starts the scan, and
 * the completed, cancelled or failed event unlocks it; only completion loads the first scanned
 * file into the preview. OK copies that path into the caller's ScannerDialogItem and closes with a
 * true DialogResult.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;

using TypingTutor.Utils;

namespace TypingTutor.Views {

    /// <summary>
    /// Interaction logic for ScannerDialogView.xaml
    /// </summary>
    public partial class ScannerDialogView : Window {
        #region Class Variables
        /// <summary>
        /// Created only in Window_Loaded. Members that dereference it with ! assume the window has
        /// already loaded.
        /// </summary>
        private ScanUtils? _scanUtils;
        /// <summary>
        /// Path of the first file from the latest completed scan. OK does nothing while it is null.
        /// </summary>
        private string? _imageFile;
        private BitmapImage? _bitmapImage;

        /// <summary>
        /// Owned by the caller, which reads ImageFile after the dialog returns true.
        /// </summary>
        private readonly ScannerDialogItem _scannerDialogItem;
        /// <summary>
        /// Stays null if the resource is not found. The state methods then skip the status text and
        /// animation but still toggle the buttons and the scanning flag.
        /// </summary>
        private Storyboard? _loadingAnimation;
        private string? _msgScanning;
        private string? _msgSelectScanner;
        private string? _msgScannerReady;
        private string? _msgScanCompleted;
        private string? _msgScanCancelled;
        private string? _msgScanFailed;

        /// <summary>
        /// True from ScanStarted until a completed, cancelled or failed event resets it.
        /// </summary>
        private bool _isScanning = false;
        public bool IsScanning {
            get { return _isScanning; }
        }

        #endregion

        /// <summary>
        /// Only stores the result carrier. Scanner discovery waits for Window_Loaded, when the
        /// named controls and resources are available.
        /// </summary>
        public ScannerDialogView(ScannerDialogItem scannerDialogItem) {
            InitializeComponent();
            _scannerDialogItem = scannerDialogItem;
        }

        /// <summary>
        /// Handlers are attached before Start so that events Start raises reach them. The list is
        /// bound immediately, and PopulateScanners rebinds it when loading finishes.
        /// </summary>
        private void InitializeProperties() {
            _scanUtils = new ScanUtils();
            _scanUtils.ScansLoadCompleted += ScanUtils_ScansLoadCompleted;
            _scanUtils.ScanCancelled += ScanUtils_ScanCancelled;
            _scanUtils.ScanCompleted += ScanUtils_ScanCompleted;
            _scanUtils.ScanFailed += ScanUtils_ScanFailed;
            _scanUtils.Start();
            scannersComboBox.ItemsSource = _scanUtils.Scanners;

            object? resource = animStackPanel.TryFindResource("loadingAnimation");
            if (resource is not null) {
                _loadingAnimation = (Storyboard)resource;
            }

            // Each message is looked up once here and reused by every state method.
            _msgScanning = AppUtils.GetLocalString("StrScanning", "Scanning");
            _msgSelectScanner = AppUtils.GetLocalString("StrSelectScanner", "Select scanner");
            _msgScannerReady = AppUtils.GetLocalString("StrScannerRady", "Scanner ready");
            _msgScanCompleted = AppUtils.GetLocalString("StrScanCompleted", "Scan completed");
            _msgScanCancelled = AppUtils.GetLocalString("StrScanCancelled", "Scan canceled");
            _msgScanFailed = AppUtils.GetLocalString("StrScanFailed", "Scan failed");

            statusTextBlock.Text = _msgSelectScanner;
        }

        private void ScanUtils_ScanFailed(object? sender, string e) {
            ScanFailed();
        }

        private void ScanUtils_ScanCancelled(object? sender, EventArgs e) {
            ScanCancelled();
        }

        /// <summary>
        /// Clears the preview and disables both Scan and OK, so a previous image cannot be accepted
        /// and a second scan cannot start while this one runs.
        /// </summary>
        private void ScanStarted() {
            Dispatcher.Invoke(() => {
                PreviewImage.Source = null;
                scanButton.IsEnabled = false;
                okButton.IsEnabled = false;
                _isScanning = true;

                if (_loadingAnimation is not null) {
                    statusTextBlock.Text = _msgScanning;
                    animStackPanel.Visibility = Visibility.Visible;
                    _loadingAnimation.Begin();
                }
            });
        }

        /// <summary>
        /// Completion is the only end state that enables OK. Cancel and failure leave it disabled.
        /// </summary>
        private void ScanCompleted() {
            Dispatcher.Invoke(() => {
                _isScanning = false;
                scanButton.IsEnabled = true;
                okButton.IsEnabled = true;
                if (_loadingAnimation is not null) {
                    statusTextBlock.Text = _msgScanCompleted;

                    animStackPanel.Visibility = Visibility.Collapsed;
                    _loadingAnimation.Stop();
                }
            });
        }

        private void ScanCancelled() {
            Dispatcher.Invoke(() => {
                _isScanning = false;
                scanButton.IsEnabled = true;
                okButton.IsEnabled = false;
                if (_loadingAnimation is not null) {
                    statusTextBlock.Text = _msgScanCancelled;

                    animStackPanel.Visibility = Visibility.Collapsed;
                    _loadingAnimation.Stop();
                }
            });
        }

        private void ScanFailed() {
            Dispatcher.Invoke(() => {
                _isScanning = false;
                scanButton.IsEnabled = true;
                okButton.IsEnabled = false;
                if (_loadingAnimation is not null) {
                    statusTextBlock.Text = _msgScanFailed;

                    animStackPanel.Visibility = Visibility.Collapsed;
                    _loadingAnimation.Stop();
                }
            });
        }

        /// <summary>
        /// Only the first path in the list is used, so the list must hold at least one entry. The
        /// bitmap is assigned before ScanCompleted enables OK, so the preview is ready once OK can
        /// be pressed.
        /// </summary>
        private void ScanUtils_ScanCompleted(object? sender, List<string> e) {
            Dispatcher.Invoke(() => {
                _imageFile = e[0];
                _bitmapImage = new BitmapImage(new Uri(_imageFile));
                PreviewImage.Source = _bitmapImage;
                ScanCompleted();
            });
        }

        private void ScanUtils_ScansLoadCompleted(object? sender, EventArgs e) {
            PopulateScanners();
        }

        /// <summary>
        /// ItemsSource is cleared first so the combo box rebinds even when Scanners is the same
        /// collection instance as before.
        /// </summary>
        private void PopulateScanners() {
            Dispatcher.Invoke(() => {
                scannersComboBox.ItemsSource = null;
                scannersComboBox.ItemsSource = _scanUtils!.Scanners;
            });
        }

        /// <summary>
        /// Scan is enabled only while a scanner is selected, and the ready message appears only
        /// then.
        /// </summary>
        private void ScannerSelected() {
            if (scannersComboBox.SelectedItem is not null) {
                statusTextBlock.Text = _msgScannerReady;
                scanButton.IsEnabled = true;
            } else {
                scanButton.IsEnabled = false;
            }
        }

        /// <summary>
        /// ScanStarted runs before the scan request, so the UI is already locked when ScanUtils
        /// events arrive. The cast assumes the combo box holds ScannerItem objects.
        /// </summary>
        private void Scan() {
            if (scannersComboBox.SelectedItem is null) { return; }
            ScanStarted();
            ScannerItem? ScannerItem = (ScannerItem)scannersComboBox.SelectedItem;
            _scanUtils!.Scan(ScannerItem.Id);
        }

        private void CancelScan() {
            _scanUtils!.CancelScan();
        }

        /// <summary>
        /// Shows the image at its pixel size with scrollbars. For example, a 2480×3508 scan gets
        /// Width 2480 and Height 3508 and scrolls in both directions. Nothing happens before an
        /// image exists.
        /// </summary>
        private void ActualSize() {
            if (_bitmapImage is null) { return; }
            imageScrollViewer.HorizontalScrollBarVisibility = System.Windows.Controls.ScrollBarVisibility.Auto;
            imageScrollViewer.VerticalScrollBarVisibility = System.Windows.Controls.ScrollBarVisibility.Auto;

            PreviewImage.Width = _bitmapImage.PixelWidth;
            PreviewImage.Height = _bitmapImage.PixelHeight;
            PreviewImage.HorizontalAlignment = HorizontalAlignment.Center;
            PreviewImage.VerticalAlignment = VerticalAlignment.Center;
        }

        /// <summary>
        /// NaN returns Width and Height to automatic sizing. UniformToFill keeps the aspect ratio
        /// but fills the viewport, and with scrolling disabled any overflow, such as the bottom of
        /// a tall page, is clipped.
        /// </summary>
        private void FitToWidth() {
            imageScrollViewer.HorizontalScrollBarVisibility = System.Windows.Controls.ScrollBarVisibility.Disabled;
            imageScrollViewer.VerticalScrollBarVisibility = System.Windows.Controls.ScrollBarVisibility.Disabled;

            PreviewImage.Width = Double.NaN;
            PreviewImage.Height = Double.NaN;
            PreviewImage.HorizontalAlignment = HorizontalAlignment.Center;
            PreviewImage.VerticalAlignment = VerticalAlignment.Center;
            PreviewImage.Stretch = System.Windows.Media.Stretch.UniformToFill;
        }

        /// <summary>
        /// Uniform with Stretch alignment fits the whole page inside the viewport without cropping,
        /// possibly leaving margins.
        /// </summary>
        private void Stretch() {
            imageScrollViewer.HorizontalScrollBarVisibility = System.Windows.Controls.ScrollBarVisibility.Disabled;
            imageScrollViewer.VerticalScrollBarVisibility = System.Windows.Controls.ScrollBarVisibility.Disabled;

            PreviewImage.Width = Double.NaN;
            PreviewImage.Height = Double.NaN;
            PreviewImage.HorizontalAlignment = HorizontalAlignment.Stretch;
            PreviewImage.VerticalAlignment = VerticalAlignment.Stretch;
            PreviewImage.Stretch = System.Windows.Media.Stretch.Uniform;
        }

        private void AdjustWindowSize() {
            if (WindowState == WindowState.Maximized) {
                WindowState = WindowState.Normal;
            } else {
                WindowState = WindowState.Maximized;
            }
        }

        #region Event Handlers
        /// <summary>
        /// A left double-click toggles maximize, while a single left press drags the window.
        /// </summary>
        private void TitleBar_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e) {
            if (e.ChangedButton == System.Windows.Input.MouseButton.Left) {
                if (e.ClickCount == 2) {
                    AdjustWindowSize();
                } else {
                    DragMove();
                }
            }
        }

        private void MaximizeButton_Click(object sender, RoutedEventArgs e) {
            AdjustWindowSize();
        }

        private void MinimizeButton_Click(object sender, RoutedEventArgs e) {
            WindowState = WindowState.Minimized;
        }

        /// <summary>
        /// Setting DialogResult throws when the window was not opened with ShowDialog. The catch
        /// then closes it normally.
        /// </summary>
        private void CloseButton_Click(object sender, RoutedEventArgs e) {
            try {
                DialogResult = false;
            } catch { Close(); }
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e) {
            try {
                if (this is not null) {
                    Owner = null;
                }
            } catch { }
        }

        private void Window_Loaded(object sender, RoutedEventArgs e) {
            InitializeProperties();
        }

        private void MenuButton_Click(object sender, RoutedEventArgs e) {
            System.Windows.Controls.ContextMenu? contextMenu = System.Windows.Controls.ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu is null) {
                return;
            }

            contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
            contextMenu.Focus();

        }

        private void MenuButton_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        private void ScanButton_Click(object sender, RoutedEventArgs e) {
            Scan();
        }

        private void CancelButton_Click(object sender, RoutedEventArgs e) {
            CancelScan();
        }

        private void ScannersComboBox_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e) {
            ScannerSelected();
        }

        /// <summary>
        /// Does nothing until a scan has produced a file. Setting DialogResult to true closes the
        /// dialog and makes ShowDialog return true.
        /// </summary>
        private void OkButton_Click(object sender, RoutedEventArgs e) {
            if (_imageFile is null) { return; }
            _scannerDialogItem.ImageFile = _imageFile;
            DialogResult = true;
        }

        private void ActaulSizeButton_Click(object sender, RoutedEventArgs e) {
            ActualSize();
        }

        private void FitToWidthButton_Click(object sender, RoutedEventArgs e) {
            FitToWidth();
        }

        private void WholePageButton_Click(object sender, RoutedEventArgs e) {
            Stretch();
        }
        #endregion
    }

    /// <summary>
    /// Carries the scanned image path from the dialog back to the caller.
    /// </summary>
    public class ScannerDialogItem {
        #region Public Properties

        public string? ImageFile { get; set; }
        #endregion

        public ScannerDialogItem() { }
    }
}
