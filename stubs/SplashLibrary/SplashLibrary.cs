// Stand-in for the outside splash library (ToolsManagement.SplashLibrary) that 003 and 007
// call at start: it shows the named picture from the program's folder for a moment, unless
// silent, and reports a non-zero status (or false) when the picture isn't there.
using System;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace ToolsManagement
{
    public static class SplashLibrary
    {
        // How long the splash stays up before the caller's extra milliseconds are added.
        const int SPLASH_MS = 5000;

        public static int LaunchSplash(string appName, string splashFile, bool isGui, string customText, bool isSilentSplash, int extraMs)
        {
            string picturePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, splashFile);
            if (!File.Exists(picturePath))
                return 1;
            if (!isSilentSplash)
                Show(appName, picturePath, customText, SPLASH_MS + extraMs);
            return 0;
        }

        public static bool ShowNotice(string splashFile)
        {
            string picturePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, splashFile);
            if (!File.Exists(picturePath))
                return false;
            Show(splashFile, picturePath, "", SPLASH_MS);
            return true;
        }

        static void Show(string title, string picturePath, string text, int milliseconds)
        {
            using (Image picture = Image.FromFile(picturePath))
            using (Form splash = new Form())
            {
                splash.Text = title;
                splash.FormBorderStyle = FormBorderStyle.None;
                splash.StartPosition = FormStartPosition.CenterScreen;
                splash.ShowInTaskbar = false;
                splash.ClientSize = picture.Size;
                splash.BackgroundImage = picture;
                splash.Controls.Add(new Label { Text = text, Dock = DockStyle.Bottom, BackColor = Color.Transparent });
                splash.Show();
                splash.Refresh();
                Thread.Sleep(Math.Max(milliseconds, 0));
            }
        }
    }
}
