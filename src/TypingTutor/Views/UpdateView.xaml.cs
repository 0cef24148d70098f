using System;
using System.Windows;
using TypingTutor.Utils;
using TypingTutor.Views;

namespace TypingTutor.views
{
    /// <summary>
    /// Shown by MainView's update command for a direct install (one with direct.txt): the installed
    /// version, and the home page (Settings.URLHome) where newer installers are published.
    /// </summary>
    public partial class UpdateView : Window
    {
        public UpdateView()
        {
            InitializeComponent();
            versionTextBlock.Text = AppUtils.GetLocalString("StrVersion", "Version") + " " + AppUtils.GetVersion();
        }

        private void DownloadButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                global::Utils.OtherUtils.OpenBrowser(Properties.Settings.Default.URLHome);
                Close();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
    }
}
