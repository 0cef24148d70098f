/*
 * An about window that, once loaded, shows the version, sets two hyperlink targets from
 * application settings and fills six list boxes from utility collections. Its links and buttons
 * open help pages, modal dialogs owned by this window, or the system browser. Menu buttons drop
 * their attached context menu below themselves, and the title bar drags the window. Apart from the
 * privacy page, each action runs inside try/catch and reports failures through MessageView with
 * this window as owner, so an error shows a message instead of leaving the handler.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;
using TypingTutor.Utils;
using Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for AboutView.xaml
    /// </summary>
    public partial class AboutView : Window
    {
        /// <summary>
        /// Only builds the XAML tree; the displayed data is filled later by Window_Loaded.
        /// </summary>
        public AboutView()
        {
            InitializeComponent();
        }

        #region Private methods

        /// <summary>
        /// The version and both URIs share one try block, so if the home URL string is malformed,
        /// new Uri throws and the author link keeps its XAML value. The list box sources are set
        /// after the catch, so they are assigned even after that failure.
        /// </summary>
        private void InitializeProperties()
        {
            try
            {
                versionTextBlock.Text = AppUtils.GetVersion();
                homePageHyperlink.NavigateUri = new Uri(Properties.Settings.Default.URLHome);
                authorHyperlink.NavigateUri = new Uri(Properties.Settings.Default.URLAuthor);
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }

            languagesListBox.ItemsSource = LanguageUtils.AppLanguages;
            keyboardsListBox.ItemsSource = KeyboardUtils.Keyboards;
            coursesListBox.ItemsSource = CourseUtils.Courses;
            themesListBox.ItemsSource = AppUtils.Themes;
            voicesListBox.ItemsSource = SpeechUtils.VoicesItems;
            inputListBox.ItemsSource = LanguageUtils.InputLanguages;
        }

        private void OpenPrivacyStatement()
        {
            // Unlike the license action, this call has no local try/catch.
            HelpView.ShowHelp("Privacy");
        }

        #endregion


        #region Event handlers

        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // DragMove needs the left button held down, so other buttons are ignored.
            if (e.ChangedButton == MouseButton.Left)
                DragMove();
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Buttons without an attached context menu do nothing. Setting PlacementTarget to the
        /// button makes Bottom place the menu directly under it.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            ContextMenu cm = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (cm == null)
                return;
            cm.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            cm.PlacementTarget = sender as UIElement;
            cm.IsOpen = true;
        }

        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            // MouseButtonEventArgs derives from RoutedEventArgs, so the click logic is reused.
            // Setting Handled stops the event from routing further.
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                // Detaches the owner while closing. Any exception is swallowed so the close still
                // proceeds.
                if (this != null)
                    this.Owner = null;
            }
            catch
            { }
        }
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }

        private void OpenLicence()
        {
            try
            {
                HelpView.ShowHelp("License");
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void OpenFeedback()
        {
            try
            {
                // With Owner set, ShowDialog shows the feedback dialog modally over this window
                // and blocks until it closes.
                FeedbackView feedbackView = new FeedbackView()
                {
                    Owner = this,
                };
                feedbackView.ShowDialog();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void OpenReview()
        {
            try
            {
                ReviewView reviewView = new ReviewView(false)
                {
                    Owner = this,
                };
                reviewView.ShowDialog();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void Share()
        {
            try
            {
                // Opens the dialog at the mouse pointer by adding the pointer's offset inside this
                // window to the window's position: Left 100 with pointer X 40 gives Left 140.
                ShareView shareView = new ShareView()
                {
                    Left = Left + Mouse.GetPosition(this).X,
                    Top = Top + Mouse.GetPosition(this).Y,
                    Owner = this,
                };
                shareView.ShowDialog();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void Follow()
        {
            try
            {
                // Uses the same pointer-based placement as Share, with the Follow share type.
                ShareView followView = new ShareView(ShareView.ShareTypes.Follow)
                {
                    Left = Left + Mouse.GetPosition(this).X,
                    Top = Top + Mouse.GetPosition(this).Y,
                    Owner = this,
                };
                followView.ShowDialog();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void OpenContact()
        {
            try
            {
                // Opens the feedback dialog in its Contact type with an empty string argument.
                FeedbackView feedbackView = new FeedbackView(FeedbackView.FeedbackTypes.Contact, string.Empty)
                {
                    Owner = this,
                };
                feedbackView.ShowDialog();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void Hyperlink_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            try
            {
                OtherUtils.OpenBrowser(e.Uri.AbsoluteUri);
                // The event is marked handled only after OpenBrowser returns; on an exception a
                // message is shown and Handled stays false.
                e.Handled = true;
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        /// <summary>
        /// The click handlers below are thin wrappers that let XAML reach the private action
        /// methods.
        /// </summary>
        private void OpenLicence_Click(object sender, RoutedEventArgs e)
        {
            OpenLicence();
        }

        private void OpenFeedback_Click(object sender, RoutedEventArgs e)
        {
            OpenFeedback();
        }

        private void Review_Click(object sender, RoutedEventArgs e)
        {
            OpenReview();
        }

        private void ShareHyperlink_Click(object sender, RoutedEventArgs e)
        {
            Share();
        }

        private void FollowHyperlink_Click(object sender, RoutedEventArgs e)
        {
            Follow();
        }

        private void OpenConatct_Click(object sender, RoutedEventArgs e)
        {
            OpenContact();
        }

        private void OpenPrivacy_Click(object sender, RoutedEventArgs e)
        {
            OpenPrivacyStatement();
        }
        #endregion
    }
}
