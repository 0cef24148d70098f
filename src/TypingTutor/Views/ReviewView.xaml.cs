/*
 * Shows a borderless prompt that asks the user to rate the app and carries out whichever choice is
 * ticked. A rating request goes through the Windows Store API, bound to this process's main window
 * through the COM interface declared at the bottom. The result decides whether the persisted
 * ShowReviewWindow setting is turned off or kept on. Store errors and exceptions fall back to
 * opening the Store product page. Every setting write goes through ShowReviewWindow, which saves
 * at once and reports failures as a toast.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows;

using TypingTutor.Properties;

using Toast = TypingTutor.Views.Toast;

namespace TypingTutor.Views {
    public partial class ReviewView : Window {

        /// <summary>
        /// The "don't show again" panel is made visible only when dontShowOption is true; otherwise
        /// it keeps the visibility set in XAML.
        /// </summary>
        public ReviewView(bool dontShowOption = false) {
            InitializeComponent();

            if (dontShowOption) {
                dontShowStackPanel.Visibility = System.Windows.Visibility.Visible;
            }
        }

        #region Private Functions
        /// <summary>
        /// The feedback dialog is modal and shares this window's owner. The finally block closes
        /// this prompt after that dialog returns or fails to open.
        /// </summary>
        private void OpenFeedback() {
            try {
                FeedbackView window = new FeedbackView();
                if (Owner is not null) {
                    window.Owner = Owner;
                }
                window.ShowDialog();
            } catch (Exception exp) {
                MessageView.Show(this, exp);
            } finally {
                Close();
            }
        }

        /// <summary>
        /// Save runs straight after the assignment so the choice survives a restart. Failures are
        /// shown as a toast and not rethrown, so callers carry on.
        /// </summary>
        private void ShowReviewWindow(bool show) {
            try {
                Settings.Default.ShowReviewWindow = show;
                Settings.Default.Save();
            } catch (Exception exp) {
                Toast.Show(exp);
            }
        }

        /// <summary>
        /// Because this is async void, an exception escaping it could not reach the caller, so the
        /// outer catch reports anything the inner handling throws, such as an OpenStore failure.
        /// </summary>
        private async void Review() {
            try {
                try {
                    // In a desktop app the StoreContext needs an owner window handle before it can
                    // show the rating UI, which the cast and Initialize below supply.
                    var storeContext = Windows.Services.Store.StoreContext.GetDefault();

                    // Retrieve the window initialization interface of the store context.
                    IInitializeWithWindow initializeWithWindow = (IInitializeWithWindow)(object)storeContext;

                    // Associate it with the window.
                    initializeWithWindow.Initialize(Process.GetCurrentProcess().MainWindowHandle);

                    Windows.Services.Store.StoreRateAndReviewResult result = await storeContext.RequestRateAndReviewAppAsync();

                    // Succeeded turns the prompt off for good and closes. CanceledByUser keeps the
                    // prompt on and leaves this window open. NetworkError or Error shows the
                    // status, opens the Store page and keeps the prompt on. Any other status does
                    // nothing.
                    if (result.Status == Windows.Services.Store.StoreRateAndReviewStatus.Succeeded) {
                        ShowReviewWindow(false);
                        Close();
                    } else if (result.Status == Windows.Services.Store.StoreRateAndReviewStatus.CanceledByUser) {
                        ShowReviewWindow(true);
                    } else if (result.Status == Windows.Services.Store.StoreRateAndReviewStatus.NetworkError ||
                               result.Status == Windows.Services.Store.StoreRateAndReviewStatus.Error) {
                        Toast.Show(result.Status.ToString(), false);
                        OpenStore();
                        ShowReviewWindow(true);
                    }
                } catch (Exception exp) {
                    Toast.Show(exp);
                    // Close sits in finally so the window closes even if opening the Store fails;
                    // that exception then reaches the outer catch.
                    try {
                        OpenStore();
                    } finally {
                        Close();
                    }
                }
            } catch (Exception exp) {
                MessageView.Show(this, exp);
            }
        }

        /// <summary>
        /// Opens the app's Store page through the ms-windows-store protocol. Shell execute is
        /// needed because the target is a URI, not an executable. Exceptions propagate to the
        /// caller.
        /// </summary>
        private void OpenStore() {
            Process process = new();
            ProcessStartInfo startInfo = new() {
                UseShellExecute = true,
                FileName = @"ms-windows-store://pdp/?ProductId=YOUR_STORE_PRODUCT_ID"
            };
            process.StartInfo = startInfo;
            process.Start();
        }

        private void SetDontShow() {
            try {
                ShowReviewWindow(false);
            } finally {
                Close();
            }
        }

        private void AskLater() {
            Close();
        }
        #endregion

        #region Event Handlers
        private void TitleBar_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e) {
            if (e.ChangedButton == System.Windows.Input.MouseButton.Left) {
                DragMove();
            }
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e) {
            Close();
        }

        /// <summary>
        /// Checkboxes are tested in a fixed priority: later, then happy, then feedback, then don't
        /// show. If none is checked, the click does nothing.
        /// </summary>
        private void DoCloseButton_Click(object sender, RoutedEventArgs e) {
            if (laterCheckBox.IsChecked == true) {
                AskLater();
            } else if (happyCheckBox.IsChecked == true) {
                Review();
            } else if (feedbackCheckBox.IsChecked == true) {
                OpenFeedback();
            } else if (dontShowCheckBox.IsChecked == true) {
                SetDontShow();
            }
        }

        /// <summary>
        /// Clicking the path graphic ticks the happy option and starts the rating request straight
        /// away.
        /// </summary>
        private void Path_PreviewMouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
            happyCheckBox.IsChecked = true;
            Review();
        }

        /// <summary>
        /// Opens the sender's attached context menu just below it. A sender without a context menu
        /// is ignored.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e) {
            System.Windows.Controls.ContextMenu? contextMenu = System.Windows.Controls.ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu is null) {
                return;
            }

            contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        private void MenuButton_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
            MenuButton_Click(sender, e);
            // Marking the event handled stops the mouse-up from routing further after the menu
            // opens.
            e.Handled = true;
        }

        /// <summary>
        /// Focus goes back to the owner before it is detached, so the owner window becomes active
        /// again. Any exception, including one from a missing owner, is swallowed so closing goes
        /// ahead.
        /// </summary>
        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e) {
            try {
                if (this is not null) {
                    Owner!.Focus();
                    Owner = null;
                }
            } catch { }
        }
        #endregion

        /// <summary>
        /// The GUID identifies the COM interface so the cast from StoreContext succeeds. It derives
        /// from IUnknown, so Initialize is its only slot.
        /// </summary>
        [ComImportAttribute()]
        [GuidAttribute("3E68D4BD-7135-4D10-8018-9FB6D9F33FA1")]
        [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
        public interface IInitializeWithWindow {
            void Initialize(IntPtr hwnd);
        }
    }
}
