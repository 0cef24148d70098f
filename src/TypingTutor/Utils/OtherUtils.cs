using System.Diagnostics;

namespace Utils
{
    /// <summary>
    /// Hands a web or mailto address to the program the system opens it with.
    /// </summary>
    public static class OtherUtils
    {
        public static void OpenBrowser(string url)
        {
            Process.Start(new ProcessStartInfo(url) { UseShellExecute = true });
        }

        public static void OpenEmail(string mailto)
        {
            Process.Start(new ProcessStartInfo(mailto) { UseShellExecute = true });
        }
    }
}
