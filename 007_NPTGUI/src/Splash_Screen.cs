/*
 * Shows a startup splash and a notice through an external splash library, and stops the process if
 * the splash cannot be launched. BandToChans is a serializable record of one band's channel text
 * and bandwidths.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using ToolsManagement;

namespace NPTGUI
{
    public class Splash_Screen
    {
        const string APPLICATION_NAME = "QDART Noise Profiling Tool";
        const string SPLASH_FILENAME = "QDART_NoiseProfilingTool.png";
        const bool IS_GUI = true;
        const string CUSTOM_TEXT = "Launching QDART Noise Profiling Tool Version ";
        const bool IS_SILENT_SPLASH = false;
        /// <summary>
        /// Passed as the last argument of LaunchSplash; command-line mode uses its own value.
        /// </summary>
        const int EXTRA_MS = -3000;
        const int EXTRA_MS_COMMANDLINEMODE = -4500;

        public Splash_Screen()
        { }

        public void ShowSplash(bool commandLineMode)
        {
            int status;

            if (commandLineMode)
                status = ToolsManagement.SplashLibrary.LaunchSplash(APPLICATION_NAME, SPLASH_FILENAME, IS_GUI, CUSTOM_TEXT + Assembly.GetExecutingAssembly().GetName().Version.ToString() + "...", IS_SILENT_SPLASH, EXTRA_MS_COMMANDLINEMODE);
            else
                status = ToolsManagement.SplashLibrary.LaunchSplash(APPLICATION_NAME, SPLASH_FILENAME, IS_GUI, CUSTOM_TEXT + Assembly.GetExecutingAssembly().GetName().Version.ToString() + "...", IS_SILENT_SPLASH, EXTRA_MS);

            // Any nonzero status shows a message box and ends the process with exit code 1, even
            // in command-line mode.
            if (0 != status)
            {
                MessageBox.Show("Setup Error. Please Contact Talvavan Tools Support");
                Environment.Exit(1);
            }
        }



        public void ShowNotice()
        {
            bool Status = ToolsManagement.SplashLibrary.ShowNotice(SPLASH_FILENAME);
            // Unlike ShowSplash, a failed notice only shows a message and lets startup continue.
            if (false == Status)
            {
                MessageBox.Show("Notice Error. Please Contact Talvavan Tools Support");
            }
        }
    
    }


    /// <summary>
    /// The parameterless constructor and settable properties let serializers create and fill
    /// instances.
    /// </summary>
    [Serializable]
    public class BandToChans
    {
        public BandToChans()
        {
        }

        public BandToChans(string band, string chans, List<string> bandwidths)
        {
            Band = band;
            Chans = chans;
            Bandwidths = bandwidths;
        }

        public string Band { get; set; }
        public string Chans { get; set; }
        public List<string> Bandwidths { get; set; }
    }
}
