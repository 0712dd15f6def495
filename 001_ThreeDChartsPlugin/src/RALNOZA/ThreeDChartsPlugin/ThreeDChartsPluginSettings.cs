namespace RALNOZA.ThreeDChartsPlugin
{
    /// <summary>
    /// The plug-in's own settings, kept in 3DChartsPluginSettings.xml. By default charts are
    /// plotted at FinalizeDataLogging and their folder is not opened.
    /// </summary>
    public class ThreeDChartsPluginSettings
    {
        public bool OpenFolderAfterPlot { get; set; } = false;
        public bool AutoPlot { get; set; } = true;
    }
}
