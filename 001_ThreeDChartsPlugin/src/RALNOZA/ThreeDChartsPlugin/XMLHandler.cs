/*
 * Saves and loads the plug-in settings as XML through one shared serializer. Creating defaults
 * makes the folder first, then writes a new settings object through the same save method.
 */
using System.IO;
using System.Xml.Serialization;

namespace RALNOZA.ThreeDChartsPlugin
{
    /// <summary>
    /// Reads and writes the plug-in's settings file.
    /// </summary>
    internal static class XMLHandler
    {
        private static readonly XmlSerializer serializer = new XmlSerializer(typeof(ThreeDChartsPluginSettings));

        public static void CreateDefaultSettingsXML(string path)
        {
            string folder = Path.GetDirectoryName(path);
            // A bare file name has an empty folder part, so nothing is created and the file is
            // written relative to the working directory.
            if (!string.IsNullOrEmpty(folder))
            {
                Directory.CreateDirectory(folder);
            }
            SaveSettingsXML(new ThreeDChartsPluginSettings(), path);
        }

        public static ThreeDChartsPluginSettings ReadInSettingsXML(string path)
        {
            using (StreamReader reader = new StreamReader(path))
            {
                return (ThreeDChartsPluginSettings)serializer.Deserialize(reader);
            }
        }

        public static void SaveSettingsXML(ThreeDChartsPluginSettings settings, string path)
        {
            // StreamWriter overwrites any existing file at this path.
            using (StreamWriter writer = new StreamWriter(path))
            {
                serializer.Serialize(writer, settings);
            }
        }
    }
}
