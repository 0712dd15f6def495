using System;
using System.IO;
using System.Windows.Forms;
using RALNOZA.ThreeDChartsPlugin;

namespace Chart3DPluginExample
{
    /// <summary>
    /// A window holding the 3D charts control. Given a suite-log path, it does what the host's
    /// "FinalizeDataLogging" message makes QNPTPlugIn do: plot the default charts of that log and
    /// save them beside it.
    /// </summary>
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Chart3DPlugin chart3DPlugin = new Chart3DPlugin { Dock = DockStyle.Fill };
            Form form = new Form { Text = "3D charts", Width = 1200, Height = 700 };
            form.Controls.Add(chart3DPlugin);
            if (args.Length > 0)
            {
                form.Shown += (sender, e) => chart3DPlugin.AutoGenerateChart(Path.GetFullPath(args[0]), null, null, true, true);
            }
            Application.Run(form);
        }
    }
}
