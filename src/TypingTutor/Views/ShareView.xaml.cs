/*
 * Shows a sharing window that opens in share mode by default or, through the ShareTypes
 * constructor, in follow mode. Follow mode swaps the title for a localized "Follow" string and
 * switches the embedded share control into its follow state. The borderless window is dragged and
 * maximized from its own title bar, and on closing it hands focus back to its owner.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using TypingTutor.Controls;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for ShareView.xaml
    /// </summary>
    public partial class ShareView : Window
    {
        public ShareView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Defaults to Share, so the parameterless constructor leaves the title and the share
        /// control as the XAML defines them.
        /// </summary>
        private ShareTypes _shareType = ShareTypes.Share;

        public enum ShareTypes
        {
            Share,
            Follow,
        }

        public ShareView(ShareTypes shareTypes)
        {
            InitializeComponent();

            _shareType = shareTypes;

            // Only Follow changes anything here; Share keeps the XAML title and control state.
            if (_shareType == ShareTypes.Follow)
            {
                titleTextBlock.Text = AppUtils.GetLocalString("StrFollow", "Follow");
                shareControl.IsFollow = true;
            }
        }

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
        /// A left double-click toggles between maximized and normal, while a single left press
        /// drags the window.
        /// </summary>
        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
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

        private void CloseButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Gives focus back to the owner and detaches it before the window goes away. Any exception
        /// is swallowed so the close still goes ahead.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                if (this != null)
                {
                    if (Owner != null)
                    {
                        Owner.Focus();
                        Owner = null;
                    }
                }
            }
            catch
            {
            }
        }

        private void Window_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {

        }
    }

}
