/*
 * Wraps two SplashLibrary calls. ShowSplash launches a splash from fixed constants, and if that
 * call returns non-zero it shows a message box and then ends the process with exit code 1.
 * ShowNotice only shows a message box when its call returns false and keeps running.
 */
using System;
using ToolsManagement;

namespace WindowsFormsApplication2
{
    public class Splash_Screen
    {
        const string APPLICATION_NAME = "GNSS Plot Tool";
        const string SPLASH_FILENAME = "GNSS_Plot.png";
        const bool IS_GUI = true;
        const string CUSTOM_TEXT = "";
        const bool IS_SILENT_SPLASH = false;
        const int EXTRA_MS = -4500;

        public Splash_Screen()
        {

        }

        public void ShowSplash()
        {
            int Status = SplashLibrary.LaunchSplash(APPLICATION_NAME, SPLASH_FILENAME, IS_GUI, CUSTOM_TEXT, IS_SILENT_SPLASH, EXTRA_MS);

            if( Status != 0 )
            {
                //Splash Failed - Exit
                System.Windows.Forms.MessageBox.Show("Setup Error. Please Contact Talvavan Tools Support");
                // Exit runs only after the modal message box is closed, so the user sees the error
                // before the process ends.
                System.Environment.Exit(1);
            }
        }

        public void ShowNotice()
        {
            bool Status = SplashLibrary.ShowNotice(SPLASH_FILENAME);

            if (Status != true)
            {
                System.Windows.Forms.MessageBox.Show("Notice Error. Please Contact Talvavan Tools Support");
            }
        }
    }
}
