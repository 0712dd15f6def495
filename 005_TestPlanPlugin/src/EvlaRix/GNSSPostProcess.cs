using System;
using System.IO;
using System.Reflection;
using System.Windows.Controls;

namespace EvlaRix
{
    /// <summary>
    /// The GNSS tab of the file manager: loads the NPT test library and shows the device's output
    /// folder that its post-processing reads. Messages go to the window's log.
    /// </summary>
    public class GNSSPostProcess : UserControl
    {
        public delegate void CallbackEventHandler(string message);
        public event CallbackEventHandler Callback;

        TextBlock outputFolder = new TextBlock();

        public GNSSPostProcess()
        {
            Content = outputFolder;
        }

        /// <summary>
        /// The installed library is preferred, else the one beside this program; throws when
        /// neither loads.
        /// </summary>
        public void LoadNPTDll()
        {
            string dllPath = "C:\\HTE\\Tools\\SUITE-3G-EV\\Bin\\SubSysNPT_NET.dll";
            if (!File.Exists(dllPath))
            {
                dllPath = AppDomain.CurrentDomain.BaseDirectory + "SubSysNPT_NET.dll";
            }
            Assembly.LoadFrom(dllPath);
            if (Callback != null)
                Callback("\nGNSS: loaded " + dllPath);
        }

        public void UpdateOutputFolderPath(string folderPath)
        {
            outputFolder.Text = folderPath;
        }
    }
}
