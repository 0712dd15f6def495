/*
 * A WPF user control that indexes a folder of CSV files by channel and sequence and plots one set
 * at a time in three charts: one each for the Freq, Time and remaining file of the set. A suite
 * log path, typed in or picked, goes through GetIQFiles to an IQ folder beside the log.
 * GetSeqAndChannelList fills the channels map from that folder's file names, and LoadIQData builds
 * the channel list and picks a first channel and sequence. The CurrentSeq and CurrentChSelection
 * setters share currentSeq, minSeq, maxSeq and currentChSelection. Together they keep the sequence
 * inside the channel's key range and roll over into the neighbouring channel at either end, after
 * which DisplayChart draws the selected set. The charts exist only once their dock panels have
 * loaded, so drawing, resetting or saving needs that to have happened.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Shapes;

namespace IQCaptureControl
{
    /// <summary>
    /// Interaction logic for IQCapture.xaml
    /// </summary>
    public partial class IQCaptureControl : UserControl
    {
        /// <summary>
        /// Assigned in the dock panels' Loaded handlers and null before that; every draw, reset and
        /// save below goes through these three fields.
        /// </summary>
        public ChartControl chartFreq;
        public ChartControl chartTime;
        public ChartControl chartTimeFiltered;

        /// <summary>
        /// Channel keys in the order the channels map enumerates them; CurrentSeq moves to a
        /// neighbouring channel by index in this list.
        /// </summary>
        public ObservableCollection<string> ChList { get; set; }
        private ArrayList Channel = new ArrayList() { 1, 2, 3 };
        private string currentChSelection;

        public string SerialNo { get; set; }
        private string CurrentIQfolderPath;
        public string imageFileSavePath { get; set; }
        /// <summary>
        /// Maps each channel key (fields 4 and 5 of a CSV name joined by '-') to its sequence
        /// numbers, each holding that sequence's file paths; cleared and rebuilt by
        /// GetSeqAndChannelList.
        /// </summary>
        Dictionary<string, Dictionary<int, csvFilesPerSeq>> channels = new Dictionary<string, Dictionary<int, csvFilesPerSeq>>();
        /// <summary>
        /// The selected channel's inner map, replaced each time the CurrentChSelection setter finds
        /// the key.
        /// </summary>
        Dictionary<int, csvFilesPerSeq> filePerRun;
        private int currentSeq;
        /// <summary>
        /// Moving past maxSeq jumps to minSeq of the next channel and moving below minSeq jumps to
        /// maxSeq of the previous one. The channel switch then re-clamps to the new channel's
        /// range. For example, with channel A keys {1,2,3} and B keys {1,2}, Next from A/3 asks for
        /// 4, sets 1 and selects B, which keeps 1.
        /// </summary>
        public int CurrentSeq
        {
            get { 
                    return currentSeq; 
            }
            set {    
                    if (value > maxSeq)
                    {
                        // On the last channel the condition fails and currentSeq keeps its old
                        // value, so Next stops there.
                        int currChIndex = ChList.IndexOf(currentChSelection);
                        if (currChIndex < ChList.Count() - 1)
                        {
                            currentSeq = minSeq;
                            this.CurrentChSelection = ChList[currChIndex + 1];
                        }
                    }
                    else if (value < minSeq)
                    {
                        // On the first channel, or with no channel list, Prev leaves currentSeq
                        // unchanged.
                        int currChIndex = ChList == null ? 0 : ChList.IndexOf(currentChSelection);

                        if (currChIndex != 0)
                        {
                            currentSeq = maxSeq;
                            this.CurrentChSelection = ChList[currChIndex - 1];
                        }
                    }
                    else
                    {
                        currentSeq = value;

                    }
                    // The equality check stops a loop if txtSeq's TextChanged routes the same text
                    // back into this setter.
                    if ((txtSeq.Text != currentSeq.ToString()))
                    {
                        txtSeq.Text = currentSeq.ToString(); //update the display
                    }                
               
                    }
        }



        /// <summary>
        /// Range of the current channel's sequence keys. Only the CurrentChSelection setter takes
        /// it from the keys; LoadIQData sets maxSeq to a count instead.
        /// </summary>
        int maxSeq = 5;
        int minSeq;

        /// <summary>
        /// A value type, so a copy taken out of the inner map must be stored back after editing or
        /// the change is lost.
        /// </summary>
        private struct csvFilesPerSeq
        {
            public int RxChainNo;

            public int seqNo;
            public string fileName_Freq;

            public string fileName_Time;
            public string fileName_TimeFilter;

        }

        
        /// <summary>
        /// Selecting a channel reloads filePerRun and the sequence range, then pulls currentSeq
        /// into that range through CurrentSeq. An unknown key throws inside the try, and the empty
        /// catch leaves currentChSelection changed while the range stays as before.
        /// </summary>
        public string CurrentChSelection
        {
            get
            {
                return currentChSelection;

            }
            set
            {
                try
                {
                    currentChSelection = value;
                    filePerRun = channels[currentChSelection];
                    var key = filePerRun.Keys.Last();
                    // The range is taken from the smallest and largest keys, whatever order the
                    // files were enumerated in.
                    maxSeq = filePerRun.Keys.Max(); //endseq;
                    minSeq = filePerRun.Keys.Min();
                    // Both branches assign a value inside the new range, so the CurrentSeq setter
                    // takes its plain branch and does not roll over again.
                    if (currentSeq > maxSeq)
                    {
                        this.CurrentSeq = maxSeq;
                    }
                    else if (currentSeq < minSeq)
                    {
                        // First() is the first key in enumeration order, which may be larger than
                        // minSeq but is still in range.
                        this.CurrentSeq = filePerRun.Keys.First();
                    }
                    cmbChannel.Text = currentChSelection; //update
                }
                catch
                {
                }
            }
        }
        public IQCaptureControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Sets fields directly instead of the CurrentChSelection property, so minSeq keeps its
        /// earlier value here. An empty folder leaves channels empty, and the First() calls then
        /// throw out of this method.
        /// </summary>
        public void LoadIQData(string suiteLogFilePath,string folderName, string serialNo)
        {
            this.SerialNo = serialNo;
            CurrentIQfolderPath = folderName;
            GetSeqAndChannelList(folderName);
            ChList = new ObservableCollection<string>();
            foreach (var item in channels)
            {
                ChList.Add(item.Key);
            }
            // This is the number of sequences, not the largest key. With keys {3,4} maxSeq becomes
            // 2, and setting CurrentSeq to 3 below would take the roll-over branch.
            maxSeq = channels[channels.Keys.First()].Count;
            this.DataContext = this;
            cmbChannel.ItemsSource = ChList;

            currentChSelection = channels.Keys.First();
            cmbChannel.Text = currentChSelection;
            cmbChannel.SelectedIndex = 0;
            
            // Goes through the setter, which also writes the number into txtSeq. No chart is drawn
            // until DisplayChart runs.
            CurrentSeq = channels[currentChSelection].Keys.First();
            // Starts with only the Freq chart visible.
            Chart1Maximize_Click(null, null);
            IQFolderTextBox.Text = suiteLogFilePath;
        }

        /// <summary>
        /// Every CSV name is split on '_'. For example, "a_Time_b_c_D_Rx1_Seq7_e.csv" gives key
        /// "D-Rx1" and sequence 7, and field 1 decides which of the set's three paths it fills. Any
        /// name whose fields are missing or fail to parse is skipped by the empty catch.
        /// </summary>
        private void GetSeqAndChannelList(string rootFolder)
        {
            DirectoryInfo folder = new DirectoryInfo(rootFolder);
            cmbChannel.ItemsSource = null;
            channels.Clear();
            string fileName;

            string key; //channel description        
            foreach (var item in folder.GetFiles("*.csv"))
            {
                fileName = item.Name;
                string[] nameParts = fileName.Split('_');
                try
                {
                    key = nameParts[4] + "-" + nameParts[5];
                    // Drops the first three characters of field 6, and the rest must parse as a
                    // 16-bit integer. If field 6 is the last one it still carries ".csv" and fails
                    // to parse.
                    int seqNo = Int16.Parse(nameParts[6].Remove(0, 3));
                        if (!channels.ContainsKey(key))
                        {
                            //create new entry
                            channels.Add(key, new Dictionary<int, csvFilesPerSeq>());
                        }

                        // Always true after the add above; the block runs for every file that
                        // reaches it.
                        if (channels.ContainsKey(key))
                        {
                            var currentChannel = channels[key]; //a chain will have multiple seq

                            csvFilesPerSeq perSeq;
                            if (!currentChannel.ContainsKey(seqNo))
                            {
                                perSeq = new csvFilesPerSeq();
                                currentChannel.Add(seqNo, perSeq);
                            }
                            else
                            {
                                perSeq = currentChannel[seqNo];
                            }
                            //record files name according to sequence
                            perSeq.seqNo = seqNo;
                            // Parsed after the channel and sequence entries were added, so a
                            // failure here leaves an entry with no file paths.
                            perSeq.RxChainNo = Int16.Parse(nameParts[5].Remove(0, 2));
                            // Only "Time" and "Freq" are matched exactly; any other field 1 fills
                            // the filtered path. A later file with the same field 1 overwrites an
                            // earlier one.
                            if (nameParts[1] == "Time")
                            {
                                perSeq.fileName_Time = item.FullName;
                                
                            }
                            else if (nameParts[1] == "Freq")
                            {
                                perSeq.fileName_Freq = item.FullName;
                            }
                            else //IQFrequency_Filter?
                            {
                                perSeq.fileName_TimeFilter = item.FullName;
                            }

                            // Stores the edited struct copy back; without this the paths would not
                            // reach the map.
                            currentChannel[seqNo] = perSeq;

                            channels[key] = currentChannel; //double sure
                        }
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Returns the last line ending in ".xml" (case-sensitive), or an empty string when there
        /// is none or the list file is empty.
        /// </summary>
        string GetLastSuiteLogFilePathFromLogFile(string logFileListPath)
        {
            string suiteLogFilePath = string.Empty;
            string[] logfileList = File.ReadAllLines(logFileListPath);

            if (logfileList.Length > 0)
            {
                for (int i = 0; i < logfileList.Length; i++)
                {
                    if (Regex.IsMatch(logfileList[i], @"\.xml$"))
                    {
                        suiteLogFilePath = logfileList[i];
                    }
                }
                return suiteLogFilePath;
            }
            return string.Empty;
        }

        /// <summary>
        /// A given LogFilePath is still only used when the fixed list file exists; without that
        /// file the method does nothing.
        /// </summary>
        private void GetIQFiles(string LogFilePath = null)
        {
            string logFileListPath = "c:\\TALVAVAN\\QDART\\Temp\\LogFileList.txt";

            if (File.Exists(logFileListPath))
            {
                string suiteLogFilePath = LogFilePath ?? GetLastSuiteLogFilePathFromLogFile(logFileListPath);
                if (File.Exists(suiteLogFilePath))
                {
                    //SBI51B52_0913_1638
                    string folderName = suiteLogFilePath.Replace(".xml", "");

                    //SBI51B52_0913_1638 ==> 0913_1638
                    

                    var folderParts = folderName.Split('_');
                    if (folderParts.Length < 2)
                    {
                        return;
                    }
                    // Joins the last two '_' fields of the path without ".xml". For example,
                    // "D:\logs\SBI51B52_0913_1638.xml" gives "0913_1638".
                    folderName = folderParts[folderParts.Length - 2] + "_" + folderParts[folderParts.Length - 1];

                    // Only continues when the derived folder name appears in the log path. It
                    // does unless a ".xml" not at the end sits in the last two '_' fields, as in
                    // "S1_aa.xml_bb.xml"; a ".txt" log such as "S1_aa_bb.txt" also continues.
                    if (suiteLogFilePath.Contains(folderName))
                    {
                        // The IQ folder is looked up next to the log file, as <log
                        // directory>\0913_1638\IQ in the example above.
                        string parentFolder = new FileInfo(suiteLogFilePath).DirectoryName;

                        folderName += "\\IQ";
                        if (Directory.Exists(System.IO.Path.Combine(parentFolder, folderName)))
                        {
                            string IQFloderPath = System.IO.Path.Combine(parentFolder, folderName); //save all IQ charts



                            //SBI51B52_0913_1638
                            string serialNo = System.IO.Path.GetFileName(suiteLogFilePath).Split('_')[0];

                            LoadIQData(suiteLogFilePath,IQFloderPath, serialNo);
                        }

                    }
                }
            }
        }

        /// <summary>
        /// Writes the backing fields directly, bypassing both setters and their range logic. Throws
        /// if the charts have not been created yet.
        /// </summary>
        public void ResetUI()
        {
            currentChSelection = "";
            currentSeq = 0;
            chartFreq.ResetChart();
            chartTime.ResetChart();
            chartTimeFiltered.ResetChart();

            txtSeq.Text = "0";
            txtStatus.Text = "";

        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {

        }
        /// <summary>
        /// Gives the whole height to the Freq row. Auto rows shrink to whatever stays visible in
        /// them once their charts are collapsed; the 0 is ignored for Auto.
        /// </summary>
        private void Chart1Maximize_Click(object sender, RoutedEventArgs e)
        {
            Chart1RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            Chart2RowDefinition.Height = new GridLength(0, GridUnitType.Auto);
            Chart3RowDefinition.Height = new GridLength(0, GridUnitType.Auto);
            chartFreq.Visibility = Visibility.Visible;
            chartTime.Visibility = Visibility.Collapsed;
            chartTimeFiltered.Visibility = Visibility.Collapsed;
            this.InvalidateVisual();
            // Forces layout at once rather than at the next layout pass; SaveCurrentCharts depends
            // on this before each save.
            this.UpdateLayout();
        }
        private void ChartRestore_Click(object sender, RoutedEventArgs e)
        {

            RestoreLayout();
        }

        private void Chart1Minimize_Click(object sender, RoutedEventArgs e)
        {
            MinimizeChart1();

        }


        private void Chart2Maximize_Click(object sender, RoutedEventArgs e)
        {
            Chart2RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            Chart1RowDefinition.Height = new GridLength(0, GridUnitType.Auto);
            Chart3RowDefinition.Height = new GridLength(0, GridUnitType.Auto);
            chartFreq.Visibility = Visibility.Collapsed;
            chartTime.Visibility = Visibility.Visible;
            chartTimeFiltered.Visibility = Visibility.Collapsed;
            this.InvalidateVisual();
            this.UpdateLayout();
        }

        private void Chart2Minimize_Click(object sender, RoutedEventArgs e)
        {
            MinimizeChart2();
        }

        private void Chart3Maximize_Click(object sender, RoutedEventArgs e)
        {
            Chart3RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            Chart1RowDefinition.Height = new GridLength(0, GridUnitType.Auto);
            Chart2RowDefinition.Height = new GridLength(0, GridUnitType.Auto);
            chartFreq.Visibility = Visibility.Collapsed;
            chartTime.Visibility = Visibility.Collapsed;
            chartTimeFiltered.Visibility = Visibility.Visible;
            this.InvalidateVisual();
            this.UpdateLayout();
        }

        private void Chart3Minimize_Click(object sender, RoutedEventArgs e)
        {
            MinimizeChart3();
        }
        
        /// <summary>
        /// The three Minimize methods hide one chart and split the height equally between the other
        /// two.
        /// </summary>
        private void MinimizeChart1()
        {
            Chart1RowDefinition.Height = new GridLength(0, GridUnitType.Auto);
            Chart2RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            Chart3RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            chartFreq.Visibility = Visibility.Collapsed;
            chartTime.Visibility = Visibility.Visible;
            chartTimeFiltered.Visibility = Visibility.Visible;
            this.InvalidateVisual();
            this.UpdateLayout();
        }
        private void MinimizeChart2()
        {
            Chart2RowDefinition.Height = new GridLength(0, GridUnitType.Auto);
            Chart1RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            Chart3RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            chartTime.Visibility = Visibility.Collapsed;
            chartFreq.Visibility = Visibility.Visible;
            chartTimeFiltered.Visibility = Visibility.Visible;
            this.InvalidateVisual();
            this.UpdateLayout();
        }
        private void MinimizeChart3()
        {
            Chart3RowDefinition.Height = new GridLength(0, GridUnitType.Auto);
            Chart1RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            Chart2RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            chartTime.Visibility = Visibility.Visible;
            chartFreq.Visibility = Visibility.Visible;
            chartTimeFiltered.Visibility = Visibility.Collapsed;
            this.InvalidateVisual();
            this.UpdateLayout();
        }
        /// <summary>
        /// Shows all three charts in equal star rows.
        /// </summary>
        private void RestoreLayout()
        {
            Chart1RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            Chart2RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            Chart3RowDefinition.Height = new GridLength(1, GridUnitType.Star);
            chartFreq.Visibility = Visibility.Visible;
            chartTime.Visibility = Visibility.Visible;
            chartTimeFiltered.Visibility = Visibility.Visible;
            this.InvalidateVisual();
            this.UpdateLayout();
        }

        /// <summary>
        /// Loaded can fire again if the panel is re-attached; each time, another chart is added and
        /// the field is replaced with the newest one.
        /// </summary>
        private void dockPanel1_Loaded(object sender, RoutedEventArgs e)//should only once
        {
            chartFreq = new ChartControl();
            dockPanel1.Children.Add(this.chartFreq);
        }

        private void dockPanel2_Loaded(object sender, RoutedEventArgs e)//should only once
        {
            chartTime = new ChartControl();
            dockPanel2.Children.Add(chartTime);
        }

        private void dockPanel3_Loaded(object sender, RoutedEventArgs e)//should only once
        {
            chartTimeFiltered = new ChartControl();
            dockPanel3.Children.Add(chartTimeFiltered);
        }

        /// <summary>
        /// Closing the list without a new choice reapplies the same text, which only re-clamps the
        /// sequence.
        /// </summary>
        private void cmbChannel_DropDownClosed(object sender, EventArgs e)
        {
            this.CurrentChSelection = cmbChannel.Text;
        }

        private void btnPrev_Click(object sender, RoutedEventArgs e)
        {
            // May cross into the previous channel through the setter; the chart is redrawn even
            // when nothing changed.
            CurrentSeq--;
            DisplayChart();
        }

        private void btnNext_Click(object sender, RoutedEventArgs e)
        {
            CurrentSeq++;
            DisplayChart();
        }

        /// <summary>
        /// Text that is empty, non-numeric or outside the Int16 range is ignored. Valid text
        /// updates CurrentSeq but does not redraw.
        /// </summary>
        private void txtSeq_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {
                CurrentSeq = Int16.Parse(txtSeq.Text);
            }
            catch
            {

            }
        }

        /// <summary>
        /// Saves into the loaded IQ folder, and only when it still exists.
        /// </summary>
        private void SaveCurrentCharts_Click(object sender, RoutedEventArgs e)
        {
            if (Directory.Exists(CurrentIQfolderPath))
            {
                SaveCurrentCharts(this.CurrentIQfolderPath);
            }
        }

        private void DisplayChart1_Click(object sender, RoutedEventArgs e)
        {
            DisplayChart();
        }

        /// <summary>
        /// An empty selection, such as after ResetUI, passes the null check and fails on the
        /// lookup. The empty catch ends the method, and any chart not yet drawn stays empty.
        /// </summary>
        private void DisplayChart()
        {
            if (currentChSelection == null)
            {
                return;
            }
            try
            {
                // A missing sequence throws here, before the resets, so the charts keep their
                // previous plots.
                var fileSet = channels[currentChSelection][this.CurrentSeq];
                List<string> fileNames = new List<string>();
                int totalSeriesCount = 1;
                fileNames.Add(fileSet.fileName_Freq);

                txtStatus.Text = fileSet.fileName_Freq;
                this.chartFreq.ResetChart();
                this.chartTime.ResetChart();
                this.chartTimeFiltered.ResetChart();

                totalSeriesCount = CountTotalSeries(fileSet.fileName_Freq);
                // Titles read "<serial>-Freq, <channel>", and likewise for Time and TimeFiltered.
                chartFreq.DrawMultipleSeries(fileNames, SerialNo + "-Freq, " + currentChSelection, totalSeriesCount);

                fileNames.Clear();
                fileNames.Add(fileSet.fileName_Time);
                totalSeriesCount = this.CountTotalSeries(fileSet.fileName_Time);
                chartTime.DrawMultipleSeries(fileNames, SerialNo + "-Time, " + currentChSelection, totalSeriesCount);

                fileNames.Clear();
                fileNames.Add(fileSet.fileName_TimeFilter);
                totalSeriesCount = this.CountTotalSeries(fileSet.fileName_TimeFilter);
                chartTimeFiltered.DrawMultipleSeries(fileNames, SerialNo + "-TimeFiltered, " + currentChSelection, totalSeriesCount);
            }
            catch (Exception)
            {
            }
        }


        private int CountTotalSeries(string CsvfileName)
        {
            if (CsvfileName == null)
            {
                return 0;
            }
            string firstDataLine = "";

            using (StreamReader sr = new StreamReader(CsvfileName))
            {
                int count = 0;
                // Skips the first seven lines. With fewer than eight lines, firstDataLine is null
                // and the Split below throws to the caller.
                sr.ReadLine();
                sr.ReadLine();
                sr.ReadLine();
                sr.ReadLine();
                sr.ReadLine();
                sr.ReadLine();
                sr.ReadLine();
                firstDataLine = sr.ReadLine();
                double number;
                foreach (string item in firstDataLine.Split(','))
                {
                    // Parsing uses the current culture, so the decimal separator must match it.
                    if (double.TryParse(item, out number))
                    {
                        count++;
                    }
                }
                count = count - 1;
                return count;
            }
        }

        /// <summary>
        /// Each chart is maximized, and so laid out alone at full height, before it is saved.
        /// Afterwards the equal three-row layout is restored, whatever layout was shown before.
        /// </summary>
        private void SaveCurrentCharts(string path)
        {
            this.Chart1Maximize_Click(null, null);
            this.chartFreq.SaveChart(path);
            

            this.Chart2Maximize_Click(null, null);

            this.chartTime.SaveChart(path);


            this.Chart3Maximize_Click(null, null);
            this.chartTimeFiltered.SaveChart(path);

            this.RestoreLayout();
        }

        /// <summary>
        /// Only fills the text box; loading waits for LoadIQDataButton_Click.
        /// </summary>
        private void BrowseLogFileButton_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.OpenFileDialog fileDialog = new System.Windows.Forms.OpenFileDialog();
            fileDialog.Filter = "Suite log files (*.xml)|*.xml";
            if (fileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK) //显示对话框
            {
                this.IQFolderTextBox.Text = fileDialog.FileName;
            }
        }

        /// <summary>
        /// Needs the typed path to exist, and GetIQFiles still needs its fixed list file.
        /// </summary>
        private void LoadIQDataButton_Click(object sender, RoutedEventArgs e)
        {
            if (File.Exists(this.IQFolderTextBox.Text))
            {
                GetIQFiles(this.IQFolderTextBox.Text);
            }
        }
    }
}
