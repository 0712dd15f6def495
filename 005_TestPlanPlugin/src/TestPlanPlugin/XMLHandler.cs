/*
 * Builds one list of tech descriptions from several XML files, and saves and loads test plans as
 * XML. ReadInXML deserializes the main databases file, then the internal file, then the fixed
 * custom file, then every database XML whose path contains the NR5G marker, appending each to one
 * list in that order. A file that is missing or fails to parse is skipped without notice.
 * BandToChans, Parameter and TechInfo are the shapes XmlSerializer maps those files onto.
 * SaveTestPlan and LoadTestPlan round-trip an ObservableCollection of TestCase through a single
 * file.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.IO;
using System.Xml.Serialization;

namespace TestPlanPlugin
{
    /// <summary>
    /// List of bands and associated channels we wish to run tests on
    /// </summary>
    [Serializable]
    public class BandToChans
    {
        /// <summary>
        /// XmlSerializer uses this parameterless constructor to create instances while reading.
        /// </summary>
        public BandToChans() { }

        public BandToChans(string band, string chans, List<String> bandwidths)
        {
            Band = band;
            Chans = chans;
            Bandwidths = bandwidths;
        }

        public string Band { get; set; }
        public string Chans { get; set; }
        public List<String> Bandwidths { get; set; }
    }

    public class Parameter
    {
        public string Name { get; set; }
        public string Value { get; set; }
        public string CompatibleConnID { get; set; }
        public string CompatiblePlatformID { get; set; }
        public string CompatibleAndroidVersion { get; set; }
    }

    /// <summary>
    /// Contents from the NPT_TechInfo.xml 
    /// </summary>
    public class TechInfo
    {
        /// <summary>
        /// Creating these lists up front means that elements absent from the XML leave empty lists.
        /// Bandwidths, TxSupportedOnGUI and UniversalVictim are not created here, so they stay null
        /// when the XML omits them.
        /// </summary>
        public TechInfo()
        {
            CompatibleVictims = new List<String>();
            BandAndChannels = new List<BandToChans>();
            ActiveSlots = new List<string>();
            ConnectivityIDs = new List<string>();
            PollTypes = new List<string>();
            MultiAggressorRoles = new List<string>();
            AggDependencyFile = new List<string>();
            ParamsWhenAggressor = new List<Parameter>();
            ParamsWhenVictim = new List<Parameter>();
        }

        public string Alias { get; set; }
        public string NameOnNode { get; set; }
        public List<String> CompatibleVictims { get; set; }
        public List<BandToChans> BandAndChannels { get; set; }
        public List<String> Bandwidths { get; set; }
        public List<String> ActiveSlots { get; set; }
        public List<String> ConnectivityIDs { get; set; }
        public List<String> PollTypes { get; set; }
        public List<Parameter> ParamsWhenAggressor { get; set; }
        public List<Parameter> ParamsWhenVictim { get; set; }
        public List<String> MultiAggressorRoles { get; set; }
        public List<String> AggDependencyFile { get; set; }
        public List<String> TxSupportedOnGUI { get; set; }
        public List<String> UniversalVictim { get; set; }

    }

    /// <summary>
    /// Handles all XML reading from NPT_TechInfo.xml, and saving and loading of the test plan file.
    /// </summary>
    class XMLHandler
    {
        /// <summary>
        /// Both relative paths are appended directly to the application base directory, so they
        /// resolve to a databases folder beside the application folder.
        /// </summary>
        public const string relative_file_path = @"..\databases\NPT_TechInfo.xml";
        public const string relative_internal_file_path = @"..\databases\NPT_TechInfo_Internal.xml";
        /// <summary>
        /// This absolute path is read only when the file exists, and its entries are appended after
        /// the main and internal ones.
        /// </summary>
        public const string custom_file_path = @"C:\Talvavan\QDART\NPTConfig\NPT_TechInfo_Custom.xml";

        /// <summary>
        /// Deserializes the NPT_TechInfo.xml into local objects
        /// </summary>
        public static List<TechInfo> ReadInXML()
        {
            // This stays null until some source deserializes, so the method returns null when no
            // file could be read.
            List<TechInfo> infos = null;
            List<TechInfo> temp_infos = null;

            string binLocation = AppDomain.CurrentDomain.BaseDirectory;
            string fullPath = binLocation + relative_file_path;
            string internalPath = binLocation + relative_internal_file_path;

            // This listing is outside any try, so a missing databases folder throws to the caller.
            string[] allFilesInDatabaseFolder = Directory.GetFiles(binLocation + "..\\databases\\", "*.xml");
            var NR5G_techInfoFilePaths = new List<string>();

            foreach (var singleFilePath in allFilesInDatabaseFolder)
            {
                // The match is made on the full path, not only on the file name.
                if (singleFilePath.Contains("NPT_TechInfo_NR5G"))
                {
                    NR5G_techInfoFilePaths.Add(singleFilePath);
                }
            }


            if (File.Exists(fullPath))
            {
                // A parse failure here leaves infos null, and the later sources then start a fresh
                // list.
                try
                {
                    XmlSerializer s = new XmlSerializer(typeof(List<TechInfo>));
                    using (FileStream reader = File.OpenRead(fullPath))
                    {
                        infos = s.Deserialize(reader) as List<TechInfo>;
                    }
                }
                catch { }
            }

            if (File.Exists(internalPath))
            {
                try
                {
                    XmlSerializer s = new XmlSerializer(typeof(List<TechInfo>));
                    using (FileStream reader = File.OpenRead(internalPath))
                    {
                        temp_infos = s.Deserialize(reader) as List<TechInfo>;
                        // Each later source creates the list itself because an earlier file may
                        // have been absent or unreadable.
                        if (infos == null)
                        {
                            infos = new List<TechInfo>();
                        }
                        // If deserializing yields no list, AddRange throws and the empty catch
                        // drops this file as well.
                        infos.AddRange(temp_infos);
                    }
                }
                catch { }
            }

            if (File.Exists(custom_file_path))
            {
                try
                {
                    XmlSerializer s = new XmlSerializer(typeof(List<TechInfo>));
                    using (FileStream reader = File.OpenRead(custom_file_path))
                    {
                        temp_infos = s.Deserialize(reader) as List<TechInfo>;
                        if (infos == null)
                        {
                            infos = new List<TechInfo>();
                        }
                        infos.AddRange(temp_infos);
                    }
                }
                catch { }
            }

            // NR5G files are appended last, in the order Directory.GetFiles returned them, so
            // their entries follow the custom file's.
            foreach (var singleTechFilePath in NR5G_techInfoFilePaths)
            {
                try
                {
                    XmlSerializer s = new XmlSerializer(typeof(List<TechInfo>));
                    using (FileStream reader = File.OpenRead(singleTechFilePath))
                    {
                        temp_infos = s.Deserialize(reader) as List<TechInfo>;
                        if (infos == null)
                        {
                            infos = new List<TechInfo>();
                        }
                        infos.AddRange(temp_infos);
                    }
                }
                catch { }
            }

            return infos;
        }

        public static void SaveTestPlan(ObservableCollection<TestCase> plan, string filepath)
        {
            // The plan is written whether or not the file already exists, and File.Create
            // truncates an existing file before writing. A failure reaches the caller.
            XmlSerializer s = new XmlSerializer(typeof(ObservableCollection<TestCase>));
            using (FileStream writer = File.Create(filepath))
            {
                s.Serialize(writer, plan);
            }
        }

        public static ObservableCollection<TestCase> LoadTestPlan(string filepath)
        {
            // Null is returned both for a missing file and for one that fails to deserialize, so
            // callers cannot tell these cases apart.
            ObservableCollection<TestCase> load		= null;

            if (File.Exists(filepath))
            {
                try
                {
                    XmlSerializer s = new XmlSerializer(typeof(ObservableCollection<TestCase>));
                    using (FileStream reader = File.OpenRead(filepath))
                    {
                        load = s.Deserialize(reader) as ObservableCollection<TestCase>;
                    }
                }
                catch
                {
                    return null;
                }
            }

            return load;
        }
    }
}
