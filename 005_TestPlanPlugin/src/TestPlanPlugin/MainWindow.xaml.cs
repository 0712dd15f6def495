/*
 * Builds a WPF user control for putting together test plans. The constructor makes the control its
 * own DataContext and fills option lists from TreeOptions and from fixed string lists. If a
 * network share shows up in the `net use` listing and drive S: is ready, it also calls
 * CheckDLLUpdates. Most members are bindable collections or strings that create themselves empty
 * on first read and raise PropertyChanged when replaced. CurrentCases holds the plan's cases; its
 * CollectionChanged handler re-runs IdentifyDuplicateCases unless a plan load or filter
 * suppression is active. Button handlers delete checked visible cases, save CurrentCases to XML
 * and load a file back through the CurrentCases setter, and every status message passes through
 * PluginStatus, which stamps it with the time.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;
using System.Diagnostics;


namespace TestPlanPlugin
{
    public partial class TestPlanPlugin : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// A public field rather than a property, so assigning it raises no PropertyChanged and
        /// bindings will not see the change.
        /// </summary>
        public string OnDeviceXMLFolder = @"C:\Talvavan\QDART\OnDeviceNPTTestCaseFiles";

        /// <summary>
        /// PopulateElements appends these six statuses to PlanStatusValues in this order, so the
        /// dropdown lists them in the same order.
        /// </summary>
        private readonly string[] DEFAULT_TESTPLAN_STATUS_VALUES = { "Draft", "Protected", "Created", "ExecutionCreated", "UnderExecution", "Completed" };  // In the RHS dropdown box

        /// <summary>
        /// Plain public fields that start empty; like OnDeviceXMLFolder, they raise no change
        /// notification when assigned.
        /// </summary>
        public string Spurtoolpath = "";
        public string RFCPath = "";

        /// <summary>
        /// The order matters: components must exist before PopulateElements sets SelectedIndex on
        /// named combo boxes, and DataContext is set first so those assignments reach live
        /// bindings.
        /// </summary>
        public TestPlanPlugin()
        {

            // The style is looked up before InitializeComponent, so the resource keyed by
            // typeof(UserControl) comes from the host's application resources; a host without one
            // (the Windows Forms wrapper) leaves the default style.
            Style = (Style)TryFindResource(typeof(UserControl));
            InitializeComponent();

            // Bindings created by InitializeComponent re-resolve against this control once
            // DataContext is set, so later property assignments such as those in PopulateElements
            // raise PropertyChanged into working bindings.
            DataContext = this;//Databounding is flow -down in XAML

            // Hidden, not Collapsed, so these tabs keep their layout space while they cannot be
            // seen.
            tabItem3.Visibility = Visibility.Hidden;
            tabItem4.Visibility = Visibility.Hidden;

            // Each PluginStatus assignment replaces the previous message, so only the last one of
            // a run stays visible; PopulateElements overwrites this one straight away.
            PluginStatus = "Components initialized";


            PopulateElements();




            // DoesUNCPathExist runs `net use` and waits for it to exit, so control construction
            // blocks until that process ends. The drive check below runs only when the share's
            // root appears in that listing.
            if (DoesUNCPathExist(@"\\fileserver.example\toolshare\SUITE_SERVER\Set Up Files\DLL Updates\SubSysNPT\Latest\"))
            {
                DriveInfo[] myDriveInfo = DriveInfo.GetDrives();
                foreach (DriveInfo drive in myDriveInfo)
                {
                    // The drive name is compared in both letter cases, so a root reported as "s:\"
                    // or "S:\" counts the same.
                    if (drive.Name == @"s:\" || drive.Name == @"S:\")
                    {
                        // A mapped drive that is listed but not connected reports IsReady false
                        // and is skipped.
                        if (drive.IsReady == true)
                        {
                            CheckDLLUpdates();
                        }
                    }
                }

            }
            // This line runs after the update check, so the label ends hidden on every path
            // through the block above.
            labelTestPlanDLLUpdate.Visibility = Visibility.Hidden;

            BatchCaseAttributeEdit = true;

            SetCurrentUserFilter();

            itemsControlSCELL2Band.Visibility = Visibility.Hidden;
            itemsControlSCELL3Band.Visibility = Visibility.Hidden;
            labelSCELL2Band.Visibility = Visibility.Hidden;

            // This is the last status set during construction, so it is what the user sees once
            // the control is shown.
            PluginStatus = "Initialization Complete";


        }


        /// <summary>
        /// Reports whether the root of a UNC path appears in the output of `net use`. Example: for
        /// "\\srv\share\a\b\", Path.GetPathRoot gives "\\srv\share", and any output line containing
        /// that text returns true. A null or empty path, or one without a root, returns false
        /// without starting a process.
        /// </summary>
        public bool DoesUNCPathExist(string path)
        {
            if (string.IsNullOrEmpty(path)) return false;
            var pathRoot = Path.GetPathRoot(path);
            if (string.IsNullOrEmpty(pathRoot)) return false;
            // Output is redirected and ReadToEnd reads until the process closes its stream, so the
            // call waits for `net use` to finish. UseShellExecute must be false for redirection to
            // work.
            var pInfo = new ProcessStartInfo("net", "use") { UseShellExecute = false, CreateNoWindow = true, RedirectStandardOutput = true };
            string output;
            using (Process p = Process.Start(pInfo)) { output = p.StandardOutput.ReadToEnd(); }
            // This is a substring test on each output line, so a listed share whose name starts
            // with the root text, such as "\\srv\share2" for root "\\srv\share", also counts as a
            // match.
            foreach (string line in output.Split('\n')) { if (line.Contains(pathRoot)) { return true; } }
            return false;
        }

        #region Collections and Properties

        /// <summary>
        /// Fills the control's selection sources and picks the first entry of each combo box. It
        /// runs once from the constructor, after InitializeComponent.
        /// </summary>
        private void PopulateElements()
        {
            PluginStatus = "Getting Project Stubs";


            PluginStatus = "Getting Unplanned Test Cases";
            // Runs before the three TreeOptions getters that follow, which fill the unplanned
            // aggressor case lists and the CA band list.
            TreeOptions.initializeOptionsFromXML();
            UnplannedAgg2Cases = TreeOptions.getAgg2Cases();
            UnplannedAgg3Cases = TreeOptions.getAgg3Cases();
            CABands = TreeOptions.getCABands();
            // Replacing the collection through the private setter raises PropertyChanged, so a box
            // bound to it refreshes before SelectedIndex is set on the next line.
            TestCaseTypeSelectionContents = new ObservableCollection<String>() { "Self Desense Test", "Rx Only Scans", "Agg Vs Vic Scans", "LTE-CA Test", "MultiTechCA" };

            // Index 0 selects the first listed entry. A box whose items are still empty at this
            // point stays unselected.
            TestCaseTypeSelectcomboBox.SelectedIndex = 0;
            PluginStatus = "Initializing Selection Boxes";
            InitializeSelectionBoxes();
            // These indexes are set after InitializeSelectionBoxes has run, so they refer to
            // whatever that call left in each box.
            AggCountcomboBox.SelectedIndex = 0;
            DeviceTypeComboBox.SelectedIndex = 0;
            DevicePowerTypeComboBox.SelectedIndex = 0;
            AveragingTypeComboBox.SelectedIndex = 0;

            checkBoxFTMAPIType.IsChecked = true;

            // The DLCA and ULCA lists are replaced whole, so each setter raises one notification;
            // index 0 picks "2DLCA" and "NONE" if the boxes list these collections.
            DLCASelectionContents = new ObservableCollection<string>() { "2DLCA", "3DLCA", "4DLCA", "5DLCA", "6DLCA" };
            DLCASelectcomboBox.SelectedIndex = 0;

            ULCASelectionContents = new ObservableCollection<string>() { "NONE", "2ULCA", "3ULCA" };
            ULCASelectcomboBox.SelectedIndex = 0;

            // populate buttons
            PluginStatus = "Populating Status";
            // Add appends to the existing lazily created collection without clearing it, so
            // running this loop a second time would list each status twice.
            foreach (string value in DEFAULT_TESTPLAN_STATUS_VALUES)
            {
                PlanStatusValues.Add(value);
            }

            PluginStatus = "Populating Elements Complete";
        }


        /// <summary>
        /// Unlike the lazily created collections below, these three have no null check, so they
        /// return null until PopulateElements assigns them; their setters are private.
        /// </summary>
        public ObservableCollection<string> DLCASelectionContents
        {
            get { return dlcaSelectionContents; }
            private set { dlcaSelectionContents = value; OnPropertyChanged("DLCASelectionContents"); }
        }

        public ObservableCollection<string> ULCASelectionContents
        {
            get { return ulcaSelectionContents; }
            private set { ulcaSelectionContents = value; OnPropertyChanged("ULCASelectionContents"); }
        }
        public ObservableCollection<string> TestCaseTypeSelectionContents
        {
            get { return testCaseTypeSelectionContents; }
            private set { testCaseTypeSelectionContents = value; OnPropertyChanged("TestCaseTypeSelectionContents"); }
        }

        /// <summary>
        /// Pattern shared by the collection and plan properties below: the getter creates an empty
        /// instance on first read without raising PropertyChanged, and the setter raises
        /// PropertyChanged only when the reference changes. Assigning null is accepted, and the
        /// next read then creates a fresh empty instance silently.
        /// </summary>
        public ObservableCollection<string> PlanStatusValues
        {
            get
            {
                if (planStatusValues == null)
                {
                    planStatusValues = new ObservableCollection<string>();
                }
                return planStatusValues;
            }

            // The reference comparison means that putting back the same collection raises nothing;
            // bindings pick up changes in its contents through its own CollectionChanged.
            set
            {
                if (planStatusValues != value)
                {
                    planStatusValues = value;
                    OnPropertyChanged("PlanStatusValues");
                }
            }
        }

        public ObservableCollection<ProjectStub> ProjectStubs
        {
            get
            {
                if (projectStubs == null)
                {
                    projectStubs = new ObservableCollection<ProjectStub>();
                }
                return projectStubs;
            }
            set
            {
                if (projectStubs != value)
                {
                    projectStubs = value;
                    OnPropertyChanged("ProjectStubs");
                }
            }
        }

        public ObservableCollection<TestCase> UnplannedCases
        {
            get
            {
                if (unplannedCases == null)
                {
                    unplannedCases = new ObservableCollection<TestCase>();
                }
                return unplannedCases;
            }
            set
            {
                if (unplannedCases != value)
                {
                    unplannedCases = value;
                    OnPropertyChanged("UnplannedCases");
                }
            }
        }

        public ObservableCollection<AggOnlyTestCase> UnplannedAgg2Cases
        {
            get
            {
                if (unplannedAgg2Cases == null)
                {
                    unplannedAgg2Cases = new ObservableCollection<AggOnlyTestCase>();
                }
                return unplannedAgg2Cases;
            }
            set
            {
                if (unplannedAgg2Cases != value)
                {
                    unplannedAgg2Cases = value;
                    OnPropertyChanged("UnplannedAgg2Cases");
                }
            }
        }

        public ObservableCollection<AggOnlyTestCase> UnplannedAgg3Cases
        {
            get
            {
                if (unplannedAgg3Cases == null)
                {
                    unplannedAgg3Cases = new ObservableCollection<AggOnlyTestCase>();
                }
                return unplannedAgg3Cases;
            }
            set
            {
                if (unplannedAgg3Cases != value)
                {
                    unplannedAgg3Cases = value;
                    OnPropertyChanged("UnplannedAgg3Cases");
                }
            }
        }

        public ObservableCollection<string> CABands
        {
            get
            {
                if (caBands == null)
                {
                    caBands = new ObservableCollection<string>();
                }
                return caBands;
            }
            set
            {
                if (caBands != value)
                {
                    caBands = value;
                    OnPropertyChanged("CABands");
                }
            }
        }

        public TestPlan CurrentPlan
        {
            get
            {
                if (currentPlan == null)
                {
                    currentPlan = new TestPlan();
                }
                return currentPlan;
            }
            set
            {
                if (currentPlan != value)
                {
                    currentPlan = value;
                    OnPropertyChanged("CurrentPlan");
                }
            }
        }

        public TestPlan LoadedPlan
        {
            get
            {
                if (loadedPlan == null)
                {
                    loadedPlan = new TestPlan();
                }
                return loadedPlan;
            }
            set
            {
                if (loadedPlan != value)
                {
                    loadedPlan = value;
                    OnPropertyChanged("LoadedPlan");
                }
            }
        }


        /// <summary>
        /// Cases in CurrentPlan
        /// </summary>
        public ObservableCollection<TestCase> CurrentCases
        {
            // The CollectionChanged handler is attached when the getter creates the collection
            // itself and when a collection is assigned through the setter.
            get
            {
                // Attaching the handler here means a CurrentCases created lazily on first read
                // (for example by a delete, save or check-all handler) still runs
                // IdentifyDuplicateCases on later adds and removes.
                if (currentCases == null)
                {
                    currentCases = new ObservableCollection<TestCase>();
                    currentCases.CollectionChanged += currentCases_CollectionChanged;

                }
                return currentCases;
            }
            set
            {
                if (currentCases != value)
                {
                    // The null branch detaches the handler from the old collection and raises no
                    // PropertyChanged. currentCases cannot be null here, because this branch only
                    // runs when the values differ. The next read creates a new, subscribed, empty
                    // collection.
                    if (value == null)
                    {
                        currentCases.CollectionChanged -= currentCases_CollectionChanged;
                        currentCases = value;
                    }
                    else
                    {
                        // A collection assigned here, such as one returned by LoadTestPlan,
                        // replaces the old one and gets the handler too; the old collection
                        // keeps its subscription.
                        currentCases = value;
                        currentCases.CollectionChanged += currentCases_CollectionChanged;
                        OnPropertyChanged("CurrentCases");
                    }
                }
            }
        }
        /// <summary>
        /// Runs for every add, remove, move, replace or reset on CurrentCases while it is
        /// subscribed. It keeps per-item PropertyChanged subscriptions in step with membership and
        /// then rechecks duplicates.
        /// </summary>
        void currentCases_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // While either flag is set, changes are ignored completely: items added then are never
            // subscribed, items removed then keep their subscription, and no duplicate check or
            // notification happens.
            if (!PlanLoadInProgress && !DoNotApplyFilters)
            {
                // ObservableCollection.Clear raises Reset with OldItems null, so items removed by
                // Clear keep their subscription. Each item must implement INotifyPropertyChanged,
                // or the cast in the foreach throws.
                if (e.OldItems != null)
                {
                    foreach (INotifyPropertyChanged item in e.OldItems)
                        item.PropertyChanged -= singleCase_PropertyChanged;
                }
                if (e.NewItems != null)
                {
                    foreach (INotifyPropertyChanged item in e.NewItems)
                        item.PropertyChanged += singleCase_PropertyChanged;

                }

                // Runs once per change, so deleting n cases one at a time runs the duplicate check
                // n times.
                IdentifyDuplicateCases();
                OnPropertyChanged("CurrentCases");
            }
        }
        /// <summary>
        /// Per-case property changes arrive here and currently trigger nothing, so editing a case's
        /// fields does not rerun the duplicate check.
        /// </summary>
        private void singleCase_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {


        }


        public ObservableCollection<TestCase> LoadedCases
        {
            get
            {
                if (loadedCases == null)
                {
                    loadedCases = new ObservableCollection<TestCase>();
                }
                return loadedCases;
            }
            set
            {
                if (loadedCases != value)
                {
                    loadedCases = value;
                    OnPropertyChanged("LoadedCases");
                }
            }
        }
        /// <summary>
        /// Every read returns the stored text including its timestamp prefix, so reading
        /// PluginStatus and assigning it back adds a second prefix.
        /// </summary>
        public String PluginStatus
        {
            get
            {
                if (pluginStatus == null)
                {
                    pluginStatus = "";
                }
                return pluginStatus;
            }
            set
            {
                // "T" is the current culture's long time pattern. Example under en-US: "Deleted 2
                // Test Cases." is stored as "2:05:09 PM: Deleted 2 Test Cases.". A null value
                // concatenates as empty, leaving just the time and ": ".
                pluginStatus = DateTime.Now.ToString("T") + ": " + value;
                OnPropertyChanged("PluginStatus");
            }
        }

        /// <summary>
        /// The string properties here raise PropertyChanged on every assignment, even an unchanged
        /// value. A null is stored as is, but the getter turns it into "" and keeps that.
        /// </summary>
        public String ButtonActionLabel
        {
            get
            {
                if (buttonActionLabel == null)
                {
                    buttonActionLabel = "";
                }
                return buttonActionLabel;
            }
            set
            {
                buttonActionLabel = value;
                OnPropertyChanged("ButtonActionLabel");
            }
        }

        public String ButtonActionLabel1
        {
            get
            {
                if (buttonActionLabel1 == null)
                {
                    buttonActionLabel1 = "";
                }
                return buttonActionLabel1;
            }
            set
            {
                buttonActionLabel1 = value;
                OnPropertyChanged("ButtonActionLabel1");
            }
        }
        public String ButtonActionLabel_OnDevice
        {
            get
            {
                if (buttonActionLabel_OnDevice == null)
                {
                    buttonActionLabel_OnDevice = "";
                }
                return buttonActionLabel_OnDevice;
            }
            set
            {
                buttonActionLabel_OnDevice = value;
                OnPropertyChanged("ButtonActionLabel_OnDevice");
            }
        }
        public String SelectionNotes
        {
            get
            {
                if (selectionNotes == null)
                {
                    selectionNotes = "";
                }
                return selectionNotes;
            }
            set
            {
                selectionNotes = value;
                OnPropertyChanged("SelectionNotes");
            }
        }



        /// <summary>
        /// The checked-list collections from here on follow the same lazy-create and
        /// change-on-new-reference pattern as the collections above.
        /// </summary>
        public ObservableCollection<CheckedListBoxItem> SelectionAggTech
        {
            get
            {
                if (selectionAggTech == null)
                    selectionAggTech = new ObservableCollection<CheckedListBoxItem>();
                return selectionAggTech;
            }

            set
            {
                if (selectionAggTech != value)
                {
                    selectionAggTech = value;
                    OnPropertyChanged("SelectionAggTech");
                }
            }
        }

        public ObservableCollection<CheckedListBoxItem> SelectionAggBand
        {
            get
            {
                if (selectionAggBand == null)
                    selectionAggBand = new ObservableCollection<CheckedListBoxItem>();
                return selectionAggBand;
            }
            set
            {
                if (selectionAggBand != value)
                {
                    selectionAggBand = value;
                    OnPropertyChanged("SelectionAggBand");
                }
            }
        }



        /// <summary>
        /// Keeps item subscriptions in step with the collection it is attached to. It reports any
        /// change as "SelectionAggBand" whichever collection raised it, because sender is not used.
        /// </summary>
        void selectionBand_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (e.OldItems != null)
            {
                foreach (INotifyPropertyChanged item in e.OldItems)
                    item.PropertyChanged -= singleSelectionBand_PropertyChanged;
            }
            if (e.NewItems != null)
            {
                foreach (INotifyPropertyChanged item in e.NewItems)
                    item.PropertyChanged += singleSelectionBand_PropertyChanged;
            }


            OnPropertyChanged("SelectionAggBand");

        }
        /// <summary>
        /// Any property change on a subscribed item, such as a check box toggling, re-raises
        /// "SelectionAggBand", so bindings or computed values that depend on it re-read after each
        /// click.
        /// </summary>
        void singleSelectionBand_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged("SelectionAggBand");

        }



        public ObservableCollection<CheckedListBoxItem> SelectionChan
        {
            get
            {
                if (selectionChan == null)
                    selectionChan = new ObservableCollection<CheckedListBoxItem>();
                return selectionChan;
            }

            set
            {
                if (selectionChan != value)
                {
                    selectionChan = value;
                    OnPropertyChanged("SelectionChan");
                }

            }

        }

        public ObservableCollection<CheckedListBoxItem> SelectionBandwidth
        {
            get
            {
                if (selectionBandwidth == null)
                    selectionBandwidth = new ObservableCollection<CheckedListBoxItem>();
                return selectionBandwidth;
            }
            set
            {
                if (selectionBandwidth != value)
                {
                    selectionBandwidth = value;
                    OnPropertyChanged("SelectionBandwidth");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionAggBandwidth
        {
            get
            {
                if (selectionAggBandwidth == null)
                    selectionAggBandwidth = new ObservableCollection<CheckedListBoxItem>();
                return selectionAggBandwidth;
            }

            set
            {
                if (selectionAggBandwidth != value)
                {
                    selectionAggBandwidth = value;
                    OnPropertyChanged("SelectionAggBandwidth");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionVicTech
        {
            get
            {
                if (selectionVicTech == null)
                    selectionVicTech = new ObservableCollection<CheckedListBoxItem>();
                return selectionVicTech;
            }

            set
            {
                if (selectionVicTech != value)
                {
                    selectionVicTech = value;
                    OnPropertyChanged("SelectionVicTech");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionVicBand
        {
            get
            {
                if (selectionVicBand == null)
                    selectionVicBand = new ObservableCollection<CheckedListBoxItem>();
                return selectionVicBand;
            }

            set
            {
                if (selectionVicBand != value)
                {
                    selectionVicBand = value;
                    OnPropertyChanged("SelectionVicBand");
                }
            }
        }

        public ObservableCollection<CheckedListBoxItem> SelectionSCELL2Band
        {// CA filters
            get
            {
                if (selectionSCELL2Band == null)
                    selectionSCELL2Band = new ObservableCollection<CheckedListBoxItem>();
                return selectionSCELL2Band;
            }
            set
            {
                if (selectionSCELL2Band != value)
                {
                    selectionSCELL2Band = value;
                    OnPropertyChanged("SelectionSCELL2Band");
                }

            }

        }

        public ObservableCollection<CheckedListBoxItem> SelectionSCELL3Band
        {
            get
            {
                if (selectionSCELL3Band == null)
                    selectionSCELL3Band = new ObservableCollection<CheckedListBoxItem>();
                return selectionSCELL3Band;
            }
            set
            {
                if (selectionSCELL3Band != value)
                {
                    selectionSCELL3Band = value;
                    OnPropertyChanged("SelectionSCELL3Band");
                }

            }

        }

        public ObservableCollection<CheckedListBoxItem> SelectionSCELL4Band
        {
            get
            {
                if (selectionSCELL4Band == null)
                    selectionSCELL4Band = new ObservableCollection<CheckedListBoxItem>();
                return selectionSCELL4Band;
            }
            set
            {
                if (selectionSCELL4Band != value)
                {
                    selectionSCELL4Band = value;
                    OnPropertyChanged("SelectionSCELL4Band");
                }

            }

        }

        public ObservableCollection<CheckedListBoxItem> SelectionSCELL5Band
        {
            get
            {
                if (selectionSCELL5Band == null)
                    selectionSCELL5Band = new ObservableCollection<CheckedListBoxItem>();
                return selectionSCELL5Band;
            }
            set
            {
                if (selectionSCELL5Band != value)
                {
                    selectionSCELL5Band = value;
                    OnPropertyChanged("SelectionSCELL5Band");
                }

            }

        }



        // CA Self Desense SDump

        public ObservableCollection<CheckedListBoxItem> SelectionActiveSlot
        {
            get
            {
                if (selectionActiveSlot == null)
                    selectionActiveSlot = new ObservableCollection<CheckedListBoxItem>();
                return selectionActiveSlot;
            }
            set
            {
                if (selectionActiveSlot != value)
                {
                    selectionActiveSlot = value;
                    OnPropertyChanged("SelectionActiveSlot");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionAggActiveSlot
        {
            get
            {
                if (selectionAggActiveSlot == null)
                    selectionAggActiveSlot = new ObservableCollection<CheckedListBoxItem>();
                return selectionAggActiveSlot;
            }
            set
            {
                if (selectionAggActiveSlot != value)
                {
                    selectionAggActiveSlot = value;
                    OnPropertyChanged("SelectionAggActiveSlot");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionID
        {
            get
            {
                if (selectionID == null)
                    selectionID = new ObservableCollection<CheckedListBoxItem>();
                return selectionID;
            }
            set
            {
                if (selectionID != value)
                {
                    selectionID = value;
                    OnPropertyChanged("SelectionID");
                }

            }

        }
        public ObservableCollection<CheckedListBoxItem> SelectionAggID
        {
            get
            {
                if (selectionAggID == null)
                    selectionAggID = new ObservableCollection<CheckedListBoxItem>();
                return selectionAggID;
            }
            set
            {
                if (selectionAggID != value)
                {
                    selectionAggID = value;
                    OnPropertyChanged("SelectionAggID");
                }

            }

        }
        public ObservableCollection<CheckedListBoxItem> SelectionPollType
        {
            get
            {
                if (selectionPollType == null)
                    selectionPollType = new ObservableCollection<CheckedListBoxItem>();
                return selectionPollType;
            }
            set
            {
                if (selectionPollType != value)
                {
                    selectionPollType = value;
                    OnPropertyChanged("SelectionPollType");
                }
            }
        }
        // CA Self Desense SDump 2

        public ObservableCollection<CheckedListBoxItem> SelectionAggTech2
        {
            get
            {
                if (selectionAggTech2 == null)
                    selectionAggTech2 = new ObservableCollection<CheckedListBoxItem>();
                return selectionAggTech2;
            }

            set
            {
                if (selectionAggTech2 != value)
                {
                    selectionAggTech2 = value;
                    OnPropertyChanged("SelectionAggTech2");
                }
            }
        }

        public ObservableCollection<CheckedListBoxItem> SelectionAggBand2
        {
            get
            {
                if (selectionAggBand2 == null)
                    selectionAggBand2 = new ObservableCollection<CheckedListBoxItem>();
                return selectionAggBand2;
            }
            set
            {
                if (selectionAggBand2 != value)
                {
                    selectionAggBand2 = value;
                    OnPropertyChanged("SelectionAggBand2");
                }
            }
        }



        public ObservableCollection<CheckedListBoxItem> SelectionChan2
        {
            get
            {
                if (selectionChan2 == null)
                    selectionChan2 = new ObservableCollection<CheckedListBoxItem>();
                return selectionChan2;
            }

            set
            {
                if (selectionChan2 != value)
                {
                    selectionChan2 = value;
                    OnPropertyChanged("SelectionChan2");
                }

            }

        }

        public ObservableCollection<CheckedListBoxItem> SelectionBandwidth2
        {
            get
            {
                if (selectionBandwidth2 == null)
                    selectionBandwidth2 = new ObservableCollection<CheckedListBoxItem>();
                return selectionBandwidth2;
            }
            set
            {
                if (selectionBandwidth2 != value)
                {
                    selectionBandwidth2 = value;
                    OnPropertyChanged("SelectionBandwidth2");
                }
            }
        }

        public ObservableCollection<CheckedListBoxItem> SelectionActiveSlot2
        {
            get
            {
                if (selectionActiveSlot2 == null)
                    selectionActiveSlot2 = new ObservableCollection<CheckedListBoxItem>();
                return selectionActiveSlot2;
            }
            set
            {
                if (selectionActiveSlot2 != value)
                {
                    selectionActiveSlot2 = value;
                    OnPropertyChanged("SelectionActiveSlot2");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionID2
        {
            get
            {
                if (selectionID2 == null)
                    selectionID2 = new ObservableCollection<CheckedListBoxItem>();
                return selectionID2;
            }
            set
            {
                if (selectionID2 != value)
                {
                    selectionID2 = value;
                    OnPropertyChanged("SelectionID2");
                }

            }

        }
        public ObservableCollection<CheckedListBoxItem> SelectionPollType2
        {
            get
            {
                if (selectionPollType2 == null)
                    selectionPollType2 = new ObservableCollection<CheckedListBoxItem>();
                return selectionPollType2;
            }
            set
            {
                if (selectionPollType2 != value)
                {
                    selectionPollType2 = value;
                    OnPropertyChanged("SelectionPollType2");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionAggTech3
        {
            get
            {
                if (selectionAggTech3 == null)
                    selectionAggTech3 = new ObservableCollection<CheckedListBoxItem>();
                return selectionAggTech3;
            }
            set
            {
                if (selectionAggTech3 != value)
                {
                    selectionAggTech3 = value;
                    OnPropertyChanged("SelectionAggTech3");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionAggBand3
        {
            get
            {
                if (selectionAggBand3 == null)
                    selectionAggBand3 = new ObservableCollection<CheckedListBoxItem>();
                return selectionAggBand3;
            }
            set
            {
                if (selectionAggBand3 != value)
                {
                    selectionAggBand3 = value;
                    OnPropertyChanged("SelectionAggBand3");
                }
            }
        }



        public ObservableCollection<CheckedListBoxItem> SelectionChan3
        {
            get
            {
                if (selectionChan3 == null)
                    selectionChan3 = new ObservableCollection<CheckedListBoxItem>();
                return selectionChan3;
            }
            set
            {
                if (selectionChan3 != value)
                {
                    selectionChan3 = value;
                    OnPropertyChanged("SelectionChan3");
                }
            }
        }

        public ObservableCollection<CheckedListBoxItem> SelectionBandwidth3
        {
            get
            {
                if (selectionBandwidth3 == null)
                    selectionBandwidth3 = new ObservableCollection<CheckedListBoxItem>();
                return selectionBandwidth3;
            }
            set
            {
                if (selectionBandwidth3 != value)
                {
                    selectionBandwidth3 = value;
                    OnPropertyChanged("SelectionBandwidth3");
                }
            }
        }

        public ObservableCollection<CheckedListBoxItem> SelectionActiveSlot3
        {
            get
            {
                if (selectionActiveSlot3 == null)
                    selectionActiveSlot3 = new ObservableCollection<CheckedListBoxItem>();
                return selectionActiveSlot3;
            }
            set
            {
                if (selectionActiveSlot3 != value)
                {
                    selectionActiveSlot3 = value;
                    OnPropertyChanged("SelectionActiveSlot3");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionID3
        {
            get
            {
                if (selectionID3 == null)
                    selectionID3 = new ObservableCollection<CheckedListBoxItem>();
                return selectionID3;
            }
            set
            {
                if (selectionID3 != value)
                {
                    selectionID3 = value;
                    OnPropertyChanged("SelectionID3");
                }
            }
        }
        public ObservableCollection<CheckedListBoxItem> SelectionPollType3
        {
            get
            {
                if (selectionPollType3 == null)
                    selectionPollType3 = new ObservableCollection<CheckedListBoxItem>();
                return selectionPollType3;
            }
            set
            {
                if (selectionPollType3 != value)
                {
                    selectionPollType3 = value;
                    OnPropertyChanged("SelectionPollType3");


                }
            }
        }
        private void SetCurrentUserFilter()
        {
        }
        #endregion

        /// <summary>
        /// Width of CA tech CheckListBoxes.
        /// </summary>
        public double MinTechWidth
        {
            // Before the first layout pass both ActualWidth values are 0, so this returns 0.
            // Example: label at 80 and list at 120 gives 120. The getter raises no notification,
            // so a binding re-reads it only when something else makes it re-evaluate.
            get
            {
                return Math.Max(labelAggrTech.ActualWidth, itemsControlAggrTech.ActualWidth);
            }
            set
            {
                // set from XAML when the grid divider is moved; the value is ignored.
            }
        }

        #region Button handlers

        private void buttonDeleteCases_Click(object sender, RoutedEventArgs e)
        {
            // Takes only cases that are both visible and checked, so checked cases hidden by a
            // filter are kept. ToList takes a snapshot, which is needed because removing from
            // CurrentCases while still enumerating the Where query over it would throw.
            List<TestCase> checkedTestCases = CurrentCases.Where(x => x.IsVisible).Where(x => x.IsChecked).ToList();

            // ToList never returns null, so in practice only the Count test decides this branch.
            // Returning here leaves both action labels as they were.
            if (checkedTestCases == null || checkedTestCases.Count == 0)
            {
                MessageBox.Show("No cases selected"); // Invalid case is this button is pressed
                return;
            }
            MessageBoxResult dResult = MessageBox.Show("Are you sure you want to delete the checked cases?", "Warning", MessageBoxButton.YesNo); // Asking, are you sure if yes proceed

            if (dResult == MessageBoxResult.Yes)
            {
                // Each Remove raises CollectionChanged separately, unhooks that case's
                // PropertyChanged and reruns IdentifyDuplicateCases for the remaining cases.
                foreach (var item in checkedTestCases)
                {
                    CurrentCases.Remove(item);
                }
                // The count comes from the snapshot, so it matches the number of cases removed.
                PluginStatus = "Deleted " + PluralString(checkedTestCases.Count, "Test Case") + "."; //Cases deleted
                // Unchecking the header box after a delete keeps it from showing "all checked" for
                // cases that are no longer there.
                checkBoxHeaderMaster.IsChecked = false;
            }
            else
            {
                PluginStatus = "Delete aborted by user."; // User aborted delete
            }
            // Both action labels are cleared whether the delete went ahead or was refused.
            ButtonActionLabel = "";
            ButtonActionLabel_OnDevice = "";
        }

        /// <summary>
        /// The file is created or emptied inside selectSaveFile before SaveTestPlan runs, so a save
        /// that throws leaves an empty file at the path and only the exception message in the
        /// status.
        /// </summary>
        private void buttonSaveTestPlan_Click(object sender, RoutedEventArgs e)
        {
            string fileName = selectSaveFile();
            // fileName is null when the dialog is cancelled, and nothing is saved then.
            try
            {
                if (fileName != null) XMLHandler.SaveTestPlan(CurrentCases, fileName);
            }
            catch (Exception ex)
            {
                // The message passes through PluginStatus, so it appears with a timestamp prefix
                // and replaces the previous status.
                PluginStatus = ex.Message;
            }
        }

        private void buttonLoadTetsPlan_Click(object sender, RoutedEventArgs e)
        {
            // The prompt appears before the file dialog on every load, even one that is then
            // cancelled.
            System.Windows.MessageBox.Show("Please select proper values for the fields \"Select Device Type\" and \"MSM8998/9x55 or later\" before loading the testplan.");
            string fileName = selectFile();
            // The path is lowercased before loading. The result replaces CurrentCases through the
            // setter, which attaches the CollectionChanged handler to the new collection.
            if (fileName != null) CurrentCases = XMLHandler.LoadTestPlan(fileName.ToLower());
        }

        private void buttonLoadSpurChart_Click(object sender, RoutedEventArgs e)
        {
        }

        private void buttonLoadRFC_Click(object sender, RoutedEventArgs e)
        {
        }

        private void buttonLoadSpur_Click(object sender, RoutedEventArgs e)
        {
        }

        private void buttonLoadPRD_Click(object sender, RoutedEventArgs e)
        {
        }
        #endregion

        /// <summary>
        /// Returns the chosen path, or null when the dialog is not confirmed with OK. FilterIndex
        /// is 1-based, so 1 preselects the XML filter.
        /// </summary>
        private string selectFile()
        {
            System.Windows.Forms.OpenFileDialog fd = new System.Windows.Forms.OpenFileDialog();
            fd.Filter = "XML Files (.xml)|*.xml|All Files (*.*)|*.*";
            fd.FilterIndex = 1;
            // Several files can be picked, but only FileName (the first selection) is returned, so
            // any extra choices are dropped.
            fd.Multiselect = true;
            System.Windows.Forms.DialogResult result = fd.ShowDialog();

            string fileName = null;
            if (result == System.Windows.Forms.DialogResult.OK)
            {
                fileName = fd.FileName;
            }
            return fileName;
        }

        /// <summary>
        /// Returns the confirmed path after making sure a file exists there, or null on cancel. The
        /// filter's display names use non-breaking spaces; the patterns after each bar are
        /// unaffected.
        /// </summary>
        private string selectSaveFile()
        {
            System.Windows.Forms.SaveFileDialog fd = new System.Windows.Forms.SaveFileDialog();
            fd.Filter = "XML\u00A0Files\u00A0(.xml)|*.xml|All\u00A0Files\u00A0(*.*)|*.*";
            fd.FilterIndex = 1;
            // With AddExtension set, a name typed without an extension gets one added by the
            // dialog before FileName is read.
            fd.AddExtension = true;
            System.Windows.Forms.DialogResult result = fd.ShowDialog();
            string fileName = null;
            if (result == System.Windows.Forms.DialogResult.OK)
            {
                fileName = fd.FileName;
                // File.Create makes the file or cuts an existing one to zero length. Close
                // releases the handle right away so the save that follows can open the same path.
                File.Create(fileName).Close();
            }
            return fileName;
        }

        /// <summary>
        /// The header check box applies to cases currently visible in the grid; checked cases
        /// hidden by a filter are not affected.
        /// </summary>
        private void checkBoxHeaderMaster_Checked(object sender, RoutedEventArgs e)
        {
            // Row selection and the IsChecked flag are separate states; clearing the selection
            // leaves only the checkmarks marking the cases that delete acts on.
            dataGridTestCases.UnselectAll();
            // Setting IsChecked raises PropertyChanged on each case, which reaches
            // singleCase_PropertyChanged for subscribed cases and does nothing further there.
            foreach (TestCase item in CurrentCases.Where(x => x.IsVisible))
            {
                item.IsChecked = true;
            }
        }
    }
}
