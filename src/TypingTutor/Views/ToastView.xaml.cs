/*
 * Shows a small draggable notification window that fades out and closes itself, with one window
 * reused across calls. The static Toast class keeps a single ToastView and creates a new one when
 * none exists or the last one is no longer loaded. It then calls ShowToast, which resets the text,
 * the error icon and the opacity, and restarts a 40 ms timer. Each tick dims the border until the
 * window closes; hovering holds it at full opacity.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    public partial class ToastView : Window
    {
        /// <summary>
        /// Created stopped and only started by StartToast, so a newly constructed toast stays fully
        /// opaque until ShowToast runs.
        /// </summary>
        DispatcherTimer _fadeTimer = new DispatcherTimer();

        public ToastView(string message)
        {
            InitializeComponent();

            toastTextBlock.Text = message;

            // At 40 ms and 0.02 opacity per tick, a fade from 1 reaches 0.04 after 48 ticks and
            // closes on the 49th, about two seconds.
            _fadeTimer.Interval = TimeSpan.FromMilliseconds(40);
            _fadeTimer.Tick += FadeTimer_Tick;
        }

        public void CloseToast()
        {
            _fadeTimer.Stop();
            Close();
        }

        public void StopToast()
        {
            _fadeTimer.Stop();
            // Restoring full opacity means leaving the border restarts a complete fade instead of
            // resuming a partial one.
            toastBorder.Opacity = 1;
        }

        public void StartToast()
        {
            _fadeTimer.Start();
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            CloseToast();
        }

        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                DragMove();
            }
        }

        private void ToastBorder_MouseEnter(object sender, MouseEventArgs e)
        {
            try
            {
                StopToast();
            }
            catch { }
        }

        private void ToastBorder_MouseLeave(object sender, MouseEventArgs e)
        {
            try
            {
                StartToast();
            }
            catch { }
        }

        void FadeTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                if (toastBorder.Opacity > 0.05)
                {
                    toastBorder.Opacity -= 0.02;
                }
                else
                {
                    CloseToast();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        public void ShowToast(string message, bool isError = false)
        {
            try
            {
                // Stops any running fade so a repeated message starts again from full opacity
                // instead of continuing to dim.
                _fadeTimer.Stop();

                toastTextBlock.Text = message;
                if (isError)
                {
                    toastImage.Visibility = Visibility.Visible;
                }
                else
                {
                    toastImage.Visibility = Visibility.Hidden;
                }
                toastBorder.Opacity = 1;

                StartToast();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
    }

    public static class Toast
    {
        static ToastView toastView;

        public static void Show(string message, bool isError = false)
        {
            // A closed toast is no longer loaded, so after it fades out the next call builds a
            // fresh window instead of reusing the closed one.
            if (toastView == null || toastView.IsLoaded == false)
            {
                toastView = new ToastView(message);
                toastView.Show();
            }

            toastView.ShowToast(message, isError);
        }

        public static void Show(Exception ex)
        {
            Show(ex.Message, true);
            LogUtils.Log(ex);
        }
    }
}
