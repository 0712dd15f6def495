/*
 * Holds the state of the test plan plugin's WPF user control as plain fields of a partial class.
 * Public delegates and flags are read and written directly by other code. Private observable
 * collections, plans and label strings back the bound controls. The fields carry no logic, so they
 * stay consistent only if the code that assigns them keeps them so. Apart from
 * MultiTechProperties, every reference field starts null and every flag starts false until
 * assigned.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;


using EvlaRix;

namespace TestPlanPlugin
{
    /// <summary>
    /// GUI class for the test plan plugin.
    /// </summary>
    public partial class TestPlanPlugin : System.Windows.Controls.UserControl, INotifyPropertyChanged
    {
        #region data
        // Variables that are set by the GUI.
        public OpenTreeDelegateType OpenTreeDelegate;
        /// <summary>
        /// Both delegate fields stay null until assigned, and invoking a null delegate throws
        /// NullReferenceException, so each must be set before it is called.
        /// </summary>
        public RunTreeDelegateType RunTreeDelegate;

        /// <summary>
        /// These are public fields, not properties, so writing them raises no PropertyChanged event
        /// even though the class implements INotifyPropertyChanged.
        /// </summary>
        public bool m_selfDesense;
        public bool m_refScanOnly;
        public bool CurrentCasesModified;
        public bool CurrentPropertiesModified;
        public bool CurrentCasesHaveDuplicates;
        public bool PlanLoadInProgress;
        public bool DoNotCheckTestCaseChanges;
        public bool DoNotApplyFilters;
        public bool OutDatedTestPlanPlugin;
        public bool OutDatedExecutionDLL;

        /// <summary>
        /// Unassigned strings are null rather than empty, so readers must allow for null.
        /// </summary>
        public string TestPlanDLLUpdate;
        public string TestExecutionDLLUpdate;
        public string ULCACarriers;

        // local Variable used for multitech charachteristics, where some items has multiple multitech 
        private List<MultiTechCAViewModel> MultiTechProperties = new List<MultiTechCAViewModel>();
        // Variables that are bound to the GUI controls.
        private ObservableCollection<string> planStatusValues;
        /// <summary>
        /// ObservableCollection raises CollectionChanged when items are added or removed, so a
        /// bound list follows content changes; assigning a new collection instance to the field
        /// notifies nothing by itself.
        /// </summary>
        private ObservableCollection<ProjectStub> projectStubs;



        private ObservableCollection<TestCase> unplannedCases;
        /// <summary>
        /// The two AggOnlyTestCase lists hold a different element type from unplannedCases, so
        /// items cannot move between them without conversion.
        /// </summary>
        private ObservableCollection<AggOnlyTestCase> unplannedAgg2Cases;
        private ObservableCollection<AggOnlyTestCase> unplannedAgg3Cases;
        private ObservableCollection<string> caBands;
        private ObservableCollection<string> dlcaSelectionContents;
        private ObservableCollection<string> ulcaSelectionContents;
        private ObservableCollection<string> testCaseTypeSelectionContents;

        /// <summary>
        /// Separate references are kept for the current and the loaded plan and for their cases;
        /// nothing here links them, so each pair stays in step only if the assigning code keeps it
        /// so.
        /// </summary>
        private TestPlan currentPlan;
        private TestPlan loadedPlan;

        private ObservableCollection<TestCase> currentCases;
        private ObservableCollection<TestCase> loadedCases;

        private string pluginStatus;
        private string buttonActionLabel;
        private string buttonActionLabel1;
        private string buttonActionLabel_OnDevice;
        private string selectionNotes;
        /// <summary>
        /// Being private, these two flags can be set only from within this class, including its
        /// other partial parts.
        /// </summary>
        private bool BatchCaseAttributeEdit;
        private bool DuplicateCheckInProgress;

        //Variables SelectComboBox contents for Victim, Aggr
        private ObservableCollection<CheckedListBoxItem> selectionAggTech;
        /// <summary>
        /// Each list holds the choices of one multi-select combo box; a change inside an item, as
        /// opposed to adding or removing one, does not raise CollectionChanged.
        /// </summary>
        private ObservableCollection<CheckedListBoxItem> selectionAggBand;
        private ObservableCollection<CheckedListBoxItem> selectionChan;
        private ObservableCollection<CheckedListBoxItem> selectionBandwidth;
        private ObservableCollection<CheckedListBoxItem> selectionAggBandwidth;
        private ObservableCollection<CheckedListBoxItem> selectionVicTech;
        private ObservableCollection<CheckedListBoxItem> selectionVicBand;
        private ObservableCollection<CheckedListBoxItem> selectionSCELL2Band;
        private ObservableCollection<CheckedListBoxItem> selectionSCELL3Band;
        private ObservableCollection<CheckedListBoxItem> selectionSCELL4Band;
        private ObservableCollection<CheckedListBoxItem> selectionSCELL5Band;
        private ObservableCollection<CheckedListBoxItem> selectionActiveSlot;
        private ObservableCollection<CheckedListBoxItem> selectionAggActiveSlot;
        private ObservableCollection<CheckedListBoxItem> selectionID;
        private ObservableCollection<CheckedListBoxItem> selectionAggID;
        private ObservableCollection<CheckedListBoxItem> selectionPollType;

        // Variables SelectComboBox contents for MultiTech2
        private ObservableCollection<CheckedListBoxItem> selectionAggTech2;
        /// <summary>
        /// This second multitech set has seven lists, without the victim, SCELL or separate
        /// aggressor bandwidth, slot and ID lists of the first set.
        /// </summary>
        private ObservableCollection<CheckedListBoxItem> selectionAggBand2;
        private ObservableCollection<CheckedListBoxItem> selectionChan2;
        private ObservableCollection<CheckedListBoxItem> selectionBandwidth2;
        private ObservableCollection<CheckedListBoxItem> selectionActiveSlot2;
        private ObservableCollection<CheckedListBoxItem> selectionID2;
        private ObservableCollection<CheckedListBoxItem> selectionPollType2;

        // Variables SelectComboBox contents for MultiTech3
        private ObservableCollection<CheckedListBoxItem> selectionAggTech3;
        /// <summary>
        /// The third set has the same seven lists as the second, and all of them start out null.
        /// </summary>
        private ObservableCollection<CheckedListBoxItem> selectionAggBand3;
        private ObservableCollection<CheckedListBoxItem> selectionChan3;
        private ObservableCollection<CheckedListBoxItem> selectionBandwidth3;
        private ObservableCollection<CheckedListBoxItem> selectionActiveSlot3;
        private ObservableCollection<CheckedListBoxItem> selectionID3;
        private ObservableCollection<CheckedListBoxItem> selectionPollType3;
        #endregion data
    }
}
