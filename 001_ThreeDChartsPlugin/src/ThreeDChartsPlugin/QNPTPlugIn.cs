/*
 * Hosts a tab control with a 3D chart page and an IQ capture page, and drives both from batches of
 * test-run messages. A node-start message stores a node name in a static field, and a later record
 * message whose path contains "finalizedatalogging" uses it. That record message reads a list
 * file, takes the last listed .xml suite log and, if it exists, has the chart titled and generated
 * from it. If the log has a matching IQ subfolder, the IQ capture control loads it. UI calls are
 * posted through BeginInvoke when they arrive off the UI thread.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Collections;
using QC.QTMInterface;
using System.Text.RegularExpressions;


namespace ThreeDChartsPlugin
{    
    public partial class QNPTPlugIn : TestResultPlugin
    {
        /// <summary>
        /// Static, so every instance shares one value; it stays empty until a node-start message
        /// with "vs" arrives, and it becomes the chart title when a suite log is charted.
        /// </summary>
        public static string TestNodeName = "";
        /// <summary>
        /// Reused across calls; the getter overwrites its name and both lists each time, so callers
        /// get the same object back.
        /// </summary>
        private ConfigInfo configInfo = new ConfigInfo();
        public QNPTPlugIn()
        {
            InitializeComponent();
        }

        public override string Caption
        {
            get { return "QNPT"; }
        }

        /// <summary>
        /// Only "New" has an effect (it resets the chart UI); every message, known or not, returns
        /// true.
        /// </summary>
        public override bool MenuMessages(string MenuMessage)
        {
            switch (MenuMessage)
            {
                case "New":
                    chart3DPlugin.ResetUI();
                    break;
            }
            return true; 
        }
       
        /// <summary>
        /// Messages are handled in list order; ProcessMessage has its own catch, so this one only
        /// sees failures such as a list item that is not MsgData, which abandons the rest of the
        /// batch.
        /// </summary>
        public override void OnMsg(System.Collections.ArrayList mList)
        {
            try
            {
                foreach (MsgData msg in mList)
                {
                    this.ProcessMessage(msg);
                }
            }
            catch (Exception)
            {
            }
        }

        public override ConfigInfo PlugInConfigInfo
        {
            get
            {
                // The chart fills both lists through ref parameters; they are then stored on the
                // shared configInfo.
                this.configInfo.PlugInName = this.Name;
                ArrayList configNames = new ArrayList();
                ArrayList configValues = new ArrayList();
                chart3DPlugin.GetPlugInConfigInfo(ref configNames, ref configValues);
                this.configInfo.PlugInConfigNames = configNames;
                this.configInfo.PlugInConfigValues = configValues;

                return this.configInfo;
            }
            set
            {
                // The object is stored first, and then its name and value lists are pushed into
                // the chart.
                this.configInfo = value;
                chart3DPlugin.SetPlugInConfigInfo(this.configInfo.PlugInConfigNames,this.configInfo.PlugInConfigValues);                
            }
        }

        public void ProcessMessage(MsgData msgData)
        {
            try
            {
                switch (msgData.msgType)
                {
                    //Sometime, RecordTestResult func can not be enterd at the first time, have to use ErrorCode instead, this message can be 
                    //got, and useful for plug-in to get value assigned to some variate, for example, TestNodeName.
                    case TestMsgType.NODE_START_EXEC_DETAIL:
                        // The "vs" test ignores case, but the prefix check below does not. For
                        // example, "abcdvsNode1" becomes "vsNode1" after dropping four characters,
                        // then "Node1". A string too short for either Substring throws, and the
                        // catch ends handling of this message.
                        if (msgData.ErrorCode.ToLower().Contains("vs"))
                        {                            
                            TestNodeName = msgData.ErrorCode.Substring(4);
                            if (TestNodeName.Substring(0, 2) == "vs")
                            {
                                TestNodeName = TestNodeName.Substring(2);
                            }
                        }

                        break;  
                    case TestMsgType.RECORD_TEST_DETAIL:
                        // Fires on the data-logging finalize step, which is when the suite log is
                        // expected to be complete.
                        if (msgData.TestFullPath.ToLower().Contains("finalizedatalogging"))
                        {
                            string fileList = @"c:\TALVAVAN\QDART\Temp\LogFileList.txt";

                            if (File.Exists(fileList))
                            {
                                // Returns an empty string when no line ends in .xml; File.Exists
                                // is false for that, so nothing is charted.
                                string suiteLogFilePath = GetLastSuiteLogFilePathFromLogFile(fileList);
                                if (File.Exists(suiteLogFilePath))//如果有数据可以处理，产生 3d chart
                                {
                                    // Off the UI thread, the three chart calls are posted in the
                                    // same order the direct branch runs them: title, then folder
                                    // mode off, then generation.
                                    if (this.InvokeRequired)
                                    {
                                        MethodInvoker invoker = new MethodInvoker(() =>
                                            {
                                                this.chart3DPlugin.AutoUpdateChartTitleTextBox(TestNodeName);
                                            });
                                        this.BeginInvoke(invoker);                                        

                                        MethodInvoker invoker2 = new MethodInvoker(() =>
                                            {
                                                this.chart3DPlugin.SetFolderProcessMode(false);
                                            });
                                        this.BeginInvoke(invoker2);

                                        MethodInvoker invoker3 = new MethodInvoker(() =>
                                            {
                                                this.chart3DPlugin.AutoGenerateChart(suiteLogFilePath, null, null, true, true);
                                            });
                                        this.BeginInvoke(invoker3);
                                    }
                                    else
                                    {
                                        chart3DPlugin.AutoUpdateChartTitleTextBox(TestNodeName);
                                        chart3DPlugin.SetFolderProcessMode(false);
                                        chart3DPlugin.AutoGenerateChart(suiteLogFilePath, null, null, true, true);
                                    }

                                    // Keeps the last two underscore-separated parts of the path
                                    // without ".xml". For example, "C:\logs\SN1_Suite_A_B.xml"
                                    // gives "A_B". A path with no underscore makes the index
                                    // negative, and the catch ends processing.
                                    string pureName = suiteLogFilePath.Replace(".xml", "");
                                    string[] suiteLogFilePathSplit = pureName.Split('_');
                                    pureName = suiteLogFilePathSplit[suiteLogFilePathSplit.Length - 2] + "_" + suiteLogFilePathSplit[suiteLogFilePathSplit.Length - 1];

                                    //here for sipSuite and RevertCommonStedtings, load IQ file automatically
                                    if (suiteLogFilePath.Contains(pureName))
                                    {
                                        // The IQ folder sits beside the log, so the example looks
                                        // for "C:\logs\A_B\IQ".
                                        string folder = new FileInfo(suiteLogFilePath).DirectoryName;
                                        pureName = pureName + @"\IQ";

                                        if (Directory.Exists(Path.Combine(folder, pureName)))
                                        {
                                            string iqFolder = Path.Combine(folder, pureName);
                                            // The serial number is the file name up to its first
                                            // underscore, which is "SN1" in the example.
                                            string serialNumber = Path.GetFileName(suiteLogFilePath).Split('_')[0];
                                            // Same marshalling as the chart calls; this load is
                                            // queued after them, so it runs after chart
                                            // generation.
                                            if (this.InvokeRequired)
                                            {
                                                MethodInvoker invoker = new MethodInvoker(() =>
                                                {
                                                    this.iqCaptureControl.LoadIQData(suiteLogFilePath, iqFolder, serialNumber); 
                                                });

                                                this.BeginInvoke(invoker);
                                            }
                                            else
                                                this.iqCaptureControl.LoadIQData(suiteLogFilePath, iqFolder, serialNumber);
                                        }

                                    }

                                }
                            }
                        }
                        break;
                    // These message types are accepted but deliberately do nothing.
                    case TestMsgType.SUITE_START:
                        break;
                    case TestMsgType.SUITE_END:
                        break;
                    case TestMsgType.NODE_SKIP_EXEC:
                        break;
                    case TestMsgType.NODE_SKIP_EXEC_DETIAL:
                        break;
                    case TestMsgType.SCENE_CHANGE_DETAIL:
                        break;
                    case TestMsgType.QTM_CLOSING:
                        break;
                    case TestMsgType.FINALIZE_PLUGIN:
                        break;
                    case TestMsgType.CONTROL_PLUGIN:
                        break;
                    default:
                        break;
                }
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Read the last suitelogfile by the logfile.
        /// </summary>
        /// <param name="logFilePath"></param>
        /// <returns></returns>
        private string GetLastSuiteLogFilePathFromLogFile(string logFilePath)
        {
            // Scans every line and keeps overwriting, so the result is the last line ending in
            // ".xml". The match is case-sensitive, so ".XML" is skipped. An empty file or no match
            // gives an empty string.
            string lastSuiteLogFilePath = string.Empty;
            string[] allSuiteLogFilePath = File.ReadAllLines(logFilePath);
            if (allSuiteLogFilePath.Length > 0)
            {               
                for (int i = 0; i < allSuiteLogFilePath.Length; i++)
                {
                    if (Regex.IsMatch(allSuiteLogFilePath[i], @"\.xml$"))//end with.xml, as it is a suite log file.
                    {
                        lastSuiteLogFilePath = allSuiteLogFilePath[i];
                    }
                }
                return lastSuiteLogFilePath;
            }
            else
                return string.Empty;
        }

    }
}
