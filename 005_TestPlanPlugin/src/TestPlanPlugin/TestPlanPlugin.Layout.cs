/*
 * Builds the plugin's whole interface in code and links it to the loaded project.
 * InitializeComponent creates every control, registers two check box styles and the item templates
 * that use them, sets the bindings and subscribes eh_LoadUserControl to Loaded. On load the
 * project is cast to QsprProject and kept in m_Project, and SetProperties copies its stored
 * settings into the controls, so InitializeComponent must have run first.
 * buttonGenerateTestPlan_Click later validates the form, builds menuTestPlan.Data and writes the
 * control values back into the same m_Project fields. FilterProperty names the columns that
 * GetFilteredPropertyValues narrows.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using QSPR;
using System.Linq;
using System.Diagnostics;
using System.ComponentModel;
using System.Windows.Media;
using System.Runtime.CompilerServices;
using TestPlanPlugin.Properties;

namespace TestPlanPlugin
{
    /// <summary>
    /// PowerSupply and Battery sit at 0 and 1, the same positions as the two items
    /// InitializeComponent gives DevicePowerTypeComboBox.
    /// </summary>
    public enum DevicePowerTypeEnum
    {
        PowerSupply,
        Battery
    }
    /// <summary>
    /// Mean, Percentile_95th and Max sit at 0, 1 and 2, the same positions as "Mean",
    /// "95thPercentile" and "Max" in AveragingTypeComboBox.
    /// </summary>
    public enum MeasAveragingTypeEnum
    {
        Mean,
        Percentile_95th,
        Max
    }
    public enum FTMAPI
    {
        Legacy,
        RFFTM
    }
    /// <summary>
    /// GetTargetedValues maps each member to one TestCase field. GetFilteredPropertyValues skips
    /// the member's own selection list when that member is the target.
    /// </summary>
    public enum FilterProperty
    {
        VicTech,
        VicBand,
        AggBand,
        /// <summary>
        /// Chan reads the AggChans field of a case, not a field named Chan.
        /// </summary>
        Chan,
        Bandwidth,
        AggBandwidth,
        AggTech,
        ActiveSlot,
        AggActiveSlot,
        ID,
        AggID,
        PollType,
        /// <summary>
        /// SelfDesense has no case of its own in GetTargetedValues. The default branch handles it
        /// and returns SelfDesense.ToString().
        /// </summary>
        SelfDesense
    };
    //Delegate to control open and run testplan tree
    public delegate void RunTreeDelegateType();
    /// <summary>
    /// Takes the file name of the tree to open. RunTreeDelegateType takes no arguments.
    /// </summary>
    public delegate void OpenTreeDelegateType(string filename);
    /// <summary>
    /// Defines TestPlan Test Plan Plugin UI and functionality 
    /// </summary>
    public partial class TestPlanPlugin : System.Windows.Controls.UserControl, INotifyPropertyChanged
    {
        #region Private Members

        /// <summary>
        /// Project object 
        /// </summary>
        private QsprProject m_Project;

        /// <summary>
        /// Two WPF points kept as plain fields. Nothing in this file reads or writes them.
        /// </summary>
        private System.Windows.Point ptStart;
        private System.Windows.Point ptEnd;

        /// <summary>
        /// Progress signal handler class
        /// </summary>
        ProgressSignalHandler m_pProgressSignalHandler;

        /// <summary>
        /// Current porgess signal type
        /// </summary>
        ProgressSignalHandler.SignalType CurrentProgressSignal = ProgressSignalHandler.SignalType.Invalid;

        /// <summary>
        /// Progress signal lock
        /// </summary>
        Object pProgressSignalLock = new object();

        /// <summary>
        /// Path variable
        /// </summary>
        private static string CURRENT_DIR = QsprData.GetQsprBinFolder() + @"TestPlanPlugins\";

        /// <summary>
        /// TestPlan Tree path
        /// </summary>
        private string _strMenuTreeFile = @"Artifacts\TestPlanTree.XML";


        /// <summary>
        /// TestPlan Tree instance
        /// </summary>
        private static TestPlanTree.TestPlanTreeMenu _mainMenu;


        /// <summary>
        /// Initializes properites for support device power type
        /// </summary>
        private string _DevicePowerType;
        /// <summary>
        /// Initializes properites for measAvg DevicePower type
        /// </summary>
        private string _MeasAveragingType;
        /// <summary>
        /// creates a collection of vicbandwdth and fase0bw the list of BWs supported by a technology
        /// </summary>
        ObservableCollection<string> _TechScsBandIds;

        /// <summary>
        /// unique repeating channel numbers are grouped under each tech and will be dispalced in step 3 & 4
        /// </summary>
        private string _VicTech = "VicTech";
        /// <summary>
        /// Each of these fields holds a fixed key text. The text can differ from the field name;
        /// for example, _Vicband holds "Band" and _AggrgBandwidth holds "AggrBandwidth".
        /// </summary>
        private string _Vicband = "Band";
        private string _SCELL2 = "SCELL2";
        private string _SCELL3 = "SCELL3";
        private string _SCELL4 = "SCELL4";
        private string _SCELL5 = "SCELL5";
        private string _Bandwidth = "Bandwidth";
        private string _ActiveSlot = "ActiveSlot";
        private string _ID = "ID";
        private string _SelfDesense = "SelfDesense";

        /// <summary>
        /// unique repeating channel numbers are grouped under each tech and will be dispalced in step 3 & 4
        /// </summary>
        private string _AggrTech = "AggrTech";
        private string _AggrBand = "AggrBand";
        private string _AggrgBandwidth = "AggrBandwidth";
        private string _AggActiveSlot = "AggActiveSlot";
        private string _AggrID = "AggrID";
        private string _AggPollType = "AggPollType";

        //MultiTech
        private string _MultiAggrSelection = "MultiAggr";
        private string _MultiSelfDesenseSelection = "MultiSD";

        /// <summary>
        /// Path variable
        /// </summary>
        private static string CURRENT_PLUGIN = CURRENT_DIR + @"TestPlanPlugin\";

        /// <summary>
        /// Takes a message code and its text.
        /// </summary>
        public delegate void Log(QsprMessageCodes kMessageCode, string kMessage);
        /// <summary>
        /// Store Combobox Values as Lists
        /// </summary>
        public ObservableCollection<string> _SCEllList { get; set; }
        public ObservableCollection<string> _VicBwList { get; set; }
        public ObservableCollection<string> _AggBwList { get; set; }
        public ObservableCollection<string> _TechList { get; set; }
        public ObservableCollection<string> _PollTypeList { get; set; }
        public ObservableCollection<string> _BandList { get; set; }
        /// <summary>
        /// An auto-property without change notification, so a binding reads it only when it is
        /// first evaluated.
        /// </summary>
        public bool SCELLEnable { get; set; }
        /// <summary>
        /// This only stores the value. PropertyChanged is not raised, so bound controls do not see
        /// the change until they read it again.
        /// </summary>
        public void SetProperty<T>(ref T field, T value, string propertyName)
        {
            field = value;
        }

        /// <summary>
        /// Assigns the field directly. SelectedVicBW and SelectedAggBW go through SetProperty,
        /// which also only assigns, so all three behave the same.
        /// </summary>
        public string SelectedSCELL
        {
            get { return _SelectedSCELL; }
            set { _SelectedSCELL = value; }
        }

        /// <summary>
        /// This property is used for setting Vicbw in MIMO modes.
        /// </summary>
        public string SelectedVicBW
        {
            get { return _SelectedVicBW; }
            set { SetProperty(ref _SelectedVicBW, value, "SelectedVicBW"); }
        }

        /// <summary>
        /// Like SelectedVicBW, a new value reaches bound controls only when they read the property
        /// again.
        /// </summary>
        public string SelectedAggBW
        {
            get { return _SelectedAggBW; }
            set { SetProperty(ref _SelectedAggBW, value, "SelectedAggBW"); }
        }

        /// <summary>
        /// The private setter only stops callers from replacing the collection. They can still add
        /// and remove items.
        /// </summary>
        public ObservableCollection<string> _AvailableBands { get; private set; }
        /// <summary>
        /// Unlike the other collections here, this one can also be replaced from outside through
        /// the public CAvailableBands setter.
        /// </summary>
        public ObservableCollection<string> _CAvailableBands { get; private set; }
        /// <summary>
        /// buttonGenerateTestPlan_Click loops over this collection to check GSM victim rows, so it
        /// must hold a collection, not null, before a plan is generated.
        /// </summary>
        public ObservableCollection<ChannelsBatch> _VicChannelBands { get; private set; }
        public ObservableCollection<ChannelsBatch> _SCELLBatches { get; private set; }
        public ObservableCollection<ChannelsBatch> _AggChannelBands { get; private set; }

        /// <summary>
        /// Test cases list
        /// </summary>
        private ObservableCollection<TestCase> _TestCasesList;
        /// <summary>
        /// The setter stores the new collection without raising PropertyChanged.
        /// </summary>
        public ObservableCollection<TestCase> TestCasesList
        {
            get { return this._TestCasesList; }
            set { this._TestCasesList = value; }
        }

        /// <summary>
        /// Generates a combination of mulityple inputs from the user specific channels
        /// </summary>
        private ObservableCollection<TestCase> _TestCases;
        /// <summary>
        /// InitializeComponent puts this name into textBoxPlanName. On a successful load,
        /// SetProperties overwrites it with the project's TestPlanName.
        /// </summary>
        private string _planName = "TestPlan1";
        /// <summary>
        /// eh_LoadUserControl stores the message of any exception thrown while loading here.
        /// Nothing is shown to the user.
        /// </summary>
        private string genNewError = string.Empty;
        private string _SelectedBand;
        private string _SelectedTechnology;
        private string _SelectedCABand;
        private string _SelectedPollType;
        private string _SelectedBw;
        private string _SelectedVicBW;
        private string _SelectedAggBW;
        private string _SelectedSCELL;
        #endregion

        #region CAvailable Bands
        /// <summary>
        /// CAvailable Bands reads all the scs BW supported by selected PCC tech
        /// </summary>
        public ObservableCollection<string> CAvailableBands
        {
            get { return _CAvailableBands; }
            set { this._CAvailableBands = value; }
        }
        #endregion

        /// <summary>
        /// SetProperties fills this list from QsprData.GetMaxTxPower, keeping only NR entries that
        /// have SSB on BW.
        /// </summary>
        List<Qspr3GppNrRfBwSsb> m_BwSSBScellsModel;

        #region Layout

        /// <summary>
        /// All the layout fields below stay null until InitializeComponent creates them.
        /// SetProperties and the click handlers use them directly.
        /// </summary>
        internal GroupBox groupBoxStatus;
        internal Grid gridStatus;
        internal Label labelStatusMessage;
        internal Grid gridHeader;
        internal Label labelTestPlanDLLUpdate;
        internal Label labelTestExecutionDLLUpdate;
        internal GroupBox groupBoxAddTestCases;
        internal Grid gridSelectionColumnsAndNotes;
        internal Grid gridSelectionMisc;
        internal Label labelCaseOptions;
        internal ComboBox TestCaseTypeSelectcomboBox;
        internal Label labelFTMAPIType;
        internal CheckBox checkBoxFTMAPIType;
        internal Label DeviceTypeLabel;
        internal ComboBox DeviceTypeComboBox;
        internal Label labelHWID;
        internal TextBox textBoxHWId;
        internal Label DevicePowerTypeLabel;
        internal ComboBox DevicePowerTypeComboBox;
        internal Label labelVoltage;
        internal TextBox textBoxVoltage;
        internal Label AveragingTypeLabel;
        /// <summary>
        /// Its SelectionChanged is wired to DevicePowerTypeComboBox_SelectionChanged, the same
        /// handler as the power type combo.
        /// </summary>
        internal ComboBox AveragingTypeComboBox;
        internal Label DLCALabel;
        internal ComboBox DLCASelectcomboBox;
        internal Label ULCALabel;
        internal ComboBox ULCASelectcomboBox;
        internal CheckBox checkBoxVictimTx;
        internal Label labelVictimTx;
        internal Label AggCountLabel;
        internal ComboBox AggCountcomboBox;
        internal Label labelAdditionalOptions;
        internal CheckBox checkBoxJammerScan;
        internal Label labelJammerScan;
        internal Label labelMSIM;
        internal CheckBox checkBoxMSIM;
        internal Grid gridSelectionColumnsVic;
        internal Label labelVictTech;
        internal Label labelVictBand;
        internal Label labelSCELL2Band;
        internal Label labelSCELL3Band;
        internal Label labelSCELL4Band;
        internal Label labelSCELL5Band;
        internal Label labelBandwidth;
        internal Label labelStation;
        internal Label labelID;
        internal Label labelRBs;
        internal ItemsControl itemsControlVicTech;
        internal ItemsControl itemsControlVicBand;
        internal ItemsControl itemsControlSCELL2Band;
        internal ItemsControl itemsControlSCELL3Band;
        internal ItemsControl itemsControlSCELL4Band;
        internal ItemsControl itemsControlSCELL5Band;
        internal ItemsControl itemsControlBandwidth;
        /// <summary>
        /// Its items use a template that has a Checked handler but no Unchecked handler. The
        /// GenCheckBoxStyle handler still runs on both.
        /// </summary>
        internal ItemsControl itemsControlActiveSlot;
        internal ItemsControl itemsControlID;
        internal Label labelStartRBs;
        internal TextBox textBoxStartRBs;
        internal Label labelNumRBs;
        internal TextBox textBoxNumRBs;
        internal Grid ClearbuttonAlignmentgrid;
        internal Button buttonClearCheckedSelections;
        internal StackPanel spMultiTechProperties;
        internal Grid grdMultiTechProperties;
        internal Label labelVictStartRBs;
        internal Label labelVictNumRBs;
        internal Grid gridSelectionColumnsAgg1;
        internal Label labelAggrTech;
        internal Label labelAggrBand;
        internal Label labelAggBandwidth;
        internal Label labelAggrId;
        internal Label labelPollType;
        internal Label labelAggActiveSlot;
        /// <summary>
        /// The only first-aggressor list whose template has handlers for both checking and
        /// unchecking.
        /// </summary>
        internal ItemsControl itemsControlAggrTech;
        internal ItemsControl itemsControlAggrBand;
        internal ItemsControl itemsControlAggBandwidth;
        internal ItemsControl itemsControlAggID;
        internal ItemsControl itemsControlPollType;
        internal ItemsControl itemsControlAggActiveSlot;
        internal Label labelAggStartRBs;
        internal TextBox AggtextBoxStartRBs;
        internal Label labelAggNumRBs;
        internal TextBox AggtextBoxNumRBs;
        internal StackPanel spAggrMultitechProperties;
        internal Label labelAggBeamId;
        internal TextBox AggtextBoxBeamId;
        internal Label labelAggIsMIMO;
        internal CheckBox checkBoxAggrMIMO;
        internal Grid ClearbuttonAgg1Alignmentgrid;
        internal Button buttonClearCheckedAggSelections;
        internal Grid gridSelectionColumnsAgg2;
        internal Label labelAggrTech2;
        internal Label labelAggrBand2;
        internal Label labelBandwidth2;
        internal Label labelStation2;
        internal Label labelID2;
        internal Label labelPollType2;
        internal Label labelRBs2;
        internal Label labelStartRBs2;
        internal TextBox textBoxStartRBsAgg2;
        internal Label labelNumRBs2;
        internal TextBox textBoxNumRBsAgg2;
        internal ItemsControl itemsControlAggrTech2;
        internal ItemsControl itemsControlAggrBand2;
        internal ItemsControl itemsControlBandwidth2;
        internal ItemsControl itemsControlActiveSlot2;
        internal ItemsControl itemsControlID2;
        internal ItemsControl itemsControlPollType2;
        internal Grid ClearbuttonAgg2Alignmentgrid;
        internal Button buttonClearCheckedAgg2Selections;
        internal Grid gridSelectionColumnsAgg3;
        internal Label labelAggrTech3;
        internal Label labelAggrBand3;
        internal Label labelBandwidth3;
        internal Label labelStation3;
        internal Label labelID3;
        internal Label labelPollType3;
        internal Label labelRBs3;
        internal Label labelStartRBs3;
        internal TextBox textBoxStartRBsAgg3;
        internal Label labelNumRBs3;
        internal TextBox textBoxNumRBsAgg3;
        internal ItemsControl itemsControlAggrTech3;
        internal ItemsControl itemsControlAggrBand3;
        internal ItemsControl itemsControlBandwidth3;
        internal ItemsControl itemsControlActiveSlot3;
        internal ItemsControl itemsControlID3;
        internal ItemsControl itemsControlPollType3;
        internal Grid ClearbuttonAgg3Alignmentgrid;
        internal Button buttonClearCheckedAgg3Selections;
        internal Button buttonAddTestCases;
        internal Label labelSelectionNotes;
        internal GroupBox groupBoxTestCases;
        internal Grid gridTestCases;
        internal Grid gridModficationButtons;
        internal Button buttonDeleteCases;
        internal Button buttonLoadTetsPlan;
        internal Button buttonSaveTestPlan;
        /// <summary>
        /// The first column's cell template is built with a null style key, so row check boxes do
        /// not get GenCheckBoxStyle. Only RowCheckBox_Checked and RowCheckBox_Unchecked run when a
        /// row is checked or unchecked.
        /// </summary>
        internal DataGrid dataGridTestCases;
        internal CheckBox checkBoxHeaderMaster;
        internal GroupBox groupBoxTestPlanProperties;
        internal TabControl tabControl1;
        internal TabItem tabItem1;
        internal Image img;
        internal Grid gridTestPlanProperties;
        internal Label labelPlanName;
        internal Button buttonGenerateTree;
        internal Button buttonOpenTreeFolder;
        internal Label labelStatusMessage1;
        /// <summary>
        /// Filled first from _planName, then from the project in SetProperties.
        /// buttonGenerateTestPlan_Click copies it back into TestPlanName.
        /// </summary>
        internal TextBox textBoxPlanName;
        internal TabItem tabItem2;
        internal Image img1;
        internal Grid grid1;
        internal Label label1;
        internal Button buttonGenerateXML;
        internal Label label2;
        /// <summary>
        /// Clicking it runs XTTConverter_Click.
        /// </summary>
        internal Button button5;
        internal TextBox tbOnDeviceFileName;
        /// <summary>
        /// Clicking it runs bnSyncFiles_Click.
        /// </summary>
        internal Button button4;
        internal Image img4;
        internal TabItem tabItem3;
        internal Grid generateTestPlanProperties;
        internal Label OutputFileName;
        internal TextBox textBoxOututFileName;
        internal Label VCOLabel;
        internal Label MIMOLabel;
        internal Label labelDeviceName;
        internal Label labelRFCardName;
        internal TextBox textDevicedName;
        internal TextBox textBoxRFCardName;
        internal Label labeltech;
        internal ComboBox TECH;
        internal ComboBox VCOComboBox;
        internal ComboBox MIMO;
        /// <summary>
        /// Two Click handlers are attached. WPF calls them in the order they were added, so
        /// buttonLoadPRD_Click runs before buttonGenerateTestPlan_Click.
        /// </summary>
        internal Button buttonGenerateTestPlan;
        internal Button buttonOpenTestPlanFolder;
        internal Label labelStatusMessage2;
        internal TabItem tabItem4;
        internal Grid generateOTestPlanProperties;
        internal Label labelRFCPath;
        internal Label labelSpurtoolPath;
        internal Button buttonLoadRFCXml;
        internal Button buttonLoadSpurToolData;
        /// <summary>
        /// Clicking it runs buttonLoadSpurChart_Click.
        /// </summary>
        internal Button buttonGenerateOTestPlan;
        internal Button buttonOpenOTestPlanFolder;
        internal Label labelStatusMessage3;

        /// <summary>
        /// Builds the plugin controls and hooks up their event handlers
        /// </summary>
        public void InitializeComponent()
        {
            // Check box styles
            Style genCheckBoxStyle = new Style(typeof(CheckBox));
            genCheckBoxStyle.Setters.Add(new EventSetter(ToggleButton.CheckedEvent, new RoutedEventHandler(CheckBox_GenChecked)));
            genCheckBoxStyle.Setters.Add(new EventSetter(ToggleButton.UncheckedEvent, new RoutedEventHandler(CheckBox_GenChecked)));
            this.Resources.Add("GenCheckBoxStyle", genCheckBoxStyle);

            Style multiTechCheckBoxStyle = new Style(typeof(CheckBox));
            multiTechCheckBoxStyle.Setters.Add(new EventSetter(ToggleButton.CheckedEvent, new RoutedEventHandler(CheckBox_MultiTechChecked)));
            multiTechCheckBoxStyle.Setters.Add(new EventSetter(ToggleButton.UncheckedEvent, new RoutedEventHandler(CheckBox_MultiTechChecked)));
            this.Resources.Add("MultiTechCheckBoxStyle", multiTechCheckBoxStyle);

            // Status
            groupBoxStatus = new GroupBox { Name = "groupBoxStatus" };
            gridStatus = new Grid { Name = "gridStatus" };
            labelStatusMessage = new Label { Name = "labelStatusMessage" };
            AddChildren(gridStatus, labelStatusMessage);
            groupBoxStatus.Content = gridStatus;

            // Header
            gridHeader = new Grid { Name = "gridHeader" };
            Button buttonTestPlanDLLUpdate = new Button { Content = "Test Plan Update" };
            buttonTestPlanDLLUpdate.Click += ButtonTestPlanDLLUpdate_Click;
            labelTestPlanDLLUpdate = new Label { Name = "labelTestPlanDLLUpdate" };
            Button buttonTestExecutionDLLUpdate = new Button { Content = "Test Execution Update" };
            buttonTestExecutionDLLUpdate.Click += ButtonTestExecutionDLLUpdate_Click;
            labelTestExecutionDLLUpdate = new Label { Name = "labelTestExecutionDLLUpdate" };
            AddChildren(gridHeader, buttonTestPlanDLLUpdate, labelTestPlanDLLUpdate, buttonTestExecutionDLLUpdate, labelTestExecutionDLLUpdate);

            // Add test cases
            groupBoxAddTestCases = new GroupBox { Name = "groupBoxAddTestCases" };
            groupBoxAddTestCases.MouseLeftButtonDown += groupBox_MouseLeftButtonDown;
            gridSelectionColumnsAndNotes = new Grid { Name = "gridSelectionColumnsAndNotes" };

            // Case options
            gridSelectionMisc = new Grid { Name = "gridSelectionMisc" };
            labelCaseOptions = new Label { Name = "labelCaseOptions" };
            TestCaseTypeSelectcomboBox = new ComboBox { Name = "TestCaseTypeSelectcomboBox" };
            TestCaseTypeSelectcomboBox.SelectionChanged += TestCaseType_SelectionChanged;
            labelFTMAPIType = new Label { Name = "labelFTMAPIType" };
            labelFTMAPIType.MouseLeftButtonUp += labelFTMAPIType_Checked;
            checkBoxFTMAPIType = new CheckBox { Name = "checkBoxFTMAPIType" };
            DeviceTypeLabel = new Label { Name = "DeviceTypeLabel" };
            DeviceTypeComboBox = new ComboBox { Name = "DeviceTypeComboBox" };
            DeviceTypeComboBox.SelectionChanged += DeviceTypeComboBox_SelectionChanged;
            labelHWID = new Label { Name = "labelHWID" };
            textBoxHWId = new TextBox { Name = "textBoxHWId" };
            textBoxHWId.LostFocus += projectProperty_LostFocus;
            DevicePowerTypeLabel = new Label { Name = "DevicePowerTypeLabel" };
            DevicePowerTypeComboBox = new ComboBox { Name = "DevicePowerTypeComboBox" };
            DevicePowerTypeComboBox.SelectionChanged += DevicePowerTypeComboBox_SelectionChanged;
            labelVoltage = new Label { Name = "labelVoltage" };
            textBoxVoltage = new TextBox { Name = "textBoxVoltage" };
            textBoxVoltage.LostFocus += projectProperty_LostFocus;
            AveragingTypeLabel = new Label { Name = "AveragingTypeLabel" };
            AveragingTypeComboBox = new ComboBox { Name = "AveragingTypeComboBox" };
            AveragingTypeComboBox.SelectionChanged += DevicePowerTypeComboBox_SelectionChanged;
            DLCALabel = new Label { Name = "DLCALabel" };
            DLCASelectcomboBox = new ComboBox { Name = "DLCASelectcomboBox" };
            DLCASelectcomboBox.SelectionChanged += DLCA_SelectionChanged;
            ULCALabel = new Label { Name = "ULCALabel" };
            ULCASelectcomboBox = new ComboBox { Name = "ULCASelectcomboBox" };
            ULCASelectcomboBox.SelectionChanged += ULCA_SelectionChanged;
            checkBoxVictimTx = new CheckBox { Name = "checkBoxVictimTx" };
            checkBoxVictimTx.Checked += checkBoxVictimTx_Checked;
            checkBoxVictimTx.Unchecked += checkBoxVictimTx_Checked;
            labelVictimTx = new Label { Name = "labelVictimTx" };
            labelVictimTx.MouseLeftButtonUp += checkBoxVictimTx_Toggle;
            labelVictimTx.MouseDown += labelVictimTx_MouseDown;
            AggCountLabel = new Label { Name = "AggCountLabel" };
            AggCountcomboBox = new ComboBox { Name = "AggCountcomboBox" };
            AggCountcomboBox.SelectionChanged += AggCountcomboBox_SelectionChanged;
            labelAdditionalOptions = new Label { Name = "labelAdditionalOptions" };
            checkBoxJammerScan = new CheckBox { Name = "checkBoxJammerScan" };
            checkBoxJammerScan.MouseLeftButtonUp += checkBoxJammerScan_Toggle;
            labelJammerScan = new Label { Name = "labelJammerScan" };
            labelJammerScan.MouseLeftButtonUp += checkBoxJammerScan_Toggle;
            labelMSIM = new Label { Name = "labelMSIM" };
            checkBoxMSIM = new CheckBox { Name = "checkBoxMSIM" };
            AddChildren(gridSelectionMisc, labelCaseOptions, TestCaseTypeSelectcomboBox, labelFTMAPIType, checkBoxFTMAPIType,
                DeviceTypeLabel, DeviceTypeComboBox, labelHWID, textBoxHWId, DevicePowerTypeLabel, DevicePowerTypeComboBox,
                labelVoltage, textBoxVoltage, AveragingTypeLabel, AveragingTypeComboBox, DLCALabel, DLCASelectcomboBox,
                ULCALabel, ULCASelectcomboBox, checkBoxVictimTx, labelVictimTx, AggCountLabel, AggCountcomboBox,
                labelAdditionalOptions, checkBoxJammerScan, labelJammerScan, labelMSIM, checkBoxMSIM);

            // Victim columns
            gridSelectionColumnsVic = new Grid { Name = "gridSelectionColumnsVic" };
            labelVictTech = new Label { Name = "labelVictTech" };
            labelVictBand = new Label { Name = "labelVictBand" };
            labelSCELL2Band = new Label { Name = "labelSCELL2Band" };
            labelSCELL3Band = new Label { Name = "labelSCELL3Band" };
            labelSCELL4Band = new Label { Name = "labelSCELL4Band" };
            labelSCELL5Band = new Label { Name = "labelSCELL5Band" };
            labelBandwidth = new Label { Name = "labelBandwidth" };
            labelStation = new Label { Name = "labelStation" };
            labelID = new Label { Name = "labelID" };
            labelRBs = new Label { Name = "labelRBs" };
            itemsControlVicTech = new ItemsControl { Name = "itemsControlVicTech" };
            itemsControlVicBand = new ItemsControl { Name = "itemsControlVicBand" };
            itemsControlSCELL2Band = new ItemsControl { Name = "itemsControlSCELL2Band" };
            itemsControlSCELL3Band = new ItemsControl { Name = "itemsControlSCELL3Band" };
            itemsControlSCELL4Band = new ItemsControl { Name = "itemsControlSCELL4Band" };
            itemsControlSCELL5Band = new ItemsControl { Name = "itemsControlSCELL5Band" };
            itemsControlBandwidth = new ItemsControl { Name = "itemsControlBandwidth" };
            itemsControlActiveSlot = new ItemsControl { Name = "itemsControlActiveSlot" };
            itemsControlActiveSlot.ItemTemplate = CreateCheckBoxTemplate(CheckBox_ActiveSlotChecked, null);
            itemsControlID = new ItemsControl { Name = "itemsControlID" };
            itemsControlID.ItemTemplate = CreateCheckBoxTemplate(CheckBox_IDChecked, null);
            labelStartRBs = new Label { Name = "labelStartRBs" };
            textBoxStartRBs = new TextBox { Name = "textBoxStartRBs" };
            textBoxStartRBs.LostFocus += projectProperty_LostFocus;
            labelNumRBs = new Label { Name = "labelNumRBs" };
            textBoxNumRBs = new TextBox { Name = "textBoxNumRBs" };
            textBoxNumRBs.LostFocus += projectProperty_LostFocus;
            ClearbuttonAlignmentgrid = new Grid { Name = "ClearbuttonAlignmentgrid" };
            buttonClearCheckedSelections = new Button { Name = "buttonClearCheckedSelections", Content = "Clear" };
            buttonClearCheckedSelections.Click += buttonClearCheckedSelections_Click;
            AddChildren(ClearbuttonAlignmentgrid, buttonClearCheckedSelections);
            spMultiTechProperties = new StackPanel { Name = "spMultiTechProperties" };
            grdMultiTechProperties = new Grid { Name = "grdMultiTechProperties" };
            AddChildren(spMultiTechProperties, grdMultiTechProperties);
            labelVictStartRBs = new Label { Name = "labelVictStartRBs" };
            labelVictNumRBs = new Label { Name = "labelVictNumRBs" };
            AddChildren(gridSelectionColumnsVic, labelVictTech, labelVictBand, labelSCELL2Band, labelSCELL3Band, labelSCELL4Band,
                labelSCELL5Band, labelBandwidth, labelStation, labelID, labelRBs, itemsControlVicTech, itemsControlVicBand,
                itemsControlSCELL2Band, itemsControlSCELL3Band, itemsControlSCELL4Band, itemsControlSCELL5Band,
                itemsControlBandwidth, itemsControlActiveSlot, itemsControlID, labelStartRBs, textBoxStartRBs, labelNumRBs,
                textBoxNumRBs, ClearbuttonAlignmentgrid, spMultiTechProperties, labelVictStartRBs, labelVictNumRBs);

            // Aggressor 1 columns
            gridSelectionColumnsAgg1 = new Grid { Name = "gridSelectionColumnsAgg1" };
            labelAggrTech = new Label { Name = "labelAggrTech" };
            labelAggrBand = new Label { Name = "labelAggrBand" };
            labelAggBandwidth = new Label { Name = "labelAggBandwidth" };
            labelAggrId = new Label { Name = "labelAggrId" };
            labelPollType = new Label { Name = "labelPollType" };
            labelAggActiveSlot = new Label { Name = "labelAggActiveSlot" };
            itemsControlAggrTech = new ItemsControl { Name = "itemsControlAggrTech" };
            itemsControlAggrTech.ItemTemplate = CreateCheckBoxTemplate(CheckBox_TechChecked, CheckBox_TechUnchecked);
            itemsControlAggrBand = new ItemsControl { Name = "itemsControlAggrBand" };
            itemsControlAggBandwidth = new ItemsControl { Name = "itemsControlAggBandwidth" };
            itemsControlAggID = new ItemsControl { Name = "itemsControlAggID" };
            itemsControlAggID.ItemTemplate = CreateCheckBoxTemplate(CheckBox_AggIDChecked, null);
            itemsControlPollType = new ItemsControl { Name = "itemsControlPollType" };
            itemsControlPollType.ItemTemplate = CreateCheckBoxTemplate(CheckBox_PollTypeChecked, null);
            itemsControlAggActiveSlot = new ItemsControl { Name = "itemsControlAggActiveSlot" };
            itemsControlAggActiveSlot.ItemTemplate = CreateCheckBoxTemplate(CheckBox_AggActiveSlotChecked, null);
            labelAggStartRBs = new Label { Name = "labelAggStartRBs" };
            AggtextBoxStartRBs = new TextBox { Name = "AggtextBoxStartRBs" };
            AggtextBoxStartRBs.LostFocus += projectProperty_LostFocus;
            labelAggNumRBs = new Label { Name = "labelAggNumRBs" };
            AggtextBoxNumRBs = new TextBox { Name = "AggtextBoxNumRBs" };
            AggtextBoxNumRBs.LostFocus += projectProperty_LostFocus;
            spAggrMultitechProperties = new StackPanel { Name = "spAggrMultitechProperties" };
            labelAggBeamId = new Label { Name = "labelAggBeamId" };
            AggtextBoxBeamId = new TextBox { Name = "AggtextBoxBeamId" };
            labelAggIsMIMO = new Label { Name = "labelAggIsMIMO" };
            checkBoxAggrMIMO = new CheckBox { Name = "checkBoxAggrMIMO" };
            ClearbuttonAgg1Alignmentgrid = new Grid { Name = "ClearbuttonAgg1Alignmentgrid" };
            buttonClearCheckedAggSelections = new Button { Name = "buttonClearCheckedAggSelections", Content = "Clear" };
            buttonClearCheckedAggSelections.Click += buttonClearCheckedAggSelections_Click;
            AddChildren(ClearbuttonAgg1Alignmentgrid, buttonClearCheckedAggSelections);
            AddChildren(gridSelectionColumnsAgg1, labelAggrTech, labelAggrBand, labelAggBandwidth, labelAggrId, labelPollType,
                labelAggActiveSlot, itemsControlAggrTech, itemsControlAggrBand, itemsControlAggBandwidth, itemsControlAggID,
                itemsControlPollType, itemsControlAggActiveSlot, labelAggStartRBs, AggtextBoxStartRBs, labelAggNumRBs,
                AggtextBoxNumRBs, spAggrMultitechProperties, labelAggBeamId, AggtextBoxBeamId, labelAggIsMIMO,
                checkBoxAggrMIMO, ClearbuttonAgg1Alignmentgrid);

            // Aggressor 2 columns
            gridSelectionColumnsAgg2 = new Grid { Name = "gridSelectionColumnsAgg2" };
            labelAggrTech2 = new Label { Name = "labelAggrTech2" };
            labelAggrBand2 = new Label { Name = "labelAggrBand2" };
            labelBandwidth2 = new Label { Name = "labelBandwidth2" };
            labelStation2 = new Label { Name = "labelStation2" };
            labelID2 = new Label { Name = "labelID2" };
            labelPollType2 = new Label { Name = "labelPollType2" };
            labelRBs2 = new Label { Name = "labelRBs2" };
            labelStartRBs2 = new Label { Name = "labelStartRBs2" };
            textBoxStartRBsAgg2 = new TextBox { Name = "textBoxStartRBsAgg2" };
            textBoxStartRBsAgg2.LostFocus += projectProperty_LostFocus;
            labelNumRBs2 = new Label { Name = "labelNumRBs2" };
            textBoxNumRBsAgg2 = new TextBox { Name = "textBoxNumRBsAgg2" };
            textBoxNumRBsAgg2.LostFocus += projectProperty_LostFocus;
            itemsControlAggrTech2 = new ItemsControl { Name = "itemsControlAggrTech2" };
            itemsControlAggrTech2.ItemTemplate = CreateCheckBoxTemplate(CheckBox_Tech2Checked, CheckBox_Tech2Unchecked);
            itemsControlAggrBand2 = new ItemsControl { Name = "itemsControlAggrBand2" };
            itemsControlBandwidth2 = new ItemsControl { Name = "itemsControlBandwidth2" };
            itemsControlActiveSlot2 = new ItemsControl { Name = "itemsControlActiveSlot2" };
            itemsControlID2 = new ItemsControl { Name = "itemsControlID2" };
            itemsControlPollType2 = new ItemsControl { Name = "itemsControlPollType2" };
            ClearbuttonAgg2Alignmentgrid = new Grid { Name = "ClearbuttonAgg2Alignmentgrid" };
            buttonClearCheckedAgg2Selections = new Button { Name = "buttonClearCheckedAgg2Selections", Content = "Clear" };
            buttonClearCheckedAgg2Selections.Click += buttonClearCheckedAgg2Selections_Click;
            AddChildren(ClearbuttonAgg2Alignmentgrid, buttonClearCheckedAgg2Selections);
            AddChildren(gridSelectionColumnsAgg2, labelAggrTech2, labelAggrBand2, labelBandwidth2, labelStation2, labelID2,
                labelPollType2, labelRBs2, labelStartRBs2, textBoxStartRBsAgg2, labelNumRBs2, textBoxNumRBsAgg2,
                itemsControlAggrTech2, itemsControlAggrBand2, itemsControlBandwidth2, itemsControlActiveSlot2,
                itemsControlID2, itemsControlPollType2, ClearbuttonAgg2Alignmentgrid);

            // Aggressor 3 columns
            gridSelectionColumnsAgg3 = new Grid { Name = "gridSelectionColumnsAgg3" };
            labelAggrTech3 = new Label { Name = "labelAggrTech3" };
            labelAggrBand3 = new Label { Name = "labelAggrBand3" };
            labelBandwidth3 = new Label { Name = "labelBandwidth3" };
            labelStation3 = new Label { Name = "labelStation3" };
            labelID3 = new Label { Name = "labelID3" };
            labelPollType3 = new Label { Name = "labelPollType3" };
            labelRBs3 = new Label { Name = "labelRBs3" };
            labelStartRBs3 = new Label { Name = "labelStartRBs3" };
            textBoxStartRBsAgg3 = new TextBox { Name = "textBoxStartRBsAgg3" };
            textBoxStartRBsAgg3.LostFocus += projectProperty_LostFocus;
            labelNumRBs3 = new Label { Name = "labelNumRBs3" };
            textBoxNumRBsAgg3 = new TextBox { Name = "textBoxNumRBsAgg3" };
            textBoxNumRBsAgg3.LostFocus += projectProperty_LostFocus;
            itemsControlAggrTech3 = new ItemsControl { Name = "itemsControlAggrTech3" };
            itemsControlAggrBand3 = new ItemsControl { Name = "itemsControlAggrBand3" };
            itemsControlBandwidth3 = new ItemsControl { Name = "itemsControlBandwidth3" };
            itemsControlActiveSlot3 = new ItemsControl { Name = "itemsControlActiveSlot3" };
            itemsControlID3 = new ItemsControl { Name = "itemsControlID3" };
            itemsControlPollType3 = new ItemsControl { Name = "itemsControlPollType3" };
            ClearbuttonAgg3Alignmentgrid = new Grid { Name = "ClearbuttonAgg3Alignmentgrid" };
            buttonClearCheckedAgg3Selections = new Button { Name = "buttonClearCheckedAgg3Selections", Content = "Clear" };
            buttonClearCheckedAgg3Selections.Click += buttonClearCheckedAgg3Selections_Click;
            AddChildren(ClearbuttonAgg3Alignmentgrid, buttonClearCheckedAgg3Selections);
            AddChildren(gridSelectionColumnsAgg3, labelAggrTech3, labelAggrBand3, labelBandwidth3, labelStation3, labelID3,
                labelPollType3, labelRBs3, labelStartRBs3, textBoxStartRBsAgg3, labelNumRBs3, textBoxNumRBsAgg3,
                itemsControlAggrTech3, itemsControlAggrBand3, itemsControlBandwidth3, itemsControlActiveSlot3,
                itemsControlID3, itemsControlPollType3, ClearbuttonAgg3Alignmentgrid);

            buttonAddTestCases = new Button { Name = "buttonAddTestCases", Content = "Add Test Cases" };
            buttonAddTestCases.Click += buttonAddTestCases_Click;
            labelSelectionNotes = new Label { Name = "labelSelectionNotes" };
            AddChildren(gridSelectionColumnsAndNotes, gridSelectionMisc, gridSelectionColumnsVic, gridSelectionColumnsAgg1,
                gridSelectionColumnsAgg2, gridSelectionColumnsAgg3, buttonAddTestCases, labelSelectionNotes);
            groupBoxAddTestCases.Content = gridSelectionColumnsAndNotes;

            // Test cases
            groupBoxTestCases = new GroupBox { Name = "groupBoxTestCases" };
            gridTestCases = new Grid { Name = "gridTestCases" };
            gridModficationButtons = new Grid { Name = "gridModficationButtons" };
            buttonDeleteCases = new Button { Name = "buttonDeleteCases", Content = "Delete Checked" };
            buttonDeleteCases.Click += buttonDeleteCases_Click;
            buttonLoadTetsPlan = new Button { Name = "buttonLoadTetsPlan", Content = "Load Test Plan" };
            buttonLoadTetsPlan.Click += buttonLoadTetsPlan_Click;
            buttonSaveTestPlan = new Button { Name = "buttonSaveTestPlan", Content = "Save Test Plan" };
            buttonSaveTestPlan.Click += buttonSaveTestPlan_Click;
            AddChildren(gridModficationButtons, buttonDeleteCases, buttonLoadTetsPlan, buttonSaveTestPlan);
            dataGridTestCases = new DataGrid { Name = "dataGridTestCases" };
            dataGridTestCases.PreviewKeyDown += dataGridTestCases_PreviewKeyDown;
            dataGridTestCases.LostFocus += dataGridTestCases_LostFocus;
            dataGridTestCases.LostKeyboardFocus += dataGridTestCases_LostKeyboardFocus;
            checkBoxHeaderMaster = new CheckBox { Name = "checkBoxHeaderMaster" };
            checkBoxHeaderMaster.Checked += checkBoxHeaderMaster_Checked;
            checkBoxHeaderMaster.Unchecked += checkBoxHeaderMaster_Unchecked;
            dataGridTestCases.Columns.Add(new DataGridTemplateColumn
            {
                Header = checkBoxHeaderMaster,
                CellTemplate = CreateCheckBoxTemplate(RowCheckBox_Checked, RowCheckBox_Unchecked, null)
            });
            AddChildren(gridTestCases, gridModficationButtons, dataGridTestCases);
            groupBoxTestCases.Content = gridTestCases;

            // Test plan properties
            groupBoxTestPlanProperties = new GroupBox { Name = "groupBoxTestPlanProperties" };
            tabControl1 = new TabControl { Name = "tabControl1" };

            tabItem1 = new TabItem { Name = "tabItem1" };
            img = new Image { Name = "img" };
            gridTestPlanProperties = new Grid { Name = "gridTestPlanProperties" };
            labelPlanName = new Label { Name = "labelPlanName" };
            buttonGenerateTree = new Button { Name = "buttonGenerateTree", Content = "Generate Tree" };
            buttonGenerateTree.Click += buttonGenerateTree_Click;
            buttonOpenTreeFolder = new Button { Name = "buttonOpenTreeFolder", Content = "Open Tree Folder" };
            buttonOpenTreeFolder.Click += buttonOpenTreeFolder_Click;
            Button buttonGenerateAndRunTree = new Button { Content = "Generate and Run Tree" };
            buttonGenerateAndRunTree.Click += buttonGenerateAndRunTree_Click;
            labelStatusMessage1 = new Label { Name = "labelStatusMessage1" };
            textBoxPlanName = new TextBox { Name = "textBoxPlanName" };
            textBoxPlanName.LostFocus += projectProperty_LostFocus;
            AddChildren(gridTestPlanProperties, labelPlanName, buttonGenerateTree, buttonGenerateAndRunTree, buttonOpenTreeFolder, labelStatusMessage1, textBoxPlanName);
            tabItem1.Header = img;
            tabItem1.Content = gridTestPlanProperties;

            tabItem2 = new TabItem { Name = "tabItem2" };
            img1 = new Image { Name = "img1" };
            grid1 = new Grid { Name = "grid1" };
            label1 = new Label { Name = "label1" };
            buttonGenerateXML = new Button { Name = "buttonGenerateXML", Content = "Generate XML" };
            buttonGenerateXML.Click += buttonGenerateXML_Click;
            label2 = new Label { Name = "label2" };
            button5 = new Button { Name = "button5", Content = "XTT to XML Converter" };
            button5.Click += XTTConverter_Click;
            tbOnDeviceFileName = new TextBox { Name = "tbOnDeviceFileName" };
            tbOnDeviceFileName.LostFocus += projectProperty_LostFocus;
            button4 = new Button { Name = "button4", Content = "On-Device File Manager" };
            button4.Click += bnSyncFiles_Click;
            img4 = new Image { Name = "img4" };
            AddChildren(grid1, label1, buttonGenerateXML, label2, button5, tbOnDeviceFileName, button4, img4);
            tabItem2.Header = img1;
            tabItem2.Content = grid1;

            tabItem3 = new TabItem { Name = "tabItem3" };
            generateTestPlanProperties = new Grid { Name = "generateTestPlanProperties" };
            OutputFileName = new Label { Name = "OutputFileName" };
            textBoxOututFileName = new TextBox { Name = "textBoxOututFileName" };
            textBoxOututFileName.LostFocus += projectProperty_LostFocus;
            VCOLabel = new Label { Name = "VCOLabel" };
            MIMOLabel = new Label { Name = "MIMOLabel" };
            labelDeviceName = new Label { Name = "labelDeviceName" };
            labelRFCardName = new Label { Name = "labelRFCardName" };
            textDevicedName = new TextBox { Name = "textDevicedName" };
            textDevicedName.LostFocus += projectProperty_LostFocus;
            textBoxRFCardName = new TextBox { Name = "textBoxRFCardName" };
            textBoxRFCardName.LostFocus += projectProperty_LostFocus;
            labeltech = new Label { Name = "labeltech" };
            TECH = new ComboBox { Name = "TECH" };
            VCOComboBox = new ComboBox { Name = "VCOComboBox" };
            MIMO = new ComboBox { Name = "MIMO" };
            buttonGenerateTestPlan = new Button { Name = "buttonGenerateTestPlan", Content = "Generate Test Plan" };
            buttonGenerateTestPlan.Click += buttonLoadPRD_Click;
            buttonGenerateTestPlan.Click += buttonGenerateTestPlan_Click;
            buttonOpenTestPlanFolder = new Button { Name = "buttonOpenTestPlanFolder", Content = "Open Test Plan Folder" };
            buttonOpenTestPlanFolder.Click += buttonOpenTestPlanFolder_Click;
            labelStatusMessage2 = new Label { Name = "labelStatusMessage2" };
            AddChildren(generateTestPlanProperties, OutputFileName, textBoxOututFileName, VCOLabel, MIMOLabel, labelDeviceName,
                labelRFCardName, textDevicedName, textBoxRFCardName, labeltech, TECH, VCOComboBox, MIMO,
                buttonGenerateTestPlan, buttonOpenTestPlanFolder, labelStatusMessage2);
            tabItem3.Content = generateTestPlanProperties;

            tabItem4 = new TabItem { Name = "tabItem4" };
            generateOTestPlanProperties = new Grid { Name = "generateOTestPlanProperties" };
            labelRFCPath = new Label { Name = "labelRFCPath" };
            labelSpurtoolPath = new Label { Name = "labelSpurtoolPath" };
            buttonLoadRFCXml = new Button { Name = "buttonLoadRFCXml", Content = "Load RFC" };
            buttonLoadRFCXml.Click += buttonLoadRFC_Click;
            buttonLoadSpurToolData = new Button { Name = "buttonLoadSpurToolData", Content = "Load Spur Tool Data" };
            buttonLoadSpurToolData.Click += buttonLoadSpur_Click;
            buttonGenerateOTestPlan = new Button { Name = "buttonGenerateOTestPlan", Content = "Generate Test Plan" };
            buttonGenerateOTestPlan.Click += buttonLoadSpurChart_Click;
            buttonOpenOTestPlanFolder = new Button { Name = "buttonOpenOTestPlanFolder", Content = "Open Test Plan Folder" };
            buttonOpenOTestPlanFolder.Click += buttonOpenOTestPlanFolder_Click;
            labelStatusMessage3 = new Label { Name = "labelStatusMessage3" };
            AddChildren(generateOTestPlanProperties, labelRFCPath, labelSpurtoolPath, buttonLoadRFCXml, buttonLoadSpurToolData,
                buttonGenerateOTestPlan, buttonOpenOTestPlanFolder, labelStatusMessage3);
            tabItem4.Content = generateOTestPlanProperties;

            tabControl1.Items.Add(tabItem1);
            tabControl1.Items.Add(tabItem2);
            tabControl1.Items.Add(tabItem3);
            tabControl1.Items.Add(tabItem4);
            groupBoxTestPlanProperties.Content = tabControl1;

            // Contents, bindings and the selection lists' options
            this.Resources.Add("CheckBoxDataTemplate", CreateCheckBoxTemplate(null, null, "MultiTechCheckBoxStyle"));
            grdMultiTechProperties.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            for (int row = 0; row < 8; row++)
                grdMultiTechProperties.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
            DeviceTypeComboBox.ItemsSource = new[] { "MSM/MDM", "APQ", "Fusion" };
            DevicePowerTypeComboBox.ItemsSource = new[] { "Power Supply(GPIB)", "Battery" };
            AveragingTypeComboBox.ItemsSource = new[] { "Mean", "95thPercentile", "Max" };
            AggCountcomboBox.ItemsSource = new[] { "Not Used", "2", "3" };
            TestCaseTypeSelectcomboBox.SetBinding(ItemsControl.ItemsSourceProperty, "TestCaseTypeSelectionContents");
            DLCASelectcomboBox.SetBinding(ItemsControl.ItemsSourceProperty, "DLCASelectionContents");
            ULCASelectcomboBox.SetBinding(ItemsControl.ItemsSourceProperty, "ULCASelectionContents");
            labelStatusMessage.SetBinding(ContentControl.ContentProperty, "PluginStatus");
            labelSelectionNotes.SetBinding(ContentControl.ContentProperty, "SelectionNotes");
            labelStatusMessage1.SetBinding(ContentControl.ContentProperty, "ButtonActionLabel");
            label2.SetBinding(ContentControl.ContentProperty, "ButtonActionLabel_OnDevice");
            labelPlanName.Content = "Plan Name";
            textBoxPlanName.Text = _planName;
            dataGridTestCases.SetBinding(ItemsControl.ItemsSourceProperty, "CurrentCases");
            foreach (var box in new[] { new { Box = textBoxVoltage, Path = "Voltage" }, new { Box = textBoxStartRBs, Path = "StartRBs" },
                new { Box = textBoxNumRBs, Path = "NumRBs" }, new { Box = AggtextBoxStartRBs, Path = "StartRBs1" },
                new { Box = AggtextBoxNumRBs, Path = "NumRBs1" }, new { Box = textBoxStartRBsAgg2, Path = "StartRBs2" },
                new { Box = textBoxNumRBsAgg2, Path = "NumRBs2" }, new { Box = textBoxStartRBsAgg3, Path = "StartRBs3" },
                new { Box = textBoxNumRBsAgg3, Path = "NumRBs3" }, new { Box = AggtextBoxBeamId, Path = "AggrBeamId" } })
                box.Box.SetBinding(TextBox.TextProperty, "CurrentPlan." + box.Path);
            checkBoxAggrMIMO.SetBinding(ToggleButton.IsCheckedProperty, "CurrentPlan.IsAggrMIMO");
            foreach (var list in new[] {
                new { List = itemsControlVicTech, Options = "SelectionVicTech" }, new { List = itemsControlVicBand, Options = "SelectionVicBand" },
                new { List = itemsControlSCELL2Band, Options = "SelectionSCELL2Band" }, new { List = itemsControlSCELL3Band, Options = "SelectionSCELL3Band" },
                new { List = itemsControlSCELL4Band, Options = "SelectionSCELL4Band" }, new { List = itemsControlSCELL5Band, Options = "SelectionSCELL5Band" },
                new { List = itemsControlBandwidth, Options = "SelectionBandwidth" }, new { List = itemsControlActiveSlot, Options = "SelectionActiveSlot" },
                new { List = itemsControlID, Options = "SelectionID" }, new { List = itemsControlAggrTech, Options = "SelectionAggTech" },
                new { List = itemsControlAggrBand, Options = "SelectionAggBand" }, new { List = itemsControlAggBandwidth, Options = "SelectionAggBandwidth" },
                new { List = itemsControlAggID, Options = "SelectionAggID" }, new { List = itemsControlPollType, Options = "SelectionPollType" },
                new { List = itemsControlAggActiveSlot, Options = "SelectionAggActiveSlot" },
                new { List = itemsControlAggrTech2, Options = "SelectionAggTech2" }, new { List = itemsControlAggrBand2, Options = "SelectionAggBand2" },
                new { List = itemsControlBandwidth2, Options = "SelectionBandwidth2" }, new { List = itemsControlActiveSlot2, Options = "SelectionActiveSlot2" },
                new { List = itemsControlID2, Options = "SelectionID2" }, new { List = itemsControlPollType2, Options = "SelectionPollType2" },
                new { List = itemsControlAggrTech3, Options = "SelectionAggTech3" }, new { List = itemsControlAggrBand3, Options = "SelectionAggBand3" },
                new { List = itemsControlBandwidth3, Options = "SelectionBandwidth3" }, new { List = itemsControlActiveSlot3, Options = "SelectionActiveSlot3" },
                new { List = itemsControlID3, Options = "SelectionID3" }, new { List = itemsControlPollType3, Options = "SelectionPollType3" } })
            {
                list.List.SetBinding(ItemsControl.ItemsSourceProperty, list.Options);
                if (list.List.ItemTemplate == null)
                    list.List.ItemTemplate = CreateCheckBoxTemplate(null, null);
            }
            Loaded += eh_LoadUserControl;

            StackPanel layoutRoot = new StackPanel();
            AddChildren(layoutRoot, groupBoxStatus, gridHeader, groupBoxAddTestCases, groupBoxTestCases, groupBoxTestPlanProperties);
            this.Content = layoutRoot;
        }

        /// <summary>
        /// Creates an item template holding a check box bound to the item's IsChecked and showing
        /// its Item, with the given handlers and style (by default the one that refreshes the
        /// filters).
        /// </summary>
        private static DataTemplate CreateCheckBoxTemplate(RoutedEventHandler checkedHandler, RoutedEventHandler uncheckedHandler, string styleKey = "GenCheckBoxStyle")
        {
            // Each item gets its own check box from this factory, so every item in a list shares
            // the same handlers.
            FrameworkElementFactory checkBox = new FrameworkElementFactory(typeof(CheckBox));
            // The binding is two-way, so clicking a box writes IsChecked back into the bound item.
            // Each item must expose IsChecked and Item properties.
            checkBox.SetBinding(ToggleButton.IsCheckedProperty, new System.Windows.Data.Binding("IsChecked") { Mode = System.Windows.Data.BindingMode.TwoWay });
            // The box shows the item's Item value as its label.
            checkBox.SetBinding(ContentControl.ContentProperty, new System.Windows.Data.Binding("Item"));
            // SetResourceReference looks up the style key dynamically in the resource chain, where
            // InitializeComponent added GenCheckBoxStyle and MultiTechCheckBoxStyle. With a style,
            // its Checked and Unchecked setters run in addition to the handlers given here.
            if (styleKey != null)
                checkBox.SetResourceReference(FrameworkElement.StyleProperty, styleKey);
            // Handlers added to the factory are attached to every check box it produces.
            if (checkedHandler != null)
                checkBox.AddHandler(ToggleButton.CheckedEvent, checkedHandler);
            // The unchecked handler is optional. With null, unchecking raises nothing from the
            // template.
            if (uncheckedHandler != null)
                checkBox.AddHandler(ToggleButton.UncheckedEvent, uncheckedHandler);
            // The factory becomes the visual tree, so each list item gets a new check box built
            // from it.
            return new DataTemplate { VisualTree = checkBox };
        }

        /// <summary>
        /// Children are added in argument order; in a grid each takes the next column.
        /// </summary>
        private static void AddChildren(Panel panel, params UIElement[] children)
        {
            // Children are placed in argument order, so changing the order of the arguments
            // changes the column each one lands in.
            foreach (UIElement child in children)
            {
                // Only a Grid gets a new column per child. Other panels, such as StackPanel, just
                // append the child.
                Grid grid = panel as Grid;
                if (grid != null)
                {
                    grid.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
                    // Count − 1 is the column just added. For example,
                    // gridSelectionColumnsAndNotes gets seven children in columns 0 to 6, with
                    // labelSelectionNotes last at 6. A second AddChildren call on the same grid
                    // continues from the next free column.
                    Grid.SetColumn(child, grid.ColumnDefinitions.Count - 1);
                }
                panel.Children.Add(child);
            }
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Will be fired when the Plugin is loaded to to activate the form window
        /// </summary>
        private void eh_LoadUserControl(object sender, RoutedEventArgs e)
        {

            // The binding-project check only warns here. The cast to QsprProject below is what
            // actually stops loading.
            if (QsprData.GetProject() != null && QsprData.GetProject().GetType() == typeof(BLQsprProject))
            {
                // Only a message is shown here, and execution continues with the steps below.
                MessageBox.Show("Cannot execute test in binding project mode");
            }

            // Called for every project type, before any check ends loading.
            GetViewerPlugin();

            if (QsprData.GetProject() != null)
            {
                // The handler gets the project and pProgressSignalLock, the same lock object this
                // control holds.
                m_pProgressSignalHandler = new ProgressSignalHandler(QsprData.GetProject(), pProgressSignalLock);
            }
            // The handler is added to a static event, so each load of the control adds one more
            // subscription.
            ProgressSignalHandler.ProgressSignalReceived += ProgressSignalHandler_ProgressSignalReceived;


            // This block loads the resources, casts the project, fills the controls and sets up
            // the tree menu. The first exception ends it.
            try
            {
                //Folder path define for run TestPlan Generator 
                NPTResources.LoadAllResources();
                m_Project = QsprData.GetProject() as QsprProject;
                // The cast yields null for any project that is not a QsprProject, and loading
                // stops before any controls are filled.
                if (m_Project == null)
                {
                    MessageBox.Show("Cannot execute test in binding project mode");
                    // This return also skips SetActiveTreeMenuId at the end of the method.
                    return;
                }
                // SetProperties must run after m_Project is set, because it reads every field from
                // it.
                SetProperties();
                // Create XML Tree 
                _mainMenu = new TestPlanTree.TestPlanTreeMenu(QsprData.GetRunList());
                // The tree file name is relative. The history, template and converter paths are
                // absolute under the plugin folder.
                _mainMenu.Filename = @"Artifacts\TestPlanTree.XML";
                // CURRENT_DIR ends in "TestPlanPlugins\", so these paths join without adding
                // another separator.
                _mainMenu.HistoryPath = CURRENT_DIR + @"Artifacts\HistoryInputFiles\";
                _mainMenu.TemplatePath = CURRENT_DIR + @"Artifacts\TemplateReportFiles\";
                // The converter executable path is passed to the tree menu as it is. It is not
                // checked for existence here.
                _mainMenu.XTTConvercerExe = CURRENT_DIR + @"Artifacts\XTTConverter\NPT-TestPlanConvertertoXTT.exe";
            }
            catch (Exception ex)
            {
                // Any load failure is kept as text in genNewError instead of being shown, and the
                // active tree menu id is still set below.
                genNewError = ex.Message;
            }
            // Runs after both a successful load and a caught exception, but not after the early
            // return.
            QsprData.SetActiveTreeMenuId("TestPlanTab");
        }


        #endregion
        #region Private Methods
        /// <summary>
        /// Subscribed to the static ProgressSignalReceived event in eh_LoadUserControl. It passes
        /// status and message on to ChangeGUIState.
        /// </summary>
        private void ProgressSignalHandler_ProgressSignalReceived(ProgressSignalHandler.SignalType status, System.String message, System.String path)
        {
            ChangeGUIState(status, message);
        }
        /// <summary>
        /// CurrentProgressSignal starts as Invalid and keeps that value until a signal arrives
        /// while a progress handler exists.
        /// </summary>
        private void ChangeGUIState(ProgressSignalHandler.SignalType status, System.String message)
        {
            // The signal is recorded only after a progress handler was created, which requires a
            // project at load time.
            if (m_pProgressSignalHandler != null)
                CurrentProgressSignal = status;
        }

        /// <summary>
        /// Method to set the controls data
        /// </summary>
        private void SetProperties()
        {
            // Every value below comes from m_Project, so this method needs the cast in
            // eh_LoadUserControl to have succeeded.
            textBoxOututFileName.Text = m_Project.OutputFileNameTestPlan;
            textBoxPlanName.Text = m_Project.TestPlanName;
            textDevicedName.Text = m_Project.DeviceName;
            textBoxRFCardName.Text = m_Project.TestPlanRFCardName;
            textBoxHWId.Text = m_Project.HWId;
            // The combo indices come straight from the stored integers, so the item order in each
            // combo box must match the values saved in the project.
            DeviceTypeComboBox.SelectedIndex = m_Project.DeviceType;
            textBoxVoltage.Text =Convert.ToString(m_Project.Voltage);
            // Index 0 selects "Power Supply(GPIB)" and 1 selects "Battery". When the index
            // changes, WPF raises SelectionChanged, so the wired handlers also run during loading.
            DevicePowerTypeComboBox.SelectedIndex = m_Project.DevicePowerType;
            // 0 selects "Mean", 1 selects "95thPercentile" and 2 selects "Max".
            AveragingTypeComboBox.SelectedIndex = m_Project.MeasAveragingType;
            ULCASelectcomboBox.SelectedIndex = m_Project.UlCa;
            DLCASelectcomboBox.SelectedIndex = m_Project.DlCa;
            checkBoxVictimTx.IsChecked = m_Project.VicTxState; 
            // 0 selects "Not Used", 1 selects "2" and 2 selects "3". For example, a stored
            // AggCount of 2 shows "3".
            AggCountcomboBox.SelectedIndex = m_Project.AggCount;
            checkBoxJammerScan.IsChecked = m_Project.JammerScan; 
            checkBoxMSIM.IsChecked = m_Project.MultiSimIdle;
            // Both RB counts are shown as text and parsed back with Convert.ToInt32 in
            // buttonGenerateTestPlan_Click.
            textBoxStartRBs.Text = m_Project.VictimStartRBs.ToString();
            textBoxNumRBs.Text = m_Project.VictimNumRBs.ToString();
            TECH.SelectedIndex = m_Project.TECH;
            // Left alignment is set in code for every text box filled above.
            textBoxOututFileName.TextAlignment = TextAlignment.Left;
            textBoxPlanName.TextAlignment = TextAlignment.Left;
            textDevicedName.TextAlignment = TextAlignment.Left;
            textBoxRFCardName.TextAlignment = TextAlignment.Left;
            textBoxHWId.TextAlignment = TextAlignment.Left;
            textBoxVoltage.TextAlignment = TextAlignment.Left;
            textBoxStartRBs.TextAlignment = TextAlignment.Left;
            textBoxNumRBs.TextAlignment = TextAlignment.Left;
            textBoxVoltage.HorizontalContentAlignment = HorizontalAlignment.Left;
            // A new list is created on every call, so entries from an earlier load are dropped.
            m_BwSSBScellsModel = new List<Qspr3GppNrRfBwSsb>();
            // Only entries with tech type "3GPP_NR" and SSB-on-BW set to exactly "Yes" are kept.
            // The match is case-sensitive.
            m_BwSSBScellsModel.AddRange(QsprData.GetMaxTxPower().Where(x => x.m_TechType == "3GPP_NR" && x.m_IsSSBonBW == "Yes"));
        }

        #endregion



        #region UI Event Handler

        #region Tab Actions

        /// <summary>
        /// Testplan Generator event handler, get values from UI and store in testplan object
        /// </summary>
        private void buttonGenerateTestPlan_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // TECH is stored before validation, so it is saved even when generation fails or stops
            // later.
            m_Project.TECH = TECH.SelectedIndex;
            List<string> errorList = new List<string>();
            // The status label is emptied before validation, so a message from an earlier run is
            // never shown next to the new result.
            if (this.labelStatusMessage2.Content == "Test plan XML was generated successfully.")
                labelStatusMessage2.Content = "";
            if (this.labelStatusMessage2.Content != null && this.labelStatusMessage2.Content != "")
                labelStatusMessage2.Content = "";

            if (this.labelStatusMessage2.Content != null && this.labelStatusMessage2.Content != "")
                labelStatusMessage2.Content = "";
            // Validation runs before any project field is touched. On failure only the red status
            // text changes.
            if (!isUserInputValid(TabActions.GenerateTestPlan))
            {
                // Red marks a failed run. This method never sets the color back.
                labelStatusMessage2.Foreground = System.Windows.Media.Brushes.Red;
                labelStatusMessage2.Content = "Test plan XML generation failed. Fix the issues in the testplan table data as they are highlighted.";
                return;
            }
            // The first GSM row that fails the check ends the method, and later rows are not
            // checked.
            foreach (var channelRow in _VicChannelBands)
            {
                // The comparison is exact and case-sensitive, so only the text "GSM" triggers the
                // check.
                if (channelRow.VictimSignalTechnology == "GSM")
                {
                    // A GSM victim row stops generation when its active slot is flagged (value 1)
                    // or left empty. No file is written in that case, and the user is pointed to
                    // the templates instead.
                    if (channelRow.IsActiveSlotChecked == 1 || String.IsNullOrEmpty(channelRow.VictimActiveSlot))
                    {
                        labelStatusMessage2.Foreground = System.Windows.Media.Brushes.Red;
                        labelStatusMessage2.Content = "Test plan XML generation failed. Fix the issues in the testplan table data as they are highlighted.";
                        // The message box is modal, so the method returns only after the user
                        // closes it.
                        MessageBoxResult result = System.Windows.MessageBox.Show("GSM's Duplex configurations can't be set in Generate Testplan from QSPR.Please create the testplan XML and use the templates to add more configurations to GSM.");
                        return;
                    }
                }
            }
            // The last row is read below, so the multi-tech grid must hold at least one row when
            // the plan is generated. The height is that last row's height plus 256; for example, a
            // last row of 40 gives 296.
            int mRows = grdMultiTechProperties.RowDefinitions.Count;
            // GridLength.Auto has a Value of 1. With only the eight Auto rows that
            // InitializeComponent adds, mRows is 8 and mHeight is 257.
            double mHeight = grdMultiTechProperties.RowDefinitions[mRows - 1].Height.Value + 256;
            // Convert.ToInt32 throws on empty or non-numeric text, so both RB boxes must hold
            // whole numbers before generation gets this far.
            int VictimStartRB = Convert.ToInt32(textBoxStartRBs.Text);
            // The parsed values are passed to QueryTestPlanData and stored in the project further
            // down.
            int VictimNumRB = Convert.ToInt32(textBoxNumRBs.Text);
            if (combineBandDetailsaggIntoViewModel())
            {
                // The plan data is built first. The UI values are copied into the project only
                // when combineBandDetailsaggIntoViewModel returns true, so a failed combine leaves
                // the saved project settings untouched.
                menuTestPlan.Data = QueryTestPlanData(VictimStartRB, VictimNumRB, mRows, mHeight);
                m_Project.OutputFileNameTestPlan = textBoxOututFileName.Text;
                m_Project.TestPlanName = textBoxPlanName.Text;
                m_Project.DeviceName = textDevicedName.Text;
                m_Project.TestPlanRFCardName = textBoxRFCardName.Text;
                m_Project.HWId = textBoxHWId.Text;
                // With no selection, SelectedIndex is −1, and that value is stored as it is, here
                // and for the other combo indices below.
                m_Project.DeviceType = DeviceTypeComboBox.SelectedIndex;
                m_Project.Voltage = Convert.ToDouble(textBoxVoltage.Text);
                m_Project.DevicePowerType = DevicePowerTypeComboBox.SelectedIndex;
                m_Project.MeasAveragingType = AveragingTypeComboBox.SelectedIndex;
                m_Project.UlCa = ULCASelectcomboBox.SelectedIndex;
                m_Project.DlCa = DLCASelectcomboBox.SelectedIndex;
                // A null (indeterminate) check state is stored as false, here and for the
                // jammer-scan and multi-SIM boxes below.
                m_Project.VicTxState= (checkBoxVictimTx.IsChecked == null) ? false : (bool)checkBoxVictimTx.IsChecked;
                // Stored as an index into "Not Used", "2", "3", not as the count itself.
                m_Project.AggCount = AggCountcomboBox.SelectedIndex;
                m_Project.JammerScan = (checkBoxJammerScan.IsChecked == null) ? false : (bool)checkBoxJammerScan.IsChecked;
                m_Project.MultiSimIdle= (checkBoxMSIM.IsChecked == null) ? false : (bool)checkBoxMSIM.IsChecked; 
                // The RB values saved here are the ones parsed before the combine step, not read
                // from the boxes again.
                m_Project.VictimStartRBs = VictimStartRB;
                m_Project.VictimNumRBs = VictimNumRB;

                //Reenabling filtering as dlca change may change resource count and hence filtering to be redone.
                if (!string.IsNullOrEmpty(labelPlanName.Content.ToString()))
                {
                    // labelPlanName starts as "Plan Name", so the first successful generation
                    // calls disableFilter(false) and empties the label. Later runs skip this block
                    // until the label holds text again.
                    disableFilter(false);
                    labelPlanName.Content = "";
                }
            }
        }

        #endregion

        /// <summary>
        /// Empties the top status label.
        /// </summary>
        private void eh_GenerateTab(object sender, RoutedEventArgs e)
        {
            labelStatusMessage.Content = "";
        }
        #endregion
    }
}
