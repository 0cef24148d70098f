/*
 * A window that turns an image, picked from disk or taken from a scanner, into text with OcrUtils,
 * shows that text in an editable box and draws a blue box over every recognized word on the image
 * preview; the text can then be saved or printed. A file or scan goes through Extract, which runs
 * the OCR and then queues DisplayResult on the dispatcher; DisplayResult fills the text box and
 * image and rebuilds the word boxes, and UpdateWordBoxTransform places them. _ocrUtils is created
 * only in Window_Loaded, so every later action depends on that having run. _wordBoxes keeps each
 * word's rectangle in bitmap pixels next to its Border, so the boxes can be placed again whenever
 * the preview changes size.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Printing;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using System.Windows.Xps.Packaging;
using System.Windows.Xps.Serialization;
using TypingTutor.Properties;
using TypingTutor.Utils;
using Size = System.Windows.Size;
using Vector = System.Windows.Vector;

namespace TypingTutor.Views
{
    public partial class ImageTextView : Window
    {
        #region Public and private fields, properties, constructor

        
        /// <summary>
        /// Holds the OCR engine and its last result (text, bitmap, word rectangles, angle, error),
        /// shared by every method below.
        /// </summary>
        private OcrUtils _ocrUtils;
        /// <summary>
        /// Each key is a word rectangle in source-bitmap pixels and never changes; each value is
        /// the Border drawn on TextOverlay, whose place is recomputed from the key.
        /// </summary>
        private List<KeyValuePair<Rect, Border>> _wordBoxes = new List<KeyValuePair<Rect, Border>>();

        public ImageTextView()
        {
            InitializeComponent();
        }

        #endregion


        #region Methods

        private void InitializeProperties()
        {
            try
            {
                // Created here rather than in the constructor, so it exists only after the window
                // has loaded.
                _ocrUtils = new OcrUtils();

                #region Font size

                typeTextBox.FontSize = Settings.Default.VirtualFontSize;

                #endregion

                var ocrLanguageItems = _ocrUtils.GetOcrLanguages();
                languageComboBox.ItemsSource = ocrLanguageItems;
                
                // Preselects the OCR language that matches the app's language on the first two
                // letters of the culture only, so an app setting of "en-US" selects an "en-GB" OCR
                // item; if nothing matches, no item is selected and Extract falls back to its
                // default.
                var languageItem = LanguageUtils.GetAllLangugeItem(Settings.Default.Language);

                foreach (var item in ocrLanguageItems)
                {
                    if (item.Culture.Substring(0, 2) == languageItem.Culture.Substring(0, 2))
                    {
                        languageComboBox.SelectedItem = item;
                        break;
                    }
                }
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void SaveProperties()
        {
        }

        private void ActualSize()
        {
            try
            {
                // Nothing to size before the first extraction has produced a bitmap.
                if (_ocrUtils.BitmapImage == null)
                    return;

                imageScrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Auto;
                imageScrollViewer.VerticalScrollBarVisibility = ScrollBarVisibility.Auto;
                // Sets the preview to the bitmap's pixel size and enables scrolling, so a large
                // image is viewed one-to-one through the scroll bars.
                PreviewImage.Width = _ocrUtils.BitmapImage.PixelWidth;
                PreviewImage.Height = _ocrUtils.BitmapImage.PixelHeight;
                PreviewImage.HorizontalAlignment = HorizontalAlignment.Center;
                PreviewImage.VerticalAlignment = VerticalAlignment.Center;
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void FitToWidth()
        {
            try
            {
                // Scroll bars off and Width/Height NaN let the layout size the image to the
                // viewer; Uniform keeps the aspect ratio, so the whole image fits inside it.
                imageScrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled;
                imageScrollViewer.VerticalScrollBarVisibility = ScrollBarVisibility.Disabled;
                PreviewImage.Width = double.NaN;
                PreviewImage.Height = double.NaN;
                PreviewImage.HorizontalAlignment = HorizontalAlignment.Center;
                PreviewImage.VerticalAlignment = VerticalAlignment.Center;
                PreviewImage.Stretch = System.Windows.Media.Stretch.Uniform;
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void Stretch()
        {
            try
            {
                // Like FitToWidth, but Fill with Stretch alignment fills the whole viewer and may
                // distort the aspect ratio.
                imageScrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled;
                imageScrollViewer.VerticalScrollBarVisibility = ScrollBarVisibility.Disabled;
                PreviewImage.Width = double.NaN;
                PreviewImage.Height = double.NaN;
                PreviewImage.HorizontalAlignment = HorizontalAlignment.Stretch;
                PreviewImage.VerticalAlignment = VerticalAlignment.Stretch;
                PreviewImage.Stretch = System.Windows.Media.Stretch.Fill;
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        /// <summary>
        /// async void, so the button handler cannot observe failures after the first await; this
        /// method's own catch reports them.
        /// </summary>
        private async void OpenScan()
        {
            try
            {
                ScannerDialogItem scannerDialogItem = new ScannerDialogItem();
                ScannerDialogView dialog = new ScannerDialogView(scannerDialogItem);
                dialog.Owner = this;

                if (dialog.ShowDialog() == true)
                {
                    string tempPathName = FileUtils.GetTempPath();
                    // The scan is copied to the temp folder under a time-based name; at
                    // 14:05:09.123 with a .png scan this gives "140509123.png", keeping the
                    // extension so the image type is preserved.
                    string fileName = Path.Combine(tempPathName, DateTime.Now.ToString("HHmmssfff") + Path.GetExtension(scannerDialogItem.ImageFile));
                    File.Copy(scannerDialogItem.ImageFile, fileName, true);

                    await Extract(fileName);
                }
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private async void OpenText()
        {
            try
            {
                FileDialogItem fileDialogItem = new FileDialogItem(FileDialogTypes.Open, "PNG|*.png|BMP|*.bmp|JPG|*.jpg|JPEG|*.jpeg|GIF|*.gif|All File|*.png;*.bmp;*.jpg;*.jpeg;*.gif", false, "");
                fileDialogItem.LastFilter = true;
                FileDialogView fileDialog = new FileDialogView(fileDialogItem, this);
                var result = fileDialog.ShowDialog();

                // ShowDialog returns a nullable bool; only an explicit true means the user
                // confirmed a file.
                if (result != null && result == true)
                {
                    var imageFile = fileDialogItem.FileName;
                    await Extract(imageFile);
                }
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private async Task Extract(string fileName)
        {
            try
            {
                // Used when no OCR language is selected in the combo box.
                var culture = "en-GB";

                if (languageComboBox.SelectedItem != null)
                    culture = ((LanguageItem)languageComboBox.SelectedItem).Culture;

                await _ocrUtils.Extract(fileName, culture);
                // OcrUtils reports failure through its Error text rather than by throwing, so it
                // is checked before any result is shown.
                if (!string.IsNullOrEmpty(_ocrUtils.Error))
                {
                    MessageView.Show(this, _ocrUtils.Error, MessageTypes.Error);
                    return;
                }

                // ContextIdle defers DisplayResult until the dispatcher has finished layout and
                // input work, and awaiting the operation keeps exceptions from it inside this try.
                await Dispatcher.BeginInvoke(DispatcherPriority.ContextIdle, (Action)(() =>
                {
                    DisplayResult(_ocrUtils);
                }));
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void SaveText()
        {
            try
            {
                // Blank text, including whitespace only, returns quietly without opening a dialog.
                if (string.IsNullOrWhiteSpace(typeTextBox.Text))
                    return;

                FileDialogItem fileDialogItem = new FileDialogItem(FileDialogTypes.Save, "Text File|*.txt|All File|*.*", false, "");
                FileDialogView fileDialog = new FileDialogView(fileDialogItem, this);
                var result = fileDialog.ShowDialog();

                if (result != null && result == true)
                {
                    var fileName = fileDialogItem.FileName;
                    File.WriteAllText(fileName, typeTextBox.Text);
                }
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void PrintText()
        {
            try
            {
                if (string.IsNullOrWhiteSpace(typeTextBox.Text))
                    return;

                // Wraps the whole text in one paragraph of a FlowDocument, which the preview
                // dialog then shows and prints.
                FlowDocument flowDocument = new FlowDocument();
                Paragraph paragraph = new Paragraph(new Run(typeTextBox.Text));
                flowDocument.Blocks.Add(paragraph);
                PrintPreviewDialogView printPreviewDialog = new PrintPreviewDialogView(flowDocument);
                printPreviewDialog.Owner = this;
                printPreviewDialog.ShowDialog();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void UpdateWordBoxTransform()
        {
            try
            {
                // Maps bitmap pixels to the preview's displayed size; if a 2000-pixel-wide bitmap
                // is shown 500 wide, ScaleX is 0.25 and a word at X=400 with width 200 ends up at
                // X=100 with width 50.
                var transform = new ScaleTransform()
                {
                    CenterX = 0,
                    CenterY = 0,
                    ScaleX = PreviewImage.ActualWidth / _ocrUtils.BitmapImage.PixelWidth,
                    ScaleY = PreviewImage.ActualHeight / _ocrUtils.BitmapImage.PixelHeight,
                };

                foreach (var wordBox in _wordBoxes)
                {
                    // TransformBounds returns the rectangle bounding the scaled word rectangle,
                    // leaving the stored pixel rectangle unchanged.
                    var rect = transform.TransformBounds(wordBox.Key);
                    UpdateWordPostions(rect, wordBox.Value);
                }
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void UpdateWordPostions(Rect transRect, Border border)
        {
            try
            {
                // With Left/Top alignment the left and top margins act as absolute coordinates
                // from the overlay's top-left corner.
                border.Margin = new Thickness(transRect.X, transRect.Y, 0, 0);
                border.Width = transRect.Width;
                border.Height = transRect.Height;
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void DisplayResult(OcrUtils ocrUtils)
        {
            try
            {
                typeTextBox.Text = ocrUtils.TextLines;
                PreviewImage.Source = ocrUtils.BitmapImage;

                // Measures and arranges the image and overlay at once so ActualWidth and
                // ActualHeight already reflect the new bitmap when the rotation centre and scale
                // are computed below.
                PreviewImage.Measure(new Size(double.PositiveInfinity, double.PositiveInfinity));
                PreviewImage.Arrange(new Rect(0, 0, PreviewImage.DesiredSize.Width, PreviewImage.DesiredSize.Height));

                TextOverlay.Measure(new Size(double.PositiveInfinity, double.PositiveInfinity));
                TextOverlay.Arrange(new Rect(0, 0, TextOverlay.DesiredSize.Width, TextOverlay.DesiredSize.Height));
                // When OCR reports a text angle, the overlay is rotated about the image's centre
                // so the boxes follow the slant of the text.
                if (ocrUtils.TextAngle != null)
                {
                    TextOverlay.RenderTransform = new RotateTransform()
                    {
                        Angle = (double)ocrUtils.TextAngle,
                        CenterX = PreviewImage.ActualWidth / 2,
                        CenterY = PreviewImage.ActualHeight / 2
                    };
                }

                // Removes the previous result's boxes first, so repeated extractions do not stack
                // boxes on the overlay.
                foreach (var oldWordBox in _wordBoxes)
                    TextOverlay.Children.Remove(oldWordBox.Value);
                _wordBoxes.Clear();

                foreach (var line in ocrUtils.OcrItems)
                {
                    foreach (var rect in line.WordRectangles)
                    {
                        // One Border per word rectangle of every line; its size and position are
                        // set only by the UpdateWordBoxTransform call after the loop.
                        var wordBox = new KeyValuePair<Rect, Border>(rect, new Border
                        {
                            BorderBrush = Brushes.Blue,
                            BorderThickness = new Thickness(1),
                            HorizontalAlignment = HorizontalAlignment.Left,
                            VerticalAlignment = VerticalAlignment.Top
                        });

                        _wordBoxes.Add(wordBox);
                        TextOverlay.Children.Add(wordBox.Value);
                    }
                }

                UpdateWordBoxTransform();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void AdjustWindowSize()
        {
            // Toggles between maximized and normal; shared by the title-bar double-click and the
            // maximize button.
            if (WindowState == WindowState.Maximized)
                WindowState = WindowState.Normal;
            else
                WindowState = WindowState.Maximized;
        }

        #endregion


        #region Event methods

        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                // A double-click toggles the window size instead of starting a drag.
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

        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            // Opens the button's own context menu below it on a normal click instead of only on
            // right-click.
            var menu = System.Windows.Controls.ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (menu == null)
                return;

            menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            menu.PlacementTarget = sender as UIElement;
            menu.IsOpen = true;
        }

        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            // Marks the event handled so the mouse-up does not bubble further after the menu has
            // been opened.
            e.Handled = true;
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                SaveProperties();

                if (this != null)
                {
                    // Clears command bindings and the owner reference while closing.
                    CommandBindings.Clear();

                    Owner = null;
                }
            }
            catch
            { }
        }

        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                HelpView.ShowHelp("Typed to Text");
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void ScanButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // OpenScan is async void, so this catch only sees exceptions thrown before its
                // first await.
                OpenScan();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void OpenButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OpenText();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void SaveButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                SaveText();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void PruntButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                PrintText();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }


        private void PreviewImage_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            try
            {
                // Re-places every word box whenever the displayed image size changes, such as
                // after a view-mode change or a window resize.
                UpdateWordBoxTransform();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void ActaulSizeButton_Click(object sender, RoutedEventArgs e)
        {
            ActualSize();
        }

        private void FitToWidthButton_Click(object sender, RoutedEventArgs e)
        {
            FitToWidth();
        }

        private void WholePageButton_Click(object sender, RoutedEventArgs e)
        {
            Stretch();
        }

        #endregion
    }
}
