/*
 * Implements a WPF window for moving test-case XML files between a local folder and an Android
 * device over adb, and for fetching the result files the device writes back. The constructor fills
 * the local list and wires three BackgroundWorkers, while a background thread fills the device
 * combo box with attached devices or, failing that, with serial-named folders already on the PC.
 * Choosing a device lists its test cases and starts the output-list worker. That worker compares
 * the device's report tree with the PC's per-device folder and fills the shared itemsToCopy list,
 * which the download worker then consumes to pull files and optionally build plots and HTML. The
 * GetFiles and FileListStale flags coordinate the workers, and every handler that needs a device
 * first checks cbDevices.SelectedIndex.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Xml;
using System.Xml.Xsl;

namespace EvlaRix
{
    /// <summary>

    /// Interaction logic for OnDeviceFileManager.xaml

    /// </summary>

    public partial class OnDeviceFileManagerWindow : Window, INotifyPropertyChanged
    {
        #region constants and variables
        /// <summary>
        /// Raised by each bindable property setter below; the constructor sets DataContext to this
        /// window, so bindings listen here.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Test-case XML files in OnDeviceXMLFolder on the PC, shown in listBox1.
        /// </summary>
        ObservableCollection<listBoxitemXML> xmlList;
        /// <summary>
        /// Test-case files listed from the device's test-case folder, shown in listBox2 and rebuilt
        /// on each refresh.
        /// </summary>
        ObservableCollection<listBoxitemXML> xmlList_Ondevice;
        /// <summary>
        /// Combo-box entries: attached devices (IsOffline false) plus offline entries made from
        /// serial-named folders under OnDeviceOutputXMLFolder.
        /// </summary>
        ObservableCollection<cbDevicesitemXML> deviceList;
        public ObservableCollection<cbDevicesitemXML> DeviceList
        {
            get { return deviceList; }
            set { deviceList = value; }
        }
        /// <summary>
        /// Compares device and PC output trees and fills itemsToCopy; when GetFiles is set, its
        /// completion handler starts the download worker.
        /// </summary>
        private BackgroundWorker bworker_UpdateOutputFileList = new BackgroundWorker();
        /// <summary>
        /// Pulls every entry in itemsToCopy and optionally plots and converts each XML; must run
        /// only after the output-list worker has filled the list.
        /// </summary>
        private BackgroundWorker bworker_DownloadMissingOutputFiles = new BackgroundWorker();
        /// <summary>
        /// Plots a List&lt;string&gt; of PC file paths passed as the RunWorkerAsync argument.
        /// </summary>
        private BackgroundWorker bworker_PlotOutputFiles = new BackgroundWorker();
        /// <summary>
        /// Builds the device-side output tree (Items_LA) from a device serial and a device folder.
        /// </summary>
        ItemProvider_LA itemProvider_LA = new ItemProvider_LA();
        ItemProvider_PC itemProvider_PC = new ItemProvider_PC();
        /// <summary>
        /// Top-level device output entries; the comparison in UpdateOutputFileLists casts each of
        /// them to Folder_Item.
        /// </summary>
        public ObservableCollection<Item> Items_LA;
        /// <summary>
        /// Top-level entries of the PC output folder for the selected device, compared by Name with
        /// Items_LA.
        /// </summary>
        public ObservableCollection<Item> Items_PC;
        /// <summary>
        /// XSL stylesheet that ConvertXMLToHTML applies to each downloaded XML when
        /// GenerateHTMLChecked is set.
        /// </summary>
        string StyleSheet = "C:\\Program Files (x86)\\Talvavan\\QDART\\Databases\\HTML_QDART_Combined_2020.xsl";
        /// <summary>
        /// Set by the download-all button; tells the output-list worker's completion handler to
        /// chain into the download worker, and cleared after the download or on error.
        /// </summary>
        bool GetFiles;
        /// <summary>
        /// Gates UpdateOutputFileLists: when false, the worker returns at once without touching the
        /// device. Deletes, downloads and device changes set it true again.
        /// </summary>
        bool FileListStale = true;
        /// <summary>
        /// Shared between the two workers: written by UpdateOutputFileLists, read and then cleared
        /// by DownloadMissingFiles.
        /// </summary>
        List<ItemToCopy> itemsToCopy = new List<ItemToCopy>();


        /// <summary>
        /// Local folder holding the test-case XML files; created by the constructor when missing.
        /// </summary>
        public string OnDeviceXMLFolder = "C:\\Talvavan\\QDART\\OnDeviceNPTTestCaseFiles";
        /// <summary>
        /// Root of the per-device output folders on the PC; each subfolder name is taken as a
        /// device serial.
        /// </summary>
        public string OnDeviceOutputXMLFolder = "C:\\Talvavan\\QDART\\Logs\\On-DeviceNPT";
        public string AndroidNPTTestCaseFolder = "//sdcard/nptfiles/";
        /// <summary>
        /// The phone's test-case folder, listed by GetFileList.
        /// </summary>
        internal const string DeviceTestCaseFolder = "/sdcard/NPT/testcases/";

        bool isBusy;
        /// <summary>
        /// Bound busy flag; the output-list worker sets it while reading files from the device.
        /// </summary>
        public bool IsBusy
        {
            get { return isBusy; }
            // The same notify-on-set pattern is used by every bindable property below.
            set { isBusy = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("IsBusy")); }
        }

        bool generatePlotsChecked;
        public bool GeneratePlotsChecked
        {
            get { return generatePlotsChecked; }
            set { generatePlotsChecked = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("GeneratePlotsChecked")); }
        }

        bool downloadDebugFilesChecked;
        public bool DownloadDebugFilesChecked
        {
            get { return downloadDebugFilesChecked; }
            set { downloadDebugFilesChecked = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("DownloadDebugFilesChecked")); }
        }

        bool generateHTMLChecked;
        public bool GenerateHTMLChecked
        {
            get { return generateHTMLChecked; }
            set { generateHTMLChecked = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("GenerateHTMLChecked")); }
        }

        string isBusyContent;
        public string IsBusyContent
        {
            get { return isBusyContent; }
            set { isBusyContent = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("IsBusyContent")); }
        }

        string pCOutputFolderPath;
        public string PCOutputFolderPath
        {
            get { return pCOutputFolderPath; }
            set { pCOutputFolderPath = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("PCOutputFolderPath")); }
        }

        string statusLabelContent;
        public string StatusLabelContent
        {
            get { return statusLabelContent; }
            set { statusLabelContent = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("StatusLabelContent")); }
        }


        bool bnDownLoadOutputIsEnabled;
        public bool BnDownLoadOutputIsEnabled
        {
            get { return bnDownLoadOutputIsEnabled; }
            set { bnDownLoadOutputIsEnabled = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("BnDownLoadOutputIsEnabled")); }
        }

        bool bnRefreshOutputPCIsEnabled;
        public bool BnRefreshOutputPCIsEnabled
        {
            get { return bnRefreshOutputPCIsEnabled; }
            set { bnRefreshOutputPCIsEnabled = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("BnRefreshOutputPCIsEnabled")); }
        }

        bool bnRefreshOutputDeviceIsEnabled;
        public bool BnRefreshOutputDeviceIsEnabled
        {
            get { return bnRefreshOutputDeviceIsEnabled; }
            set { bnRefreshOutputDeviceIsEnabled = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("BnRefreshOutputDeviceIsEnabled")); }
        }


        /// <summary>
        /// Accumulates all log text; LogMessage appends to it and never clears it.
        /// </summary>
        string logWindowContent;
        public string LogWindowContent
        {
            get { return logWindowContent; }
            set { logWindowContent = value; if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("LogWindowContent")); }
        }
        /// <summary>
        /// adb wrapper used for listing, pushing, pulling and deleting device files; its Callback
        /// feeds LogMessage.
        /// </summary>
        ADBHelper.ADBClass adb;

        #endregion
        /// <summary>
        /// Builds the window, loads the local test-case list and wires the workers; device
        /// discovery runs on a separate thread.
        /// </summary>
        public OnDeviceFileManagerWindow()
        {
            InitializeComponent();
            // Binding to this window is what makes the bindable properties above reach the
            // controls.
            this.DataContext = this;

            adb = new ADBHelper.ADBClass();
            // Both the adb wrapper and the GNSS control send their messages into the same log
            // text.
            adb.Callback += new ADBHelper.ADBClass.CallbackEventHandler(LogMessage);
            gnssControl.Callback += new GNSSPostProcess.CallbackEventHandler(LogMessage);
            // A failure to load the NPT library is ignored, so the window still opens without it.
            try
            {
                gnssControl.LoadNPTDll();
            }
            catch (Exception)
            {
            }

            // With no adb the device controls are disabled and the constructor returns, which also
            // skips wiring the three workers below.
            if (!adb.IsADBInstalled())
            {
                LogMessage("\nadb not found \nPlease Install adb and make sure it is added to system Path");
                grid1.IsEnabled = false;
                grid2.IsEnabled = false;
                cbDevices.IsEnabled = false;
                return;
            }
            else
            {
                xmlList = new ObservableCollection<listBoxitemXML>();
                xmlList_Ondevice = new ObservableCollection<listBoxitemXML>();
                // On first run the folder is created and the list stays empty.
                if (Directory.Exists(OnDeviceXMLFolder))
                {
                    string[] filePaths = Directory.GetFiles(OnDeviceXMLFolder, "*.xml", SearchOption.TopDirectoryOnly);
                    foreach (string path in filePaths)
                    {
                        xmlList.Add(new listBoxitemXML(path, false));
                    }
                }
                else
                {
                    Directory.CreateDirectory(OnDeviceXMLFolder);
                }
                // Extended selection allows multi-select, which the push, delete and edit handlers
                // iterate.
                listBox1.SelectionMode = SelectionMode.Extended;
                listBox2.SelectionMode = SelectionMode.Extended;
                listBox1.ItemsSource = xmlList;
                listBox2.ItemsSource = xmlList_Ondevice;

                GenerateHTMLChecked = true;
                GeneratePlotsChecked = true;
                DownloadDebugFilesChecked = false;

                Items_LA = new ObservableCollection<Item>();
                tree_deviceFiles.ItemsSource = Items_LA;

                Items_PC = new ObservableCollection<Item>();
                tree_PCFiles.ItemsSource = Items_PC;


                DeviceList = new ObservableCollection<cbDevicesitemXML>();
                cbDevices.ItemsSource = DeviceList;

                // Device discovery runs on a background thread, but its body is marshalled back to
                // the UI thread by Dispatcher.Invoke.
                Thread thread = new Thread(PopulateDeviceXMLList) { IsBackground = true };
                thread.Start();
            }

            // On-Device file List - Background worker
            bworker_UpdateOutputFileList.WorkerReportsProgress = true;
            // All three workers share one ProgressChanged handler, which drives the single
            // progress bar.
            bworker_UpdateOutputFileList.ProgressChanged += ProgressChanged;
            bworker_UpdateOutputFileList.DoWork += UpdateOutputFileLists;
            bworker_UpdateOutputFileList.RunWorkerCompleted += bworker_UpdateOutputFileList_RunWorkerCompleted;

            // Download and plot Files
            bworker_DownloadMissingOutputFiles.WorkerReportsProgress = true;
            bworker_DownloadMissingOutputFiles.ProgressChanged += ProgressChanged;
            bworker_DownloadMissingOutputFiles.DoWork += DownloadMissingFiles;
            bworker_DownloadMissingOutputFiles.RunWorkerCompleted += bworker_DownloadMissingOutputFiles_RunWorkerCompleted;

            // Plot Files
            bworker_PlotOutputFiles.WorkerReportsProgress = true;
            bworker_PlotOutputFiles.ProgressChanged += ProgressChanged;
            bworker_PlotOutputFiles.DoWork += PlotFiles;
            bworker_PlotOutputFiles.RunWorkerCompleted += bworker_PlotOutputFiles_RunWorkerCompleted;
        }
        /// <summary>
        /// Tries up to three times to find attached devices; on the first pass that finds any it
        /// lists them and stops. Passes that find none list offline entries from the output folders
        /// instead.
        /// </summary>
        private void PopulateDeviceXMLList()
        {
            // The whole retry loop, its Thread.Sleep included, runs on the UI thread because
            // DeviceList is bound to the combo box.
            this.Dispatcher.Invoke(new Action(() =>
            {
                // Example: with no device attached, each of the three passes rebuilds the offline
                // list and then waits 500 ms, about 1.5 s in all.
                for (int i = 0; i < 3; i++)
                {
                    string[] deviceList = adb.GetDeviceList();
                    // Cleared on each pass, so offline entries from an earlier pass are rebuilt
                    // rather than duplicated.
                    DeviceList.Clear();
                    if (deviceList.Count() > 0)
                    {
                        foreach (string device in deviceList)
                        {
                            DeviceList.Add(new cbDevicesitemXML(device, adb.GetProductModel(device).Trim(), false));
                        }
                        // Returning here skips the offline-folder entries, so only live devices
                        // are listed once any are found.
                        return;
                    }

                    // Each subfolder name is treated as a device serial; a folder whose name
                    // matches an existing Sno is skipped.
                    if (Directory.Exists(OnDeviceOutputXMLFolder))
                    {
                        string[] folders = Directory.GetDirectories(OnDeviceOutputXMLFolder);
                        foreach (string folder in folders)
                        {
                            bool sernoPresent = false;
                            foreach (cbDevicesitemXML item in DeviceList)
                            {
                                if (item.Sno == new DirectoryInfo(folder).Name)
                                {
                                    sernoPresent = true;
                                    break;
                                }
                            }
                            if (!sernoPresent)
                                DeviceList.Add(new cbDevicesitemXML(new DirectoryInfo(folder).Name, "", true));

                        }
                    }
                    else
                    {
                        Directory.CreateDirectory(OnDeviceOutputXMLFolder);
                    }
                    // Pause before the next attempt to list devices.
                    Thread.Sleep(500);
                }
            }));
        }

        #region Device Content
        /// <summary>
        /// Pushes each selected local test case to the selected device, then re-lists the device's
        /// test cases.
        /// </summary>
        private void bnPush_Click(object sender, RoutedEventArgs e)
        {
            bool NoDevicesSelected = false;

            // Reads the combo box through the dispatcher, the same pattern the worker methods use
            // off the UI thread.
            this.Dispatcher.Invoke(new Action(() =>
            {
                if (cbDevices.SelectedIndex == -1)
                    NoDevicesSelected = true;
            }));

            if (NoDevicesSelected)
            {
                IsBusyContent = "No Device Selected";
                return;
            }

            // Offline entries come from PC folders only, so there is no device to push to.
            if (((cbDevicesitemXML)cbDevices.SelectionBoxItem).IsOffline)
            {
                LogMessage("Device Offline, file cannot be uploaded");
                return;
            }

            foreach (var item in listBox1.SelectedItems)
            {
                // The target name is built from FileName with ".xml" appended, inside the device
                // test-case folder.
                adb.pushFile(((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno, ((listBoxitemXML)item).FilePath, "//sdcard/NPT/testcases/" + ((listBoxitemXML)item).FileName + ".xml");            
            }
            // Re-reads the device folder so listBox2 shows the newly pushed files.
            refreshDeviceFileList();

        }
        #endregion

        /// <summary>
        /// Rebuilds the device list each time the combo box opens: live devices first, then an
        /// offline entry for each output folder whose name matches no live serial.
        /// </summary>
        private void comboBox1_DropDownOpened(object sender, EventArgs e)
        {
            string[] deviceList = adb.GetDeviceList();
            DeviceList.Clear();
            if (deviceList.Count() > 0)
            {
                foreach (string device in deviceList)
                {
                    DeviceList.Add(new cbDevicesitemXML(device, adb.GetProductModel(device).Trim(), false));
                }
            }

            // With no output folder, only live devices are listed.
            if (!Directory.Exists(OnDeviceOutputXMLFolder))
                return;

            // Example: with device ABC attached and folders ABC and XYZ on the PC, the list holds
            // ABC (online) and XYZ (offline).
            string[] folders = Directory.GetDirectories(OnDeviceOutputXMLFolder);
            foreach (string folder in folders)
            {
                bool sernoPresent = false;
                foreach (cbDevicesitemXML item in DeviceList)
                {
                    if (item.Sno == new DirectoryInfo(folder).Name)
                    {
                        sernoPresent = true;
                    }
                }
                if (!sernoPresent)
                    DeviceList.Add(new cbDevicesitemXML(new DirectoryInfo(folder).Name, "", true));

            }
        }     


        /// <summary>
        /// On a new device choice, lists its test cases, marks the output lists stale, starts the
        /// output-list worker and points the output path at that device's folder.
        /// </summary>
        private void cbDevices_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                string devSNO = ((cbDevicesitemXML)cbDevices.SelectedItem).Sno;
                // This local shadows the property; the property is assigned from it below through
                // this.
                string PCOutputFolderPath = "C:\\Talvavan\\QDART\\Logs\\On-DeviceNPT\\" + devSNO;
                // An empty Sno skips all work for the selection.
                if (devSNO != "")
                {
                    string[] XMLList = adb.GetFileList(devSNO, DeviceTestCaseFolder);
                    xmlList_Ondevice.Clear();
                    foreach (string item in XMLList)
                    {
                        xmlList_Ondevice.Add(new listBoxitemXML(item, true));
                    }
                    // Runs the same GetFileList again through refreshDeviceFileList and refills
                    // listBox2.
                    refreshDeviceFileList();
                    FileListStale = true;
                    // The worker reads FileListStale, so it is set just before the worker is
                    // started.
                    bworker_UpdateOutputFileList.RunWorkerAsync();
                    this.PCOutputFolderPath = PCOutputFolderPath;
                    // A failure to update the GNSS control's output path is ignored.
                    try
                    {
                        gnssControl.UpdateOutputFolderPath(PCOutputFolderPath);
                    }
                    catch { }

                }
            }
            catch (Exception)
            { }

        }

        private void bnRefresh_Click(object sender, RoutedEventArgs e)
        {
            refreshDeviceFileList();
        }

        /// <summary>
        /// Replaces listBox2's contents with the current file list of the selected device's
        /// test-case folder; any exception is swallowed and the list is left as it was.
        /// </summary>
        private void refreshDeviceFileList()
        {
            try
            {
                bool NoDevicesSelected = false;
                this.Dispatcher.Invoke(new Action(() =>
                {
                    if (cbDevices.SelectedIndex == -1)
                        NoDevicesSelected = true;
                }));

                if (NoDevicesSelected)
                {
                    IsBusyContent = "No Device Selected";
                    return;
                }

                // Reads the selected item through SelectionBoxItem; an empty Sno leaves the list
                // untouched.
                if (((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno != "")
                {
                    string[] XMLList_Ondevice;
                    XMLList_Ondevice = adb.GetFileList(((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno, DeviceTestCaseFolder);
                    xmlList_Ondevice.Clear();
                    foreach (string item in XMLList_Ondevice)
                    {
                        xmlList_Ondevice.Add(new listBoxitemXML(item, true));
                    }
                }

            }
            catch (Exception)
            { }
        }

        /// <summary>
        /// Appends to LogWindowContent without a separator, so callers include their own newlines.
        /// </summary>
        private void LogMessage(string message)
        {
            LogWindowContent += message;
        }
               
        /// <summary>
        /// Deletes the selected test cases from the device after confirmation, then re-lists the
        /// device folder.
        /// </summary>
        private void MenuItemDelete_Click(object sender, RoutedEventArgs e)
        {
            if (listBox2.SelectedIndex == -1)
                return;

            bool NoDevicesSelected = false;
            this.Dispatcher.Invoke(new Action(() =>
            {
                if (cbDevices.SelectedIndex == -1)
                    NoDevicesSelected = true;
            }));

            if (NoDevicesSelected)
            {
                IsBusyContent = "No Device Selected";
                return;
            }

            // Any answer other than No proceeds; the dialog offers only Yes and No.
            MessageBoxResult result = MessageBox.Show("Are you sure you want to delete the selected Test Cases from Device ?", "Question", MessageBoxButton.YesNo, MessageBoxImage.Exclamation);

            if (result == MessageBoxResult.No)
            {return;
            }

            foreach (var item in listBox2.SelectedItems)
            {
                listBoxitemXML xmlItem = (listBoxitemXML)item;
                // The device entry's FilePath is appended to the test-case folder to form the
                // remote path.
                adb.deleteFile(((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno, "/sdcard/NPT/testcases/" + xmlItem.FilePath);
            }
            refreshDeviceFileList();
        }

        private void tabControl1_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            var selectedTab = tabItemGNSS.IsSelected;
        }
        #region Npt Report Content

        /// <summary>
        /// Starts the two-step download: list and compare, then, because GetFiles is set, the
        /// completion handler starts the download worker.
        /// </summary>
        private void bnDownloadAllFiles_Click(object sender, RoutedEventArgs e)
        {
            GetFiles = true;
            bworker_UpdateOutputFileList.RunWorkerAsync();
        }

        /// <summary>
        /// Runs on a worker thread: reads the device and PC output trees, refills both tree views,
        /// and records in itemsToCopy each device file with no same-named file in the matching PC
        /// folder.
        /// </summary>
        private void UpdateOutputFileLists(object Sender, DoWorkEventArgs e)
        {
            // When the lists are not stale, the worker finishes at once and its completion handler
            // still runs, so a pending GetFiles download starts with the existing itemsToCopy.
            if (!FileListStale)
            {
                return;
            }

            // Controls are read only through the dispatcher, because this method runs off the UI
            // thread.
            bool NoDevicesSelected = false;
            this.Dispatcher.Invoke(new Action(() =>
            {
                if (cbDevices.SelectedIndex == -1)
                    NoDevicesSelected = true;
            }));

            if (NoDevicesSelected)
            {
                IsBusyContent = "No Device Selected";
                return;
            }

            // The serial and offline flag are copied out in separate dispatcher calls before any
            // device access.
            string sno = "";
            this.Dispatcher.Invoke(new Action(() =>
            {
                sno = ((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno;
            }));

            bool offline = false;
            this.Dispatcher.Invoke(new Action(() =>
            {
                offline = ((cbDevicesitemXML)cbDevices.SelectionBoxItem).IsOffline;
            }));
            // An offline device has no files to read; clearing the stale flag lets a later run
            // skip straight to completion.
            if (offline)
            {
                FileListStale = false;
                return;
            }

            // Buttons stay disabled until the completion handler re-enables them.
            IsBusy = true;
            BnDownLoadOutputIsEnabled = false;
            BnRefreshOutputDeviceIsEnabled = false;
            BnRefreshOutputPCIsEnabled = false;
            IsBusyContent = "Please Wait..Reading Files from Device";
            statusLabelContent = "";
            // Resets the progress bar to 0 for this run.
            bworker_UpdateOutputFileList.ReportProgress(0);

            // Tree collections are bound to the UI, so they are changed only inside dispatcher
            // calls; the device read itself runs on this thread.
            this.Dispatcher.Invoke(new Action(() =>
            {
                Items_LA.Clear();
            }));
            // Device report folder listed recursively by the item provider into folders and files.
            ObservableCollection<Item> temp = itemProvider_LA.GetItems(sno, "/sdcard/npt/report/");
            this.Dispatcher.Invoke(new Action(() =>
            {
                foreach (var item in temp)
                {
                    Items_LA.Add(item);
                }
            }));

            //Read Output files on PC
            string folderPath_PC = "C:\\Talvavan\\QDART\\Logs\\On-DeviceNPT\\" + sno;
            // PC-side tree for the same serial, read from the device's folder under the output
            // root.
            this.Dispatcher.Invoke(new Action(() =>
            {
                Items_PC.Clear();
            }));
            temp = itemProvider_PC.GetItems(folderPath_PC);
            this.Dispatcher.Invoke(new Action(() =>
            {
                foreach (var item in temp)
                {
                    Items_PC.Add(item);
                }
            }));

            // Counts queued files for the status text; it equals the number of entries added to
            // itemsToCopy.
            int newFilesCount = 0;

            //Compare the 2 and list the missing files

            itemsToCopy.Clear();
            //Get a list of missing files
            foreach (var item in Items_LA)
            {
                // Each top-level device entry is cast to Folder_Item; if one is not, the cast
                // throws and the error reaches the completion handler through e.Error.
                bool folderPresentOnPC = false;
                // Get directory for each folder on Device
                foreach (var pcItem in Items_PC)
                {
                    // Get the folder matching with each folder on PC

                    if (pcItem.Name == item.Name)
                    {
                        folderPresentOnPC = true;
                        // get its contents
                        if (((Folder_Item)item).Items != null && ((Folder_Item)item).Items.Count > 0)
                        {
                            //get contents of the directory and see which files are missing
                            foreach (var subitem in ((Folder_Item)item).Items)
                            {
                                // Lists the PC folder's file names again for each device file and
                                // compares by exact name.
                                var Files_ExisitingOnPC = from file in Directory.GetFiles(pcItem.Path) select Path.GetFileName(file);
                                bool fileExistAlready = Files_ExisitingOnPC.ToArray().Contains(subitem.Name);

                                if (!fileExistAlready)
                                {
                                    // .log files are queued only when DownloadDebugFilesChecked is
                                    // set; every other file is queued when missing.
                                    if (!subitem.Name.Trim().EndsWith(".log") || DownloadDebugFilesChecked)
                                    {
                                        // Destination mirrors the device layout: PC device folder,
                                        // then device folder name, then file name.
                                        itemsToCopy.Add(new ItemToCopy(subitem.Path, folderPath_PC + "\\" + item.Name + "\\" + subitem.Name));
                                        newFilesCount++;
                                    }
                                        
                                }
                            }
                        }
                        // Folder names are matched once; the first PC folder with the same name
                        // ends the search.
                        break;
                    }
                }

                // A folder absent from the PC has all its files queued, subject to the same .log
                // rule.
                if (!folderPresentOnPC)
                {
                    //Read the folder listing from device
                    adb.GetFileList(sno, item.Path);

                    //add files in that directory
                    if (((Folder_Item)item).Items != null && ((Folder_Item)item).Items.Count > 0)
                    {
                        // An error while queuing this folder is logged and the scan moves to the
                        // next folder.
                        try
                        {
                            foreach (var subitem in ((Folder_Item)item).Items)
                            {
                                if (!subitem.Name.Trim().EndsWith(".log") || DownloadDebugFilesChecked)
                                {
                                    itemsToCopy.Add(new ItemToCopy(subitem.Path, folderPath_PC + "\\" + item.Name + "\\" + subitem.Name));
                                    newFilesCount++;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            LogWindowContent += "ERROR " + ex.Message;
                        }

                    }
                }

            }
            // Example: a device folder with a.xml and b.log whose PC copy holds only a.xml queues
            // nothing unless debug files are wanted, giving "No new files found on device".
            if (newFilesCount > 0)
            {
                StatusLabelContent = newFilesCount + " new output files on device";
            }
            else
            {
                StatusLabelContent = "No new files found on device";
            }

            // Marks the lists current so that repeat runs do nothing until something sets
            // FileListStale again.
            IsBusy = false;
            FileListStale = false;
        }

        /// <summary>
        /// Runs on a worker thread: pulls each queued file, and for XML files optionally builds
        /// plots and an HTML report beside the local copy; it then clears the queue and marks the
        /// lists stale.
        /// </summary>
        private void DownloadMissingFiles(object Sender, DoWorkEventArgs e)
        {
            string sno = "";
            bool NoDevicesSelected = false;
            this.Dispatcher.Invoke(new Action(() =>
            {
                if (cbDevices.SelectedIndex == -1)
                    NoDevicesSelected = true;
            }));

            // With no device selected the worker ends quietly and the completion handler still
            // runs.
            if (NoDevicesSelected)
            {
                return;
            }

            this.Dispatcher.Invoke(new Action(() =>
            {
                sno = ((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno;
            }));

            // Disables the three buttons for the whole download; the completion handler turns them
            // back on.
            this.BnDownLoadOutputIsEnabled = false;
            this.BnRefreshOutputDeviceIsEnabled = false;
            this.BnRefreshOutputPCIsEnabled = false;
            this.statusLabelContent = "Please wait, downloading files from Device";

            // Built here but not used afterwards; each queued entry already carries its full
            // destination path.
            string folderPath_PC = "C:\\Talvavan\\QDART\\Logs\\On-DeviceNPT\\" + sno + "\\";
            bworker_DownloadMissingOutputFiles.ReportProgress(0);
            int count = 0;
            bool isAutoFolderOpenState;
            // The plotter's auto-open-folder setting is saved here and restored after the loop,
            // since plotting switches it off for each file.
            _3DPlotter.GetAutoFolderOpenState(out isAutoFolderOpenState);

            //Download these files
            foreach (var item in itemsToCopy)
            {
                count++;
                StatusLabelContent = "Please Wait, Downloading File #" + count;
                // Creates the device subfolder on the PC the first time a file is pulled into it.
                if (!Directory.Exists(Path.GetDirectoryName(item.destinationPath)))
                    Directory.CreateDirectory(Path.GetDirectoryName(item.destinationPath));
                // Repeats the .log filter, so a queue built while debug files were checked skips
                // .log files if the box was cleared since.
                if (!item.destinationPath.Trim().EndsWith(".log") || DownloadDebugFilesChecked)
                {
                    adb.pullFile(sno, item.sourcePath, item.destinationPath);
                    // Only XML results feed the plot and HTML steps; other files are just pulled.
                    if (item.destinationPath.Trim().EndsWith(".xml"))
                    {
                        if (GeneratePlotsChecked)
                        {
                            // Switches off folder auto-open and on-screen plotting before each
                            // chart is generated.
                            _3DPlotter.AutoFolderOpenState(false);
                            _3DPlotter.PlotOnUI(false);
                            StatusLabelContent = "Please Wait, Generating Plots for File #" + count;
                            _3DPlotter.AutoGenerateChart(item.destinationPath, null, null, true, true);
                        }
                        if (GenerateHTMLChecked)
                        {
                            StatusLabelContent = "Please Wait, Creating HTML for File #" + count;
                            // Example: ...\run1\result.xml is transformed and written as
                            // ...\run1\result.html, replacing any existing file.
                            string html = ConvertXMLToHTML(item.destinationPath, this.StyleSheet);

                            // ChangeExtension replaces only the last extension of the path.
                            string OutputHTMLFile = Path.ChangeExtension(item.destinationPath, ".html");
                            File.WriteAllText(OutputHTMLFile, html);
                        }
                    }
                }
                // Example: after file 3 of 4 this reports 3 * 100 / 4 = 75; an empty queue never
                // enters the loop, so there is no division by zero.
                bworker_DownloadMissingOutputFiles.ReportProgress(count * 100 / itemsToCopy.Count);
            }
            // The count is of queued entries, including any .log entries skipped above.
            if (itemsToCopy.Count > 0)
                StatusLabelContent = itemsToCopy.Count + " files copied. Transfer Complete";
            else
                StatusLabelContent = "Files up to date. Nothing to Copy";
            _3DPlotter.ResetUI();
            // Restores the auto-open setting saved before the loop.
            _3DPlotter.AutoFolderOpenState(isAutoFolderOpenState);
            // Emptying the queue and marking the lists stale forces the next output-list run to
            // compare afresh.
            itemsToCopy.Clear();
            FileListStale = true;
            bworker_DownloadMissingOutputFiles.ReportProgress(100);
        }

        /// <summary>
        /// Shared progress handler; BackgroundWorker raises it on the UI thread, so the progress
        /// bar is set directly.
        /// </summary>
        private void ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            this.progressBar1.Value = e.ProgressPercentage;
        }

        /// <summary>
        /// Re-enables the buttons and, when the run was a download-all and had no error, chains
        /// into the download worker.
        /// </summary>
        private void bworker_UpdateOutputFileList_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            this.BnDownLoadOutputIsEnabled = true;
            this.BnRefreshOutputDeviceIsEnabled = true;
            this.BnRefreshOutputPCIsEnabled = true;
            this.IsBusy = false;

            // An error cancels the pending download so a later refresh does not trigger one.
            if (e.Error != null)
            {
                LogMessage("\nERROR " + e.Error.Message);
                GetFiles = false;
                return;
            }

            // Starting the download here guarantees itemsToCopy is complete before it is read.
            if (GetFiles)
            {
                bworker_DownloadMissingOutputFiles.RunWorkerAsync();
            }
        }

        /// <summary>
        /// Ends the download-all sequence and reloads the PC tree so the newly pulled files show.
        /// </summary>
        private void bworker_DownloadMissingOutputFiles_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Cleared first so later list refreshes do not start another download.
            GetFiles = false;
            this.BnDownLoadOutputIsEnabled = true;
            this.BnRefreshOutputDeviceIsEnabled = true;
            this.BnRefreshOutputPCIsEnabled = true;

            bool NoDevicesSelected = false;
            this.Dispatcher.Invoke(new Action(() =>
            {
                if (cbDevices.SelectedIndex == -1)
                    NoDevicesSelected = true;
            }));

            if (NoDevicesSelected)
                return;

            // Same PC folder as the one the download wrote into, with a trailing separator.
            string folderPath_PC = "C:\\Talvavan\\QDART\\Logs\\On-DeviceNPT\\" + ((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno + "\\";
            RefreshOutputFiles_PC(folderPath_PC);
        }
        #endregion

        /// <summary>
        /// Deletes the selected PC file, or every top-level file of the selected PC folder, after
        /// confirmation, then reloads the PC tree.
        /// </summary>
        private void OutputTreeView_PC_MenuItemDelete_Click(object sender, RoutedEventArgs e)
        {
            if (tree_PCFiles.SelectedItem == null)
                return;

            // IsAssignableFrom is true when the selected object's type is Folder_Item or a type
            // Folder_Item derives from.
            if (tree_PCFiles.SelectedItem.GetType().IsAssignableFrom(typeof(Folder_Item)))
            {
                try
                {
                    MessageBoxResult result = MessageBox.Show("Are you sure you want to delete all files in the folder ?", "Question", MessageBoxButton.YesNo, MessageBoxImage.Exclamation);
                    if (result == MessageBoxResult.No)
                        return;

                    Folder_Item folder = (Folder_Item)tree_PCFiles.SelectedItem;
                    // Only files directly in the folder are deleted; subfolders and the folder
                    // itself remain.
                    string[] filePaths = Directory.GetFiles(folder.Path, "*.*", SearchOption.TopDirectoryOnly);
                    // An empty folder shows this notice, then still reaches the status and log
                    // messages below.
                    if (filePaths.Count() == 0)
                    {
                        MessageBox.Show("No more files to delete in the directory. Please delete the directory through windows explorer if necessary");
                    }
                    foreach (string path in filePaths)
                    {
                        try
                        {
                            File.Delete(path);
                        }
                        catch (Exception ex)
                        {
                            this.LogMessage(ex.Message);
                        }
                    }
                    // Written to the field, so the change is not announced through
                    // PropertyChanged.
                    this.statusLabelContent = "Selected files have been Deleted";
                    LogMessage("*********************");
                    LogMessage(Environment.NewLine);
                    LogMessage("MESSAGE: All files in the directory have been deleted. If needed, please delete the directory itself manually ***");
                    LogMessage(Environment.NewLine);
                    LogMessage("*********************");
                    // Deleting on the PC makes more device files missing locally, so the next
                    // output-list run must recompare.
                    FileListStale = true;

                }
                catch (Exception ex)
                { LogMessage(ex.Message); }
            }
            else
            {
                try
                {
                    MessageBoxResult result = MessageBox.Show("Are you sure you want to delete the file ?", "Question", MessageBoxButton.YesNo, MessageBoxImage.Exclamation);
                    if (result == MessageBoxResult.No)
                        return;

                    Item fileToDelete = (Item)tree_PCFiles.SelectedItem;

                    // One file at a time; a failure is logged and the PC tree is still reloaded
                    // below.
                    File.Delete(fileToDelete.Path);
                    FileListStale = true;
                }
                catch (Exception ex)
                { LogMessage(ex.Message); }
            }
            // The reload needs the selected serial; with no selection the tree keeps the deleted
            // entries.
            bool NoDevicesSelected = false;
            this.Dispatcher.Invoke(new Action(() =>
            {
                if (cbDevices.SelectedIndex == -1)
                    NoDevicesSelected = true;
            }));

            if (NoDevicesSelected)
                return;

            string folderPath_PC = "C:\\Talvavan\\QDART\\Logs\\On-DeviceNPT\\" + ((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno + "\\";
            RefreshOutputFiles_PC(folderPath_PC);
        }

        /// <summary>
        /// Rebuilds the PC output tree from disk; must run on the UI thread because Items_PC is
        /// bound.
        /// </summary>
        private void RefreshOutputFiles_PC(string folderPath_PC)
        {
            Items_PC.Clear();
            foreach (var item in itemProvider_PC.GetItems(folderPath_PC))
            {
                Items_PC.Add(item);
            }
        }

        /// <summary>
        /// Reloads listBox1 with the top-level XML files of the given folder.
        /// </summary>
        private void refreshTestPlanFiles_PC(string folderPath_PC)
        {
            xmlList.Clear();
            string[] filePaths = System.IO.Directory.GetFiles(folderPath_PC, "*.xml", System.IO.SearchOption.TopDirectoryOnly);
            foreach (string path in filePaths)
            {
                xmlList.Add(new listBoxitemXML(path, false));
            }
        }

        /// <summary>
        /// Right-click on the PC tree: focuses the TreeViewItem under the pointer so the
        /// context-menu handlers see it as SelectedItem.
        /// </summary>
        private void tree_PCFiles_PreviewMouseRightButtonDown(object sender, MouseButtonEventArgs e)
        {
            // The original source is usually a text or border element inside the item, hence the
            // upward search.
            var treeViewItem = VisualTreeUpwardSearch(e.OriginalSource as DependencyObject) as TreeViewItem;

            if (treeViewItem != null)
            {
                treeViewItem.Focus();
                // Marks the event handled so it does not keep routing after the item is focused.
                e.Handled = true;
            }
        }

        /// <summary>
        /// Walks visual parents until a TreeViewItem is found; returns null when the pointer was
        /// not over any item.
        /// </summary>
        private TreeViewItem VisualTreeUpwardSearch(DependencyObject source)
        {
            while (source != null && !(source is TreeViewItem))
                source = VisualTreeHelper.GetParent(source);

            return source as TreeViewItem;
        }

        /// <summary>
        /// Forces a fresh device/PC comparison without starting a download, because GetFiles is
        /// left as it is.
        /// </summary>
        private void bnRefresh_OutputFileList_Click(object sender, RoutedEventArgs e)
        {
            this.statusLabelContent = "";
            FileListStale = true;
            bworker_UpdateOutputFileList.RunWorkerAsync();
        }

        /// <summary>
        /// Reloads only the PC output tree for the selected device without contacting the device.
        /// </summary>
        private void bnRefreshPCOutputFiles_Click(object sender, RoutedEventArgs e)
        {
            bool NoDevicesSelected = false;
            this.Dispatcher.Invoke(new Action(() =>
            {
                if (cbDevices.SelectedIndex == -1)
                    NoDevicesSelected = true;
            }));

            if (NoDevicesSelected)
                return;

            string folderPath_PC = "C:\\Talvavan\\QDART\\Logs\\On-DeviceNPT\\" + ((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno + "\\";
            RefreshOutputFiles_PC(folderPath_PC);
        }

        /// <summary>
        /// Opens the current device's PC output folder in the shell, creating it first if needed;
        /// errors go to the log.
        /// </summary>
        private void Button_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (!Directory.Exists(PCOutputFolderPath))
                    Directory.CreateDirectory(PCOutputFolderPath);
                // PCOutputFolderPath is set on device selection; before that it is null and the
                // exception is logged.
                Process.Start(PCOutputFolderPath);
            }
            catch (Exception ex)
            {
                LogWindowContent += "Exception " + ex.Message;
            }
        }

        /// <summary>
        /// Applies the XSL file to the XML file at inputXml and returns the resulting text.
        /// </summary>
        public string ConvertXMLToHTML(string inputXml, string xsl)
        {
            XslCompiledTransform processedTemplate = new XslCompiledTransform();
            // The stylesheet is loaded and compiled on every call.
            processedTemplate.Load(xsl);
            var stringWriter = new StringWriter();
            // DTDs are ignored and no resolver is set, so the input XML loads no external
            // resources.
            XmlReaderSettings readerSettings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null };
            using (XmlReader reader = XmlReader.Create(inputXml, readerSettings))
            {
                processedTemplate.Transform(reader, null, stringWriter);
            }
            return stringWriter.ToString();
        }

        /// <summary>
        /// Plots the selected PC file in the background; folders and paths without "xml" in them
        /// are ignored.
        /// </summary>
        private void OutputTreeView_PC_MenuItemPlot_Click(object sender, RoutedEventArgs e)
        {
            List<string> filesToPlot = new List<string>();


            //single file
            if (tree_PCFiles.SelectedItem == null)
                return;

            if (tree_PCFiles.SelectedItem.GetType().IsAssignableFrom(typeof(Folder_Item)))
            {
                return;
            }
            else
            {
                // A substring test, so any path containing "xml" anywhere qualifies.
                if (((File_Item)tree_PCFiles.SelectedItem).Path.Contains("xml"))
                {
                    filesToPlot.Add(((File_Item)tree_PCFiles.SelectedItem).Path);
                    bworker_PlotOutputFiles.RunWorkerAsync(filesToPlot);
                }
            }
        }

        /// <summary>
        /// Runs on a worker thread; generates a chart for each path in the argument list with the
        /// same plotter settings as the download loop.
        /// </summary>
        private void PlotFiles(object Sender, DoWorkEventArgs e)
        {
            this.BnDownLoadOutputIsEnabled = false;
            this.BnRefreshOutputDeviceIsEnabled = false;
            this.BnRefreshOutputPCIsEnabled = false;
            bool isAutoFolderOpenState;
            // Saved so the loop can switch auto-open off and the setting is restored once all
            // files are done.
            _3DPlotter.GetAutoFolderOpenState(out isAutoFolderOpenState);

            // The argument must be a List<string>; the cast throws otherwise and the error reaches
            // the completion handler.
            int totalItems = ((List<string>)e.Argument).Count();

            for (int i = 0; i < totalItems; i++)
            {
                _3DPlotter.AutoFolderOpenState(false);
                // Progress is reported before each file: with one file it reports 0, then 100
                // after the loop.
                bworker_PlotOutputFiles.ReportProgress(i * 100 / totalItems);
                _3DPlotter.PlotOnUI(false);
                this.StatusLabelContent = "Please wait, Generating Plots ";
                _3DPlotter.AutoGenerateChart(((List<string>)e.Argument)[i], null, null, true, true);
            }
            // Resets the plotter and puts back the saved auto-open setting.
            _3DPlotter.ResetUI();
            _3DPlotter.AutoFolderOpenState(isAutoFolderOpenState);
            bworker_PlotOutputFiles.ReportProgress(100);
        }
        /// <summary>
        /// Reports completion and re-enables the buttons; it does not inspect e.Error.
        /// </summary>
        private void bworker_PlotOutputFiles_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            this.StatusLabelContent = "Plots have been generated. ";
            this.BnDownLoadOutputIsEnabled = true;
            this.BnRefreshOutputDeviceIsEnabled = true;
            this.BnRefreshOutputPCIsEnabled = true;
        }

        /// <summary>
        /// Deletes the selected device output folder or file through adb after confirmation, then
        /// reruns the comparison against the PC.
        /// </summary>
        private void OutputTreeView_Device_MenuItemDelete_Click(object sender, RoutedEventArgs e)
        {
            bool NoDevicesSelected = false;
            this.Dispatcher.Invoke(new Action(() =>
            {
                if (cbDevices.SelectedIndex == -1)
                    NoDevicesSelected = true;
            }));

            if (NoDevicesSelected)
                return;

            if (tree_deviceFiles.SelectedItem == null)
                return;

            string sno = ((cbDevicesitemXML)cbDevices.SelectionBoxItem).Sno;
            // Same type test as the PC tree: a Folder_Item selection removes the whole device
            // folder.
            if (tree_deviceFiles.SelectedItem.GetType().IsAssignableFrom(typeof(Folder_Item)))
            {
                MessageBoxResult result = MessageBox.Show("Are you sure you want to delete the selected output directory from device ?", "Question", MessageBoxButton.YesNo, MessageBoxImage.Exclamation);
                if (result == MessageBoxResult.No)
                    return;
                try
                {
                    Folder_Item folder = (Folder_Item)tree_deviceFiles.SelectedItem;
                    // Deletes the device folder at the Path of the selected tree entry.
                    adb.deleteFolder(sno, folder.Path);
                    FileListStale = true;
                    this.statusLabelContent = "";
                    // The list is marked stale first so the worker really re-reads both trees.
                    bworker_UpdateOutputFileList.RunWorkerAsync();
                }
                catch (Exception ex)
                {
                    LogMessage(ex.Message);
                }

            }
            else
            {
                MessageBoxResult result = MessageBox.Show("Are you sure you want to delete the selected output file from device ?", "Question", MessageBoxButton.YesNo, MessageBoxImage.Exclamation);
                if (result == MessageBoxResult.No)
                    return;
                try
                {
                    Item file = (Item)tree_deviceFiles.SelectedItem;
                    // Deletes the single device file at the selected entry's Path.
                    adb.deleteFile(sno, file.Path);
                    FileListStale = true;
                    this.statusLabelContent = "";
                    bworker_UpdateOutputFileList.RunWorkerAsync();
                }
                catch (Exception ex)
                {
                    LogMessage(ex.Message);
                }
            }
        }

        /// <summary>
        /// Opens each selected local test case in Notepad, one process per file.
        /// </summary>
        private void MenuItemEdit_PCTestCase_Click(object sender, RoutedEventArgs e)
        {
            if (listBox1.SelectedIndex == -1)
                return;
            try
            {
                foreach (var item in listBox1.SelectedItems)
                {
                    // The using block only releases the process handle; it does not wait for
                    // Notepad to exit.
                    using (Process p = Process.Start(new ProcessStartInfo { FileName = "notepad.exe", CreateNoWindow = true, Arguments = ((listBoxitemXML)item).FilePath }))
                    {
                    }
                }
            }
            catch (Exception)
            {
                MessageBox.Show("Unable to open selected file using Notepad", "");
            }
        }

        /// <summary>
        /// Deletes the selected local test-case files after confirmation and reloads listBox1 from
        /// OnDeviceXMLFolder.
        /// </summary>
        private void MenuItemDelete_PCTestCase_Click(object sender, RoutedEventArgs e)
        {
            if (listBox1.SelectedIndex == -1)
                return;
            MessageBoxResult result = MessageBox.Show("Are you sure you want to delete the selected Test Cases ?", "Question", MessageBoxButton.YesNo, MessageBoxImage.Exclamation);
            if (result == MessageBoxResult.No)
                return;
            try
            {
                foreach (var item in listBox1.SelectedItems)
                {
                    System.IO.File.Delete(((listBoxitemXML)item).FilePath);
                }
                // Runs after the loop; if a delete throws, the list is not reloaded and the
                // message shows the error.
                refreshTestPlanFiles_PC(OnDeviceXMLFolder);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Unable to delete the selected file " + ex.Message, "");
            }
        }

        /// <summary>
        /// Reloads listBox1 from disk.
        /// </summary>
        private void bnRefreshPCFiles_Click(object sender, RoutedEventArgs e)
        {
            refreshTestPlanFiles_PC(OnDeviceXMLFolder);
        }

        /// <summary>
        /// Same right-click focusing as the PC tree, applied to the device tree.
        /// </summary>
        private void tree_deviceFiles_PreviewMouseRightButtonDown(object sender, MouseButtonEventArgs e)
        {
            var treeViewItem = VisualTreeUpwardSearch(e.OriginalSource as DependencyObject) as TreeViewItem;

            if (treeViewItem != null)
            {
                treeViewItem.Focus();
                e.Handled = true;
            }
        }

        /// <summary>
        /// Opens the selected PC folder, or the folder containing the selected file, in the shell.
        /// </summary>
        private void OutputTreeView_PC_MenuItemOpenFolder_Click(object sender, RoutedEventArgs e)
        {
            if (tree_PCFiles.SelectedItem == null)
                return;

            // A folder opens itself; a file opens its parent directory.
            if (tree_PCFiles.SelectedItem.GetType().IsAssignableFrom(typeof(Folder_Item)))
            {
                try
                {
                    Folder_Item folder = (Folder_Item)tree_PCFiles.SelectedItem;
                    if (Directory.Exists(folder.Path))
                        Process.Start(folder.Path);
                }
                catch (Exception ex)
                { LogMessage(ex.Message); }
            }
            else
            {
                try
                {
                    Item file = (Item)tree_PCFiles.SelectedItem;
                    // Nothing opens when the directory no longer exists on disk.
                    if (Directory.Exists(Path.GetDirectoryName(file.Path)))
                        Process.Start(Path.GetDirectoryName(file.Path));
                }
                catch (Exception ex)
                { LogMessage(ex.Message); }
            }
        }
    }
}
