using System;
using System.Reflection;
using System.Windows.Forms;

namespace Parts.Tests
{
    /// <summary>
    /// Started by the tests with the downloader's arguments (address, E or Z, version), so that
    /// Form1 reads them from the command line as it does when the editor starts it. Clicks
    /// Download Now as a user would and prints the form's texts when it closes.
    /// </summary>
    public static class DownloaderDriver
    {
        [STAThread]
        public static int Main(string[] args)
        {
            var form = new DownloadManager.Form1();
            Func<string, Control> control = name => (Control)typeof(DownloadManager.Form1)
                .GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
            var button = (Button)control("downloadButton");
            form.Shown += (s, e) =>
            {
                Console.WriteLine("status: " + control("statusMessage").Text.Replace("\r\n", " "));
                Console.WriteLine("button enabled: " + button.Enabled);
                if (button.Enabled) button.PerformClick(); else form.Close();
            };
            form.FormClosing += (s, e) => Console.WriteLine("progress: " + control("progressLabel").Text);
            Application.Run(form);
            return 0;
        }
    }
}
