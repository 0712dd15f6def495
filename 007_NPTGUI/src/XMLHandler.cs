/*
 * Builds a list of TechInfo records from XML files in a databases folder and shows a message box
 * for each error instead of throwing. ReadInXML first finds one main file, checking a relative
 * location and then an absolute fallback. From that same folder it collects extra files whose
 * paths contain the NR5G marker. It then deserializes the main file and appends each extra file's
 * records to that list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Xml.Serialization;
using System.Windows.Forms.DataVisualization.Charting;
using System.Drawing.Printing;
using System.Data.SqlClient;
using HIVECOMKERNELLib;


namespace NPTGUI
{
    class XMLHandler
    {
        /// <summary>
        /// File.Exists resolves this relative path against the working directory, while the folder
        /// scan adds it to the application base directory, so the two can point to different
        /// folders.
        /// </summary>
        public const string file_path1 = @"..\Databases\NPT_TechInfo.xml";
        /// <summary>
        /// Used only when the relative file does not exist.
        /// </summary>
        public const string file_path2 = @"C:\Program Files (x86)\Qualcomm\QDART\Databases\NPT_TechInfo.xml";
        public const string databasepath1 = @"..\Databases\";
        public const string databasepath2 = @"C:\Program Files (x86)\Qualcomm\QDART\Databases\";

        /// <summary>
        /// Returns null when the main file is missing or unreadable and no extra file can be read.
        /// </summary>
        public static List<TechInfo> ReadInXML()
        {
            List<TechInfo> mc_result = null;
            List<TechInfo> mc_result5G = null;
            string currentPath = AppDomain.CurrentDomain.BaseDirectory;
            string strfilePath1 = file_path1;
            string strfilePath2 = file_path2;
            string[] files;
            List<string> xmlFiles = new List<string>();
            if (File.Exists(strfilePath1))
            {
                try
                {
                    // Contains tests the full path, so a folder name holding the marker also
                    // matches, and the main file is never picked up again.
                    files = Directory.GetFiles(currentPath + databasepath1, "*.xml");
                    foreach (string file in files)
                    {
                        if (file.Contains("NPT_TechInfo_NR5G"))
                        {
                            xmlFiles.Add(file);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A failed scan only drops the extra files; the main file is still read below.
                    MessageBox.Show("Error : " + ex.Message);
                }
                try
                {
                    XmlSerializer mc_xs = new XmlSerializer(typeof(List<TechInfo>));
                    using (var fsc = File.OpenRead(strfilePath1))
                    {
                        // The cast gives null if the XML root does not match the list type.
                        mc_result = mc_xs.Deserialize(fsc) as List<TechInfo>;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Error, Could not read XML input file : " + ex.Message);
                }
            }
            else if (File.Exists(strfilePath2))
            {
                try
                {
                    files = Directory.GetFiles(databasepath2, "*.xml");
                    foreach (string file in files)
                    {
                        if (file.Contains("NPT_TechInfo_NR5G"))
                        {
                            xmlFiles.Add(file);
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Error : " + ex.Message);
                }
                try
                {
                    XmlSerializer mc_xs = new XmlSerializer(typeof(List<TechInfo>));
                    using (var fsc = File.OpenRead(strfilePath2))
                    {
                        mc_result = mc_xs.Deserialize(fsc) as List<TechInfo>;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Error, Could not read XML input file : " + ex.Message);
                }
            }
            else
            {
                // Neither file exists, so xmlFiles stays empty and the method returns null.
                MessageBox.Show("Error, XML File NPT_TechInfo.xml not found");
            }

            // Records are appended in the order that GetFiles returned the files.
            foreach (string file in xmlFiles)
            {
                try
                {
                    XmlSerializer mc_xs = new XmlSerializer(typeof(List<TechInfo>));
                    using (var fsc = File.OpenRead(file))
                    {
                        mc_result5G = mc_xs.Deserialize(fsc) as List<TechInfo>;
                        // Extra files still produce a list when the main file could not be read.
                        if (mc_result == null)
                        {
                            mc_result = new List<TechInfo>();
                        }
                        mc_result.AddRange(mc_result5G);
                    }
                }
                catch { }
            }

            return mc_result;
        }
    }
}
