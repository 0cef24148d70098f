using System;
using System.Web;
using System.Windows;
using System.Windows.Controls;
using TypingTutor.Properties;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    /// <summary>
    /// Buttons that hand a page to Facebook, Twitter, LinkedIn or an e-mail: the program's home
    /// page (URLHome), or with IsFollow the author's page (URLAuthor). The site addresses are the
    /// URL settings, which end where the encoded page goes.
    /// </summary>
    public class ShareControl : StackPanel
    {
        public ShareControl()
        {
            Orientation = Orientation.Horizontal;
            HorizontalAlignment = HorizontalAlignment.Center;
            AddButton("Facebook", () => Settings.Default.URLFacebook + HttpUtility.UrlEncode(GetPage()));
            AddButton("Twitter", () => Settings.Default.URLTwitter + HttpUtility.UrlEncode(GetPage()));
            AddButton("LinkedIn", () => Settings.Default.URLLinkedIn + HttpUtility.UrlEncode(GetPage()));
            AddButton("Email", () => "mailto:?subject=TypingTutor&body=" + Uri.EscapeDataString(GetPage()));
        }

        public bool IsFollow { get; set; }

        private string GetPage()
        {
            return IsFollow ? Settings.Default.URLAuthor : Settings.Default.URLHome;
        }

        private void AddButton(string name, Func<string> getUrl)
        {
            var button = new Button { Content = AppUtils.GetLocalString("Str" + name, name), MinWidth = 80, Margin = new Thickness(4) };
            button.Click += (sender, e) =>
            {
                try
                {
                    var url = getUrl();
                    if (url.StartsWith("mailto:"))
                        global::Utils.OtherUtils.OpenEmail(url);
                    else
                        global::Utils.OtherUtils.OpenBrowser(url);
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                }
            };
            Children.Add(button);
        }
    }
}
