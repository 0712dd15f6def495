/*
 * Windows Forms control that reads test-suite XML logs, lays their values out as a grid and draws
 * them as 3D surface or line charts, saving each chart as a PNG. Data reaches dataGridView1 in one
 * of two ways: straight from the suite log through QsprConvertor when checkBox1 (labelled Legacy
 * Mode) is checked, or otherwise through ReportGenerator format descriptors. Either way, X values
 * become column headers, Z values row headers and Y values cells. PlotChartPointsFromDataGridView
 * binds that grid to the visible graph and to the off-screen oGraph, whose image SaveChart writes
 * to disk. LoadInputDataFromDataminer must run before plotting, because it fills the aggressor
 * list and the victim and aggressor fields that drive titles, Y limits and file names.
 */
using RALNOZA.CorpTest.Libraries.QsprSchemaLibrary;
using RALNOZA.CTDS.DM.ApplicationsManager;
using RALNOZA.CTDS.DM.DataStructures.FormatDescriptorStructure;
using RALNOZA.CTDS.DM.DataStructures.InputDataStructure;
using RALNOZA.CTDS.DM.DataStructures.OutputDataStructure;
using QC.QTMInterface;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;


namespace RALNOZA.ThreeDChartsPlugin
{
    public class Chart3DPlugin : UserControl
    {
        /// <summary>
        /// Shown in txtStatus whenever a lookup, filter or sort yields no usable table. Those paths
        /// set the message and return rather than throw, so callers such as the folder loop carry
        /// on with the next file.
        /// </summary>
        private const string NO_DATA_ERROR = "No data found to plot for the given set of parameters";
        /// <summary>
        /// Static, so one flag is shared by every instance of this control. AutoGenerateChart
        /// clears it before a run, and AttempToPlotAndSave sets it once chart data is found. Only
        /// when it is set does AutoGenerateChart open the output folder at the end.
        /// </summary>
        private static bool ValidTest = false;
        /// <summary>
        /// Holds the current format descriptor between calls. GetChartDataFromSuiteFile and
        /// LoadInputDataFromDataminer load a descriptor into it before asking it for input or
        /// output data, so its results reflect the most recently loaded descriptor.
        /// </summary>
        private ReportGenerator reportGenerator = new ReportGenerator();
        /// <summary>
        /// Processed charts keyed by data source, filled by LoadDataMinerProcessedData.
        /// FilterAssignDataMinerDatasourceToGraph and LoadControlValues read the first output group
        /// of these entries. Null means nothing has been processed yet, and both readers then
        /// return null.
        /// </summary>
        private Dictionary<string, DescriptorAppliedData> outputData;
        /// <summary>
        /// Current value of each aggressor track bar, keyed by parameter name.
        /// OnTrackBarValueChanged builds a chart name from it only when its count equals the number
        /// of checked aggressors.
        /// </summary>
        private Dictionary<string, string> selectedAggressorsWithValue = new Dictionary<string, string>();
        /// <summary>
        /// Parameters from the loaded input whose runs show more than one distinct value, together
        /// with those values. Only these can act as plot discriminators or appear in the aggressor
        /// list, and their values fill the list's tooltip.
        /// </summary>
        private Dictionary<string, List<string>> allParamsWithAggMoreThanOneValFromFile = new Dictionary<string, List<string>>();
        /// <summary>
        /// Every collected parameter from the loaded input with its distinct values, limited to
        /// aggressor and victim related names when cbFilterAggInCBEnable is checked.
        /// AssignAggressorComboDataSource replaces this reference with its own dictionary rather
        /// than refilling the existing one.
        /// </summary>
        private Dictionary<string, List<string>> allParamsWithAggFromInputFile = new Dictionary<string, List<string>>();
        /// <summary>
        /// Title handed to the format descriptor when cbEnableAutoChartTitle is checked.
        /// AssignAggressorComboDataSource resets it to empty on each input load.
        /// </summary>
        private string CurrentChartTitle;
        /// <summary>
        /// Victim, aggressor and unit values, each taken from the first test run that carries the
        /// parameter. They stay empty until AssignAggressorComboDataSource runs. The auto title,
        /// the Y-limit choice and the saved file names all read them, so values from an earlier
        /// file persist until input is reloaded.
        /// </summary>
        private string CurrentVic_Tech = "";
        private string CurrentVic_Band = "";
        private string CurrentVic_Carr2_Band = "";
        private string CurrentAgg_Tech = "";
        private string CurrentAgg_Band = "";
        private string CurrentAgg2_Tech = "";
        private string CurrentAgg2_Band = "";
        private string CurrentAgg3_Tech = "";
        private string CurrentAgg3_Band = "";
        private string CurrentAgg4_Tech = "";
        private string CurrentAgg4_Band = "";
        private string CurrentUUTId = "";
        /// <summary>
        /// Set when LoadInputDataFromDataminer finds data under the empty source key.
        /// AutoGenerateChart reloads input only when this flag is false or a reload is requested.
        /// </summary>
        private bool inputDataLoaded = false;
        /// <summary>
        /// True when the loaded input has an Agg2_State parameter. In that case non-legacy plotting
        /// refuses to run until at least one discriminator or aggressor is selected; without it,
        /// plotting proceeds with no selection.
        /// </summary>
        private bool isNewFile = true;
        /// <summary>
        /// Decides where charts are saved and which folder is opened. False uses the suite file's
        /// own folder. True uses the output folder box, or the input folder when that box is empty
        /// or still reads OutputFolder. processFolderButton_Click sets it and
        /// generateChartButton_Click clears it; other entry points leave it as they find it.
        /// </summary>
        private bool IsFolderProcessMode = false;

        /// <summary>
        /// Names of every chart from the last unfiltered output lookup, in output order.
        /// AttempToPlotAndSave plots entry 0 as the main chart, then filters, plots and saves one
        /// chart for each later entry.
        /// </summary>
        private List<string> aggressorAutoSelections = new List<string>();
        /// <summary>
        /// Settings XML that the constructor reads and that each settings check box rewrites
        /// whenever it changes.
        /// </summary>
        private string ChartSetingsPath = @"C:\Talvavan\QDART\NPTConfig\3DChartsPluginSettings.xml";
        private ThreeDChartsPluginSettings chartSettings;
        /// <summary>
        /// When false, plotting still draws oGraph and saves from it but leaves the visible graph
        /// untouched. It is set through PlotOnUI.
        /// </summary>
        public bool EnablePlotOnUIInstance = true;

        /// <summary>
        /// Off-screen chart drawn from the same grid as graph. SaveChart writes only this chart's
        /// image, so saved files do not depend on EnablePlotOnUIInstance.
        /// </summary>
        Super2d3dGraphLibrary.Super2d3dGraph oGraph = new Super2d3dGraphLibrary.Super2d3dGraph();
        QC.QTMInterface.ConfigInfo configInfo = new ConfigInfo();

        public struct TestDetails
        {
            public string TestName;
            public string ParamName;
            public string LoopDetials;
            public string ParamValue;
            public string ParamLL;
            public string ParamUL;
        }

        /// <summary>
        /// Loads persisted settings, first creating a default file if none exists. Any failure
        /// falls back to a fresh ThreeDChartsPluginSettings and reports the error in txtStatus
        /// instead of failing construction.
        /// </summary>
        public Chart3DPlugin()
        {
            InitializeComponent();
            // Y limits start in automatic mode. PlotChartPointsFromDataGridView treats any text
            // containing auto, in any letter case, as "take the limit from the data".
            cbYmin.Text = "AUTO";
            cbYmax.Text = "AUTO";
            try
            {
                //Check if settings file exists, if not create one
                if (!File.Exists(ChartSetingsPath))
                {
                    // The default file is written before the read below, so the read finds a file.
                    // If writing fails, the catch supplies default settings instead.
                    XMLHandler.CreateDefaultSettingsXML(ChartSetingsPath);
                }
                //Reading Project Library from XML
                chartSettings = XMLHandler.ReadInSettingsXML(ChartSetingsPath);
            }
            catch (Exception e)
            {
                txtStatus.Text = @"Could not load or create C:\Talvavan\QDART\NPTConfig\3DChartsPluginSettings.xml file, using default settings";
                txtStatus.AppendText(e.Message);
                chartSettings = new ThreeDChartsPluginSettings();
            }

            //Update UI for Settings
            if (chartSettings.OpenFolderAfterPlot)
                cbOpenFolderAfterSave.Checked = true;
            else
                cbOpenFolderAfterSave.Checked = false;

            if (chartSettings.AutoPlot)
                cbEnableAutoPlot.Checked = true;
            else
                cbEnableAutoPlot.Checked = false;

        }

        /// <summary>
        /// Returns the control to its empty state by clearing every text field, the aggressor list
        /// and selections, the tooltip, the chart and the grid. SetPlugInConfigInfo calls it before
        /// applying saved values, so nothing from a previous configuration survives.
        /// </summary>
        public void ResetUI()
        {
            //--------Page 1 Controls---------------- //
            //added a backup testName as some tech doesn't support dll output in QSPR
            testNameTextBox.Text = "MultiRadioNoiseProfiler";
            dataSetNamecomboBox.Text = null;
            xAxisParamcomboBox.Text = null;
            yAxisParamcomboBox.Text = null;
            zAxisParamcomboBox.Text = null;
            suiteFileNameTextBox.Text = null;
            chartTitleTextBox.Text = null;
            txtStatus.Text = "";
            //Multiple Folder process controls
            inputFolderTextBox.Text = null;
            outputFolderTextBox.Text = null;
            Slice2dCheckBox.Checked = false;

            checkedListBox_Aggressors.Items.Clear();
            selectedAggressorsWithValue.Clear();

            GroupBoxAggressors.Visible = false;
            toolTip1.RemoveAll();
            ClearChart();
            graph.RefreshChart();
            ClearGrid();
        }

        /// <summary>
        /// Reads the open-folder check box from any thread. Invoke blocks until the UI thread has
        /// run the delegate, so retValue is already set when it is copied to Enabled.
        /// </summary>
        public void GetAutoFolderOpenState(out bool Enabled)
        {
            bool retValue = false;
            if (InvokeRequired)
            {
                this.Invoke(new MethodInvoker(() =>
                {
                    if (cbOpenFolderAfterSave.Checked)
                        retValue = true;
                }));
            }
            else
                retValue = cbOpenFolderAfterSave.Checked;
            Enabled = retValue;

        }

        /// <summary>
        /// Uses BeginInvoke, so when called off the UI thread it returns at once and the check box
        /// change is queued to run later on the UI thread.
        /// </summary>
        public void AutoFolderOpenState(bool Enable)
        {
            if (InvokeRequired)
            {
                this.BeginInvoke(new MethodInvoker(() =>
                {
                    cbOpenFolderAfterSave.Checked = Enable;
                }));
            }
            else
                cbOpenFolderAfterSave.Checked = Enable;
        }

        /// <summary>
        /// Appends name/value pairs at matching positions of the two lists, and SetPlugInConfigInfo
        /// pairs them back by position. TestName and the axis fields come before
        /// SuiteFileFolderName, which matters when they are restored.
        /// </summary>
        public void GetPlugInConfigInfo(ref ArrayList arrNames, ref ArrayList arrValues)
        {
            arrNames.Add("TestName"); arrValues.Add(this.testNameTextBox.Text);
            arrNames.Add("DataSetName"); arrValues.Add(dataSetNamecomboBox.Text);
            arrNames.Add("XAxisParamName"); arrValues.Add(xAxisParamcomboBox.Text);
            arrNames.Add("YAxisParamName"); arrValues.Add(yAxisParamcomboBox.Text);
            arrNames.Add("ZAxisParamName"); arrValues.Add(zAxisParamcomboBox.Text);
            arrNames.Add("SuiteFileFolderName"); arrValues.Add(suiteFileNameTextBox.Text);
            arrNames.Add("ChartTitle"); arrValues.Add(chartTitleTextBox.Text);
            arrNames.Add("InputFolder"); arrValues.Add(inputFolderTextBox.Text);
            arrNames.Add("OutputFolder"); arrValues.Add(outputFolderTextBox.Text);
        }

        /// <summary>
        /// Restores saved values by pairing each name with the value at the same index. Unknown
        /// names are skipped but still advance the index. Values are applied in list order, so the
        /// input load triggered by the suite file sees only the fields restored before it.
        /// </summary>
        public void SetPlugInConfigInfo(ArrayList arrNames, ArrayList arrValues)
        {
            ResetUI();
            int index = 0;
            foreach (string fieldName in arrNames)
            {
                switch (fieldName)
                {
                    case "TestName":
                        testNameTextBox.Text = arrValues[index].ToString();
                        break;

                    case "DataSetName":
                        dataSetNamecomboBox.Text = arrValues[index].ToString();
                        break;

                    case "XAxisParamName":
                        xAxisParamcomboBox.Text = arrValues[index].ToString();
                        break;

                    case "YAxisParamName":
                        yAxisParamcomboBox.Text = arrValues[index].ToString();
                        break;

                    case "ZAxisParamName":
                        zAxisParamcomboBox.Text = arrValues[index].ToString();
                        break;

                    case "SuiteFileFolderName":
                        suiteFileNameTextBox.Text = arrValues[index].ToString();
                        // Loading here uses the test name and axis boxes as they currently stand,
                        // which is why their entries must come earlier in the lists.
                        if (!string.IsNullOrEmpty(suiteFileNameTextBox.Text) && File.Exists(suiteFileNameTextBox.Text))
                        {
                            LoadInputDataFromDataminer(new List<string>() { suiteFileNameTextBox.Text });
                        }
                        break;

                    case "ChartTitle":
                        chartTitleTextBox.Text = arrValues[index].ToString();
                        break;
                    case "InputFolder":
                        inputFolderTextBox.Text = arrValues[index].ToString();
                        break;
                    case "OutputFolder":
                        outputFolderTextBox.Text = arrValues[index].ToString();
                        break;
                }
                index++;
            }
        }

        /// <summary>
        /// Filters through the table's DefaultView, so each call replaces the previous RowFilter on
        /// the same table. Single quotes are doubled to keep the filter expression valid. A null
        /// name becomes an empty one, which matches only rows whose ParameterName is empty. The
        /// returned table is a new copy holding only the NumValue column, in view order.
        /// </summary>
        private DataTable GetParamValuesTable(DataTable tbl, string paramName)
        {
            tbl.DefaultView.RowFilter = string.Format("ParameterName = '{0}'", (paramName ?? string.Empty).Replace("'", "''"));
            return tbl.DefaultView.ToTable(false, "NumValue");
        }

        /// <summary>
        /// This is the hook up method for UUT instances to customize alwaysplot option.
        /// If a different UUT instance sets EnableUIInstance as false then it will
        /// avoid auto plot on that instance.
        /// </summary>
        /// <param name="EnableUIInstance"></param>
        public void PlotOnUI(bool EnableUIInstance)
        {
            EnablePlotOnUIInstance = EnableUIInstance;
        }

        #region APIs to generate reports externally

        // plot chart given points, APIs for trm
        public void PlotChartPoints(ChartPointCollection chartPoints)
        {
            // Every point goes into a single series in collection order. The X, Y and Z titles
            // come from the collection, not from the UI boxes.
            Super2d3dGraphLibrary.SeriesFactory theSerie = new Super2d3dGraphLibrary.SeriesFactory();
            foreach (ChartPoint point in chartPoints)
            {
                theSerie.AddPoint(point.X, point.Y, point.Z);
            }
            graph.AutoRefresh = false;
            graph.Quality = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;
            graph.Style = Super2d3dGraphLibrary.STYLE2D3D.STYLE3D_XYZ_SURFACE;
            graph.WallsBackStyle = Super2d3dGraphLibrary.STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID;
            graph.ShowDataTable = false;
            graph.ShowValues = false;
            graph.ShowXAxis = true;
            graph.ShowYAxis = true;
            graph.ShowZAxis = true;
            graph.ShowDividersX = true;
            graph.ShowDividersZ = true;
            graph.ShowLegend = false;
            graph.SurfaceBrushStyle = new System.Drawing.SolidBrush(System.Drawing.Color.LightGreen);
            graph.SurfaceBrushMinBrightness = 30;
            graph.SeriesLineStyle = new System.Drawing.Pen[] { new System.Drawing.Pen(System.Drawing.Color.Black) };
            graph.Series = theSerie.Series;
            graph.XAxisTitle = chartPoints.XAxisTitle;
            graph.YAxisTitle = chartPoints.YAxisTitle;
            graph.ZAxisTitle = chartPoints.ZAxisTitle;
            graph.RefreshChart();
        }

        //get points from a suite file, APIs for trm
        public ChartPointCollection GetChartData(string suitelogFile, string testName, string xParamName, string yParamName, string zParamName)
        {
            // The argument checks throw inside this try, so callers never see the exception. Any
            // failure, including an empty argument or an unparsable value, writes the message to
            // txtStatus and the method returns null. When there is no data or the point counts
            // differ, it instead returns an empty collection with a status message.
            try
            {
                if (string.IsNullOrEmpty(suitelogFile)) { throw new ArgumentNullException("Suitelogfile", "Suite log file cannot be empty"); }
                if (string.IsNullOrEmpty(testName)) { throw new ArgumentNullException("testName", "testName cannot be empty"); }
                if (string.IsNullOrEmpty(xParamName)) { throw new ArgumentNullException("xParamName", "X axis paramter name cannot be empty"); }
                if (string.IsNullOrEmpty(yParamName)) { throw new ArgumentNullException("yParamName", "Y axis paramter name cannot be empty"); }
                if (string.IsNullOrEmpty(zParamName)) { throw new ArgumentNullException("zParamName", "Z axis paramter name cannot be empty"); }

                ChartPointCollection points = new ChartPointCollection();

                using (QsprConvertor qsprParse = new QsprConvertor())
                {
                    DataTable results = new DataTable();
                    List<string> testList = new List<string>();
                    testList.Add(testName);
                    List<string> results_list = new List<string>();
                    results_list.Add(xParamName);
                    results_list.Add(yParamName);
                    results_list.Add(zParamName);

                    // The result holds one row per value, with ParameterName and NumValue columns;
                    // GetParamValuesTable splits it into one column table per parameter.
                    results = qsprParse.GenerateQDMFormattedData(suitelogFile, false, testList, results_list);

                    if (results.Rows.Count > 0)
                    {
                        DataTable xCol = GetParamValuesTable(results, xParamName);
                        DataTable yCol = GetParamValuesTable(results, yParamName);
                        DataTable zCol = GetParamValuesTable(results, zParamName);

                        // Points are paired by position: the nth X, Y and Z values form one point,
                        // so all three lists must have the same length or nothing is plotted.
                        // Single.Parse uses the current culture, so the decimal separator in the
                        // log must match it.
                        if (xCol.Rows.Count == yCol.Rows.Count && xCol.Rows.Count == zCol.Rows.Count)
                        {
                            for (int paramValueIndex = 0; paramValueIndex < xCol.Rows.Count; paramValueIndex++)
                            {
                                ChartPoint chartPoint = new ChartPoint();
                                chartPoint.X = Single.Parse(xCol.Rows[paramValueIndex]["NumValue"].ToString());
                                chartPoint.Y = Single.Parse(yCol.Rows[paramValueIndex]["NumValue"].ToString());
                                chartPoint.Z = Single.Parse(zCol.Rows[paramValueIndex]["NumValue"].ToString());
                                points.Add(chartPoint);
                            }
                            points.XAxisTitle = xParamName;
                            points.YAxisTitle = yParamName;
                            points.ZAxisTitle = zParamName;
                        }
                        else
                        {
                            txtStatus.Text = "Unequal number of x, y and z data points. Chart plotting requires equal number of x, y, z data points. No chart will be plotted.";
                        }
                    }
                    else
                    {
                        txtStatus.Text = NO_DATA_ERROR;
                    }
                }
                return points;

            }
            catch (Exception ex)
            {
                txtStatus.Text = "Exception " + ex.Message;
            }

            return null;
        }

        #endregion APIs to generate reports externally

        public void AutoUpdateChartTitleTextBox(string chartTitleText)
        {
        }
        /// <summary>
        /// Entry point for automatic plotting of every chart listed in the auto-plot config CSV for
        /// one suite file. When triggered by data-logging finalization, it does nothing unless
        /// cbEnableAutoPlot is checked. Input is reloaded only on request or when none is loaded,
        /// so without reloadInputData the aggressor list and victim/aggressor fields may still
        /// describe an earlier file.
        /// </summary>
        public void AutoGenerateChart(string fileOrFolderPath, string selectedYAxisName = null, string chartTitleSuffix = null, bool reloadInputData = false, bool TriggeredByFinalizeDataLogging = false)
        {
            if (!cbEnableAutoPlot.Checked && TriggeredByFinalizeDataLogging)
            {
                return;
            }
            ClearGrid();
            ClearChart();
            ClearError();
            if ((reloadInputData || !inputDataLoaded))
            {
                if (!string.IsNullOrEmpty(fileOrFolderPath) && File.Exists(fileOrFolderPath))
                {
                    LoadInputDataFromDataminer(new List<string>() { fileOrFolderPath });
                }
            }
            // Reset before the config rows are processed. Each successful AttempToPlotAndSave sets
            // it again, and its final value decides whether the output folder is opened.
            ValidTest = false;
            suiteFileNameTextBox.Text = fileOrFolderPath;
            // Slicing is always turned off for auto plots, so FormatTableForDataView takes the
            // full 3D path unless the table is marked NoZAxisData.
            Slice2dCheckBox.Checked = false;
            try
            {
                if (File.Exists(fileOrFolderPath) || Directory.Exists(fileOrFolderPath))
                {
                    string suffixStr = "";
                    // The suffix is passed on as AttempToPlotAndSave's chartTitle argument, where
                    // it replaces the chart-name placeholder in aggressor titles. For example,
                    // suffix A becomes "_A".
                    if (!string.IsNullOrEmpty(chartTitleSuffix))
                        suffixStr += $"_{chartTitleSuffix}";

                    // The directory must exist before CreateAutoPlotConfigFile opens its
                    // FileStream, because the FileStream does not create missing folders.
                    if (!Directory.Exists(@"C:\Talvavan\QDART\NPTConfig"))
                    {
                        Directory.CreateDirectory(@"C:\Talvavan\QDART\NPTConfig");
                    }
                    if (!File.Exists(@"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv"))
                    {
                        CreateAutoPlotConfigFile();
                    }
                    if (File.Exists(@"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv"))
                    {
                        string[] plotDisc = null;
                        string[] rowFields = null;
                        string[] YmaxDesc = null;
                        // Starts with a newline so the appended entry begins on its own line even
                        // when the file's last line has no line break. If the file already ends
                        // with one, the result is an extra empty line, which the row parser later
                        // skips because it has fewer than four fields.
                        string[] newPlotDiscFromVal = new string[] { "\nPlot_Discriminators: Agg2_Tech,Agg2_Chan_ULFreq,Agg2_State,Agg3_Tech,Agg3_Chan_ULFreq,Agg3_State,Vic_NumRB,Vic_StartRB" };
                        //check if the file has a plot discriminator entry and if not then append the default one to the file
                        string[] lines = File.ReadAllLines(@"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv");
                        if (lines != null)
                        {
                            // Only lines that start with exactly this prefix, including the
                            // trailing space, count as a discriminator entry.
                            string testLine = lines.FirstOrDefault(discLine => discLine.StartsWith("Plot_Discriminators: "));
                            if (string.IsNullOrEmpty(testLine))
                            {
                                File.AppendAllLines(@"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv", newPlotDiscFromVal);
                            }
                        }
                        // Get Plot_Discriminators from the 1st Data row, Required only for the auto aggressor checkbox- multiagg tests
                        using (StreamReader sr = new StreamReader(@"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv"))
                        {
                            // The first two lines (column legend and start marker) are read and
                            // discarded, so a discriminator entry placed there is never found. The
                            // first matching line after them wins.
                            string currLine = sr.ReadLine();
                            currLine = sr.ReadLine();
                            while (sr.Peek() >= 0)
                            {
                                currLine = sr.ReadLine();
                                if (currLine.StartsWith("Plot_Discriminators: "))
                                {
                                    plotDisc = currLine.Split(',');
                                    if (plotDisc.Length > 0)
                                    {
                                        // Removes the 21-character prefix "Plot_Discriminators: "
                                        // from the first field. For example, "Plot_Discriminators:
                                        // Agg_Tech,Agg_Band" yields "Agg_Tech" and "Agg_Band".
                                        // Later fields keep any space that follows their comma.
                                        plotDisc[0] = plotDisc[0].Remove(0, 21);
                                        break;
                                    }
                                }
                            }
                        }
                        //Only for the automation, as auto plot plugin opens XML file. Only for the multiaggtests
                        if (plotDisc != null && plotDisc.Count() > 0)
                        {
                            // Checks each discriminator in the list box, but only when it is
                            // listed there and has more than one value in the loaded input; other
                            // entries are ignored. The result therefore depends on input having
                            // been loaded first.
                            foreach (var plotDisc_key_more_than_1val in plotDisc)
                            {
                                if (checkedListBox_Aggressors.Items.Contains(plotDisc_key_more_than_1val) && allParamsWithAggMoreThanOneValFromFile.ContainsKey(plotDisc_key_more_than_1val))
                                    checkedListBox_Aggressors.SetItemChecked(checkedListBox_Aggressors.Items.IndexOf(plotDisc_key_more_than_1val), true);
                            }
                        }
                        //Get Axis (X,Y and Z) from each row in NPTAutoPlotConfig.csv
                        using (StreamReader AutoPlotConfig = new StreamReader(@"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv"))
                        {
                            // Ymin and Ymax are recomputed for every row. The AUTO default applies
                            // only when no tech-specific or general entry matches.
                            string line, Ymin = "Auto", Ymax = "Auto";
                            line = AutoPlotConfig.ReadLine();//consume first plot discriminator line
                            line = AutoPlotConfig.ReadLine();
                            // Peek stops at end of file. Each remaining line is one chart
                            // definition unless it is the discriminator entry.
                            while (AutoPlotConfig.Peek() >= 0)
                            {
                                // Fresh dictionaries for each row keep one row's limits from
                                // leaking into the next. A key repeated within one row makes
                                // Dictionary.Add throw, and the outer catch then ends the whole
                                // run with an error message.
                                Dictionary<string,string> VicTechYmin = new Dictionary<string, string>();
                                Dictionary<string, string> AggTechYmin = new Dictionary<string, string>();
                                Dictionary<string, string> VicTechYmax = new Dictionary<string, string>();
                                Dictionary<string, string> AggTechYmax = new Dictionary<string, string>();

                                line = AutoPlotConfig.ReadLine();
                                if (!line.StartsWith("Plot_Discriminators: "))
                                {
                                    VicTechYmin.Clear();
                                    AggTechYmin.Clear();
                                    VicTechYmax.Clear();
                                    AggTechYmax.Clear();
                                    // Fields are data set, X, Y and Z, then the YMIN and YMAX
                                    // groups. Within a group, ';' separates entries and '='
                                    // separates key from value.
                                    rowFields = line.Split(',');
                                    foreach (var item in rowFields)
                                    {
                                        item.Trim();
                                        if (item.ToUpper().Contains("YMIN"))
                                        {
                                            var tempArray = item.Split(';');
                                            foreach (var items in tempArray)
                                            {
                                                var keyValue = items.Split('=');
                                                // A tech-specific key keeps the text after its
                                                // nine-character prefix, upper-cased:
                                                // "YMIN_VIC_GSM=-115" gives key "GSM" and value
                                                // "-115". A bare YMIN (spaces ignored) is stored as
                                                // ALLOTHERS in both the victim and the aggressor
                                                // maps.
                                                if (keyValue[0].Contains("YMIN_VIC_"))
                                                {
                                                    if (keyValue.Length > 0)
                                                        VicTechYmin.Add(keyValue[0].Substring(9).ToUpper(), keyValue[1]);
                                                }
                                                else if (keyValue[0].Replace(" ", "").ToUpper() == "YMIN")
                                                {
                                                    VicTechYmin.Add("ALLOTHERS", keyValue[1]);
                                                }
                                                if (keyValue[0].Contains("YMIN_AGG_"))
                                                {
                                                    if (keyValue.Length > 0)
                                                        AggTechYmin.Add(keyValue[0].Substring(9).ToUpper(), keyValue[1]);
                                                }
                                                else if(keyValue[0].Replace(" ", "").ToUpper() == "YMIN")
                                                {
                                                    AggTechYmin.Add("ALLOTHERS", keyValue[1]);
                                                }
                                            }
                                        }
                                        else if (item.ToUpper().Contains("YMAX"))
                                        {
                                            // Parsed the same way as the YMIN group, but for the
                                            // YMAX keys.
                                            var tempArray = item.Split(';');
                                            foreach (var items in tempArray)
                                            {
                                                var keyValue = items.Split('=');
                                                if (keyValue[0].Contains("YMAX_VIC_"))
                                                {
                                                    if (keyValue.Length > 0)
                                                        VicTechYmax.Add(keyValue[0].Substring(9).ToUpper(), keyValue[1]);
                                                }
                                                else if (keyValue[0].Replace(" ", "").ToUpper() == "YMAX")
                                                {
                                                    VicTechYmax.Add("ALLOTHERS", keyValue[1]);
                                                }
                                                if (keyValue[0].Contains("YMAX_AGG_"))
                                                {
                                                    if (keyValue.Length > 0)
                                                        AggTechYmax.Add(keyValue[0].Substring(9).ToUpper(), keyValue[1]);
                                                }
                                                else if(keyValue[0].Replace(" ", "").ToUpper() == "YMAX")
                                                {
                                                    AggTechYmax.Add("ALLOTHERS", keyValue[1]);
                                                }
                                            }
                                        }
                                    }
                                    
                                    // assigning Ymax, Ymin based on Victim tech/aggressor tech from input data. default is Victim techwise. 
                                    //expected format --> "YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80"
                                    if (VicTechYmin.ContainsKey(CurrentVic_Tech.ToUpper())) { Ymin = VicTechYmin[CurrentVic_Tech.ToUpper()]; }
                                    else if (AggTechYmin.ContainsKey(CurrentAgg_Tech.ToUpper())) { Ymin = AggTechYmin[CurrentAgg_Tech.ToUpper()]; }
                                    else if (VicTechYmin.ContainsKey("ALLOTHERS")) { Ymin = VicTechYmin["ALLOTHERS"]; }
                                    else { Ymin = "AUTO"; }
                                    // The priority for both limits is victim tech, then aggressor
                                    // tech, then the general value, then AUTO. With the default
                                    // row "YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80" and
                                    // CurrentVic_Tech GSM, Ymin is -115 and Ymax is -80; for any
                                    // other victim, Ymin is -110.
                                    if (VicTechYmax.ContainsKey(CurrentVic_Tech.ToUpper())) { Ymax = VicTechYmax[CurrentVic_Tech.ToUpper()]; }
                                    else if (AggTechYmax.ContainsKey(CurrentAgg_Tech.ToUpper())) { Ymax = AggTechYmax[CurrentAgg_Tech.ToUpper()]; }
                                    else if (VicTechYmax.ContainsKey("ALLOTHERS")) { Ymax = VicTechYmax["ALLOTHERS"]; }
                                    else { Ymax = "AUTO"; }

                                    float YminValue;
                                    float YmaxValue;
                                    // A value that does not parse as a number falls back to AUTO
                                    // here, so config rows never trigger the invalid-value message
                                    // box in PlotChartPointsFromDataGridView.
                                    if (!Single.TryParse(Ymin, out YminValue))
                                    { Ymin = "AUTO"; }
                                    if (!Single.TryParse(Ymax, out YmaxValue))
                                    { Ymax = "AUTO"; }

                                    // Rows with fewer than four fields, or with an empty data set
                                    // or axis name, are skipped silently. Every other row produces
                                    // its own chart and PNG.
                                    if (rowFields.Length >= 4 && rowFields[0].Length > 0 && rowFields[1].Length > 0
                                        && rowFields[2].Length > 0 && rowFields[3].Length > 0)
                                    {
                                        // for normal plotting, do not pass file name, let the method generate it
                                        AttempToPlotAndSave(fileOrFolderPath, testNameTextBox.Text,
                                        rowFields[0], rowFields[1], rowFields[2], rowFields[3],
                                        suffixStr, Ymin, Ymax, plotDisc);
                                    }
                                }
                            }
                        }
                    }
                    // In batch mode this check runs once per file, because
                    // processFolderButton_Click calls this method for each file when Default Plots
                    // is checked.
                    if (!IsFolderProcessMode) //single plot
                    {
                        if (Directory.Exists(Path.GetDirectoryName(fileOrFolderPath)) && ValidTest && chartSettings.OpenFolderAfterPlot)
                        {
                            //Opens Folder
                            System.Diagnostics.Process.Start(Path.GetDirectoryName(fileOrFolderPath));
                        }
                    }
                    else //batch plot
                    {
                        string batchOutputFolderPath;
                        // An empty output box, or one still holding the literal text OutputFolder,
                        // means save into the input folder. This matches the rule in
                        // AttempToPlotAndSave.
                        if (outputFolderTextBox.Text == "" || outputFolderTextBox.Text == "OutputFolder")
                        {
                            batchOutputFolderPath = inputFolderTextBox.Text;
                        }
                        else
                        {
                            batchOutputFolderPath = outputFolderTextBox.Text;
                        }
                        if (Directory.Exists(batchOutputFolderPath) && ValidTest && chartSettings.OpenFolderAfterPlot)
                        {
                            //Opens Folder
                            System.Diagnostics.Process.Start(batchOutputFolderPath);
                        }
                    }
                }
                else
                {
                    txtStatus.Text = "Invalid suite path specified";
                }

            }
            catch (Exception ex)
            {
                // Any exception from config parsing or plotting stops the remaining rows for this
                // file and puts the message in txtStatus.
                txtStatus.Text = "There was an error in generating chart: " + ex.Message;
            }
        }

        /// <summary>
        /// Plots one config row and saves it as a PNG. For multi-aggressor data it then saves one
        /// more PNG per additional aggressor combination. Returns whether GetChartDataFromSuiteFile
        /// found data; nothing is saved when it did not.
        /// </summary>
        private bool AttempToPlotAndSave(string fileOrFolderPath, string testName, String dataSetName, String xAxisParamName,
            String yAxisParamName, String zAxisParamName, String chartTitle, String sYmin, String sYmax, string[] aggressors = null)
        {
            // In folder mode the output folder is created on demand. In single mode the suite
            // file's own folder is used and must already exist.
            string batchOutputFolderPath;
            if (!IsFolderProcessMode) //single plot
            {
                batchOutputFolderPath = Path.GetDirectoryName(fileOrFolderPath);
            }
            else
            {
                if (outputFolderTextBox.Text == "" || outputFolderTextBox.Text == "OutputFolder")
                    batchOutputFolderPath = inputFolderTextBox.Text;
                else
                {
                    if (!Directory.Exists(outputFolderTextBox.Text))
                    {
                        System.IO.Directory.CreateDirectory(outputFolderTextBox.Text);
                    }
                    batchOutputFolderPath = outputFolderTextBox.Text;
                }
            }
            ClearGrid();
            String saveFileName;
            // Keeps the incoming suffix, because chartTitle is overwritten below while the suffix
            // is still needed to name each aggressor chart.
            string filterString = chartTitle;//used to save the file later(for reference and discrimitive plots)
            // Uses the test name box rather than the testName argument. In non-legacy mode this
            // call also refreshes aggressorAutoSelections, which the branches below depend on.
            bool dataFound = GetChartDataFromSuiteFile(fileOrFolderPath, testNameTextBox.Text,
                                                       dataSetName, xAxisParamName, yAxisParamName,
                                                       zAxisParamName, aggressors);
            if (dataFound)
            {
                if (aggressors != null && aggressorAutoSelections.Count > 0)
                {
                    // The first combination's name becomes the title, with its placeholder
                    // (including both spaces) replaced by the suffix. With suffix "_A",
                    // "MultiDimensionChart  0 : P=1" becomes "_A : P=1".
                    chartTitle = aggressorAutoSelections[0].Replace("MultiDimensionChart  0", filterString);
                }
                ValidTest = true;
                // Data set names containing Reference are labelled as a reference scan and any
                // other name as an NPT scan, in both the title and the file name.
                if (dataSetName.Contains("Reference"))
                {
                    chartTitle += ": Agg_State=RefScan :";
                }
                else
                {
                    chartTitle += ": Agg_State=NPTScan :";
                }
                // oGraph is always drawn because SaveChart reads its image. The visible graph is
                // drawn only when this instance allows it.
                PlotChartPointsFromDataGridView(ref oGraph, xAxisParamName, yAxisParamName, zAxisParamName, sYmin, sYmax, chartTitle);
                if (EnablePlotOnUIInstance)
                {
                    PlotChartPointsFromDataGridView(ref graph, xAxisParamName, yAxisParamName, zAxisParamName, sYmin, sYmax, chartTitle);
                }
                string Aggstr = "";
                // Builds the technology segment of the file name. An empty band is contained in
                // every string, so it yields the tech alone. Tech LTE with band B3 gives
                // "_LTE_B3_", while band LTE or an empty band gives "_LTE_". With no aggressor
                // tech, the segment is just "_".
                if (string.IsNullOrEmpty(CurrentAgg_Tech))
                {
                    Aggstr = "_";
                }
                else if (CurrentAgg_Tech.Contains(CurrentAgg_Band))
                {
                    Aggstr = "_" + CurrentAgg_Tech + "_";
                }
                else
                {
                    Aggstr = "_" + CurrentAgg_Tech + "_" + CurrentAgg_Band + "_";
                }
                string Vicstr = "";
                // Built the same way for the victim but without a leading underscore, followed by
                // the second-carrier band when there is one. Tech LTE, band B1 and carrier-2 band
                // B3 give "LTE_B1_B3_".
                if (string.IsNullOrEmpty(CurrentVic_Tech))
                {
                    Vicstr = "";
                }
                else if (CurrentVic_Tech.Contains(CurrentVic_Band))
                {
                    Vicstr = CurrentVic_Tech + "_";
                }
                else
                {
                    Vicstr = CurrentVic_Tech + "_" + CurrentVic_Band + "_";
                }
                if (!string.IsNullOrEmpty(CurrentVic_Carr2_Band))
                {
                    Vicstr = Vicstr + CurrentVic_Carr2_Band + "_";
                }

                // For example, file run1.xml with aggressor segment "_LTE_B3_", victim segment
                // "LTE_B1_" and Y parameter Vic_RxAGC in a noise data set gives
                // run1_LTE_B3_LTE_B1_AggState=NPTScan_Vic_RxAGC.png. Without an aggressor tech,
                // the name uses RefScan_ or SelfDesense_ instead.
                if (dataSetName.Contains("Reference"))
                {
                    if (CurrentAgg_Tech == "")
                    {
                        saveFileName = Path.Combine(batchOutputFolderPath, Path.GetFileNameWithoutExtension(fileOrFolderPath) + Aggstr + Vicstr + "RefScan_" + yAxisParamName + ".png");
                    }
                    else
                    {
                        saveFileName = Path.Combine(batchOutputFolderPath, Path.GetFileNameWithoutExtension(fileOrFolderPath) + Aggstr + Vicstr + "AggState=RefScan_" + yAxisParamName + ".png");
                    }
                }
                else
                {
                    if (CurrentAgg_Tech == "")
                    {
                        saveFileName = Path.Combine(batchOutputFolderPath, Path.GetFileNameWithoutExtension(fileOrFolderPath) + Aggstr + Vicstr + "SelfDesense_" + yAxisParamName + ".png");
                    }
                    else
                    {
                        saveFileName = Path.Combine(batchOutputFolderPath, Path.GetFileNameWithoutExtension(fileOrFolderPath) + Aggstr + Vicstr + "AggState=NPTScan_" + yAxisParamName + ".png");
                    }
                }
                SaveChart(saveFileName);

                // Entry 0 was plotted above. Each remaining combination is looked up by its full
                // name, then sorted, plotted and saved under a name that embeds the combination.
                if (aggressors != null && aggressorAutoSelections.Count > 0)
                {
                    DataTable SelectedAggCombo = null;
                    for (int i = 1; i < aggressorAutoSelections.Count; i++)
                    {
                        SelectedAggCombo = FilterAssignDataMinerDatasourceToGraph(aggressorAutoSelections[i]);
                        DataTable sortedData = new DataTable();
                        try
                        {
                            // The sort mirrors the one in GetChartDataFromSuiteFile. Any
                            // exception, such as a missing table, leaves sortedData as an empty
                            // table, so that combination is skipped without a message.
                            if (SelectedAggCombo.Rows.Count == 1)
                            {
                                SelectedAggCombo.Rows[0][0] = "-1";  //if only 1 row, changing first row name to minimum value, so it can be sorted later
                            }
                            double result;
                            List<double> SortCols = new List<double>();
                            foreach (DataColumn col in SelectedAggCombo.Columns)
                            {
                                if (double.TryParse(col.ColumnName, out result))
                                {
                                    SortCols.Add(result);
                                }
                            }
                            SortCols.Sort();
                            for (int j = 1; j < SortCols.Count; j++)
                            {
                                SelectedAggCombo.Columns[SortCols[j - 1].ToString()].SetOrdinal(j);
                            }
                            SortCols.Clear();
                            foreach (DataRow row in SelectedAggCombo.Rows)
                            {
                                if (double.TryParse(row[0].ToString(), out result))
                                {
                                    SortCols.Add(result);
                                }
                            }
                            SortCols.Sort();
                            sortedData = SelectedAggCombo.Clone();
                            for (int SortedValue = 0; SortedValue < SortCols.Count; SortedValue++)
                            {
                                foreach (DataRow row in SelectedAggCombo.Rows)
                                {
                                    if (row[0].ToString() == SortCols[SortedValue].ToString())
                                    {
                                        sortedData.ImportRow(row);
                                    }
                                }
                            }
                        }
                        catch (Exception) { }

                        if (sortedData != null)
                        {
                            if (sortedData.Columns.Count > 0 && sortedData.Rows.Count > 0)
                            {
                                ClearGrid();
                                FormatTableForDataView(sortedData);
                                ClearChart();
                                ValidTest = true;
                                string temp = "";
                                temp = aggressorAutoSelections[i].Replace("MultiDimensionChart  0", filterString);
                                if (dataSetName.Contains("Reference"))
                                {
                                    chartTitle = temp + ": Agg_State=RefScan :";
                                }
                                else
                                {
                                    chartTitle = temp + ": Agg_State=NPTScan :";
                                }
                                PlotChartPointsFromDataGridView(ref oGraph, xAxisParamName, yAxisParamName, zAxisParamName, sYmin, sYmax, chartTitle);
                                if (EnablePlotOnUIInstance)
                                {
                                    PlotChartPointsFromDataGridView(ref graph, xAxisParamName, yAxisParamName, zAxisParamName, sYmin, sYmax, chartTitle);
                                }
                                Aggstr = "";
                                if (string.IsNullOrEmpty(CurrentAgg_Tech))
                                {
                                    Aggstr = "_";
                                }
                                else if (CurrentAgg_Tech.Contains(CurrentAgg_Band))
                                {
                                    Aggstr = "_" + CurrentAgg_Tech + "_";
                                }
                                else
                                {
                                    Aggstr = "_" + CurrentAgg_Tech + "_" + CurrentAgg_Band + "_";
                                }
                                Vicstr = "";
                                if (string.IsNullOrEmpty(CurrentVic_Tech))
                                {
                                    Vicstr = "";
                                }
                                else if (CurrentVic_Tech.Contains(CurrentVic_Band))
                                {
                                    Vicstr = CurrentVic_Tech + "_";
                                }
                                else
                                {
                                    Vicstr = CurrentVic_Tech + "_" + CurrentVic_Band + "_";
                                }
                                // Colons in the combination name become underscores because ':' is
                                // not allowed in Windows file names; the chart title keeps them.
                                temp = temp.Replace(":", "_");
                                if (dataSetName.Contains("Reference"))
                                {
                                    saveFileName = Path.Combine(batchOutputFolderPath, Path.GetFileNameWithoutExtension(fileOrFolderPath) + Aggstr + Vicstr + "AggState=RefScan" + temp.Trim() + "_" + yAxisParamName + ".png");
                                }
                                else
                                {
                                    saveFileName = Path.Combine(batchOutputFolderPath, Path.GetFileNameWithoutExtension(fileOrFolderPath) + Aggstr + Vicstr + "AggState=NPTScan" + temp.Trim() + "_" + yAxisParamName + ".png");
                                }
                                SaveChart(saveFileName);
                            }
                        }
                        else
                        {
                            PrintError(NO_DATA_ERROR);
                        }
                    }
                }
            }
            return dataFound;
        }

        /// <summary>
        /// Manual plotting for one suite file using the axis boxes. The Y parameter is the one
        /// named by selectedYAxisName when the Y box contains it, otherwise the first entry of a
        /// comma-separated list, otherwise the box text unchanged. Errors, including empty required
        /// fields that make GetChartDataFromSuiteFile throw, end up in txtStatus.
        /// </summary>
        public void GenerateChart(string fileOrFolderPath, string selectedYAxisName = null, string chartTitleSuffix = null)
        {
            ClearGrid();
            ClearChart();
            ClearError();
            ChartPointCollection points = new ChartPointCollection();
            try
            {
                if (File.Exists(fileOrFolderPath) || Directory.Exists(fileOrFolderPath))
                {
                    String yAxisParam = this.yAxisParamcomboBox.Text;
                    if (!string.IsNullOrEmpty(this.yAxisParamcomboBox.Text))
                    {
                        if (!string.IsNullOrEmpty(selectedYAxisName))
                        {
                            if (this.yAxisParamcomboBox.Text.Contains(selectedYAxisName))
                            {
                                yAxisParam = selectedYAxisName;
                            }
                        }
                        else if (this.yAxisParamcomboBox.Text.Contains(","))
                        {
                            yAxisParam = yAxisParamcomboBox.Text.Split(',')[0];
                        }
                        string chartTitle = "";
                        GetChartDataFromSuiteFile(fileOrFolderPath, testNameTextBox.Text, dataSetNamecomboBox.Text, xAxisParamcomboBox.Text, yAxisParam, zAxisParamcomboBox.Text);
                        // Fewer than two grid columns means there is at most one column of values.
                        // The data is then read again with X and Z swapped, so the other parameter
                        // spreads along the columns, and the axis titles are swapped to match.
                        if (dataGridView1.Columns.Count < 2)
                        {
                            ClearGrid();
                            GetChartDataFromSuiteFile(fileOrFolderPath, testNameTextBox.Text, dataSetNamecomboBox.Text, zAxisParamcomboBox.Text, yAxisParam, xAxisParamcomboBox.Text);
                            if (EnablePlotOnUIInstance)
                            {
                                PlotChartPointsFromDataGridView(ref graph, zAxisParamcomboBox.Text, yAxisParam, xAxisParamcomboBox.Text, cbYmin.Text, cbYmax.Text, chartTitle);
                            }
                            PlotChartPointsFromDataGridView(ref oGraph, zAxisParamcomboBox.Text, yAxisParam, xAxisParamcomboBox.Text, cbYmin.Text, cbYmax.Text, chartTitle);
                        }
                        else
                        {
                            if (EnablePlotOnUIInstance)
                            {
                                PlotChartPointsFromDataGridView(ref graph, xAxisParamcomboBox.Text, yAxisParam, zAxisParamcomboBox.Text, cbYmin.Text, cbYmax.Text, chartTitle);
                            }
                            PlotChartPointsFromDataGridView(ref oGraph, xAxisParamcomboBox.Text, yAxisParam, zAxisParamcomboBox.Text, cbYmin.Text, cbYmax.Text, chartTitle);
                        }
                    }
                    else
                    {
                        graph.RefreshChart();
                        txtStatus.Text = "No Y axis specified";
                    }
                }
                else
                {
                    graph.RefreshChart();
                    txtStatus.Text = "Invalid suite path specified";
                }
            }
            catch (Exception ex)
            {
                graph.RefreshChart();
                txtStatus.Text = "There was an error in generating chart: " + ex.Message;
            }
        }

        /// <summary>
        /// Reset clears only the visible chart; oGraph keeps its last data until it is plotted
        /// again.
        /// </summary>
        private void ClearChart()
        {
            graph.Reset(true);
            graph.RefreshChart();
        }

        /// <summary>
        /// Empties the shared grid and restores its sizing and alignment. Every plot path rebuilds
        /// the grid from scratch, so old rows or columns must not remain.
        /// </summary>
        private void ClearGrid()
        {
            dataGridView1.Columns.Clear();
            dataGridView1.Rows.Clear();
            dataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            dataGridView1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dataGridView1.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
        }

        /// <summary>
        /// Clears the technology label and every control inside the aggressor group, including
        /// PanelAggressors itself; CreateDynamicAggressorTrackBars adds the panel back.
        /// </summary>
        private void ClearAggressorTracBar()
        {
            lblTech.Text = "";
            if (GroupBoxAggressors.Controls != null)
                GroupBoxAggressors.Controls.Clear();
        }

        /// <summary>
        /// Manual plotting switches back to single-file mode, so later auto plots use the suite
        /// file's folder until folder processing sets the mode again.
        /// </summary>
        private void generateChartButton_Click(object sender, EventArgs e)
        {
            String suiteLogFile = this.suiteFileNameTextBox.Text;

            SetFolderProcessMode(false);

            GenerateChart(suiteLogFile, null);
        }

       

        /// <summary>
        /// Fills dataGridView1 with X values as columns, Z values as rows and Y values in the
        /// cells, and returns false with a status message when there is nothing to show. An empty
        /// suite path, test name, X name or Y name throws ArgumentNullException. Z may be empty,
        /// which gives a 2D grid. Legacy mode reads the suite log directly; otherwise the
        /// ReportGenerator pipeline runs and the aggressor track bars are rebuilt.
        /// </summary>
        public bool GetChartDataFromSuiteFile(string suitelogFile, string testName, string dataSetName,string xParamName, string yParamName,string zParamName, string[] aggressors = null)
        {
            if (string.IsNullOrEmpty(suitelogFile)) { throw new ArgumentNullException("Suitelogfile", "Suite log file cannot be empty"); }
            if (string.IsNullOrEmpty(testName)) { throw new ArgumentNullException("testName", "testName cannot be empty"); }
            if (string.IsNullOrEmpty(xParamName)) { throw new ArgumentNullException("xParamName", "X axis paramter name cannot be empty"); }
            if (string.IsNullOrEmpty(yParamName)) { throw new ArgumentNullException("yParamName", "Y axis paramter name cannot be empty"); }

            if (checkBox1.Checked)
            {
                using (QsprConvertor qsprParse = new QsprConvertor())
                {
                    DataTable results = new DataTable();
                    List<string> testList = new List<string>();
                    // With a data set name, the converter is told to append collection names, and
                    // the test is requested as "<test>__<data set>", for example
                    // MultiRadioNoiseProfiler__MEASUREMENTS: Noise Profiler.
                    string TestNameWithSuffixDataSetName = testName;
                    if (!string.IsNullOrEmpty(dataSetName))
                    {
                        qsprParse.AppendDataSetCollectionName = true;
                        TestNameWithSuffixDataSetName = TestNameWithSuffixDataSetName + "__" + dataSetName;
                    }

                    testList.Add(TestNameWithSuffixDataSetName);
                    List<string> results_list = new List<string>();
                    results_list.Add(xParamName);
                    results_list.Add(yParamName);
                    if (!string.IsNullOrEmpty(zParamName))
                    {
                        results_list.Add(zParamName);
                    }
                    results = qsprParse.GenerateQDMFormattedData(suitelogFile, false, testList, results_list);

                    if (results.Rows.Count > 0)
                    {
                        DataTable xCol = GetParamValuesTable(results, xParamName);
                        DataTable yCol = GetParamValuesTable(results, yParamName);
                        DataTable zCol = GetParamValuesTable(results, zParamName);

                        // Missing X or Y values end the legacy path with false before the grid is
                        // touched.
                        if (xCol.Rows.Count == 0 || yCol.Rows.Count == 0)
                        {
                            txtStatus.Text = "No data found to plot for the given set of parameters.Check Params.";
                            return false;
                        }

                        // Both maps turn a value into its grid index, so each distinct X gets one
                        // column and each distinct Z one row. For example, points (100,-90,1),
                        // (200,-85,1) and (100,-92,2) give columns 100 and 200, rows 1 and 2, and
                        // cells -90 and -85 in row 1, then -92 and an empty cell in row 2. A
                        // repeated (X, Z) pair overwrites the earlier Y.
                        Dictionary<float, int> zList = new Dictionary<float, int>();
                        Dictionary<float, int> xList = new Dictionary<float, int>();
                        if (xCol.Rows.Count == yCol.Rows.Count)
                        {
                            for (int paramValueIndex = 0; paramValueIndex < xCol.Rows.Count; paramValueIndex++)
                            {
                                float x = Single.Parse(xCol.Rows[paramValueIndex]["NumValue"].ToString());
                                float y = Single.Parse(yCol.Rows[paramValueIndex]["NumValue"].ToString());
                                float z = 0;
                                // Without Z data every point gets z = 0, so all points fall into a
                                // single row headed 2D.
                                if (zCol.Rows.Count > 0) { z = Single.Parse(zCol.Rows[paramValueIndex]["NumValue"].ToString()); }
                                // When slicing, a point is kept only if z.ToString() equals the
                                // text box exactly, so the text "1.0" does not match z = 1.
                                if (Slice2dCheckBox.Checked == false || (Slice2dCheckBox.Checked == true && Slice2DTextBox.Text == z.ToString()))
                                {
                                    if (!xList.ContainsKey(x))
                                    {
                                        DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
                                        column.Name = x.ToString();
                                        column.DataPropertyName = x.ToString();
                                        column.HeaderText = x.ToString();
                                        column.FillWeight = 1;
                                        column.SortMode = DataGridViewColumnSortMode.NotSortable;
                                        xList.Add(x, dataGridView1.Columns.Add(column));
                                    }
                                    if (!zList.ContainsKey(z))
                                    {
                                        if (zCol.Rows.Count == 0) //2d plots
                                        {
                                            DataGridViewRow row = new DataGridViewRow();
                                            row.HeaderCell.Value = "2D";
                                            zList.Add(0, dataGridView1.Rows.Add(row));
                                        }
                                        else
                                        {
                                            DataGridViewRow row = new DataGridViewRow();
                                            row.HeaderCell.Value = z.ToString();
                                            zList.Add(z, dataGridView1.Rows.Add(row));
                                        }
                                    }
                                    dataGridView1.Rows[zList[z]].Cells[xList[x]].Value = y;
                                }
                            }
                        }
                        else
                        {
                            // Unequal X and Y counts throw rather than return false, so
                            // GenerateChart shows this text through its catch.
                            throw new Exception("Unequal number of x and y data points. Chart plotting requires equal number of x, y data points. No chart will be plotted. Verify x,y param names");
                        }
                    }
                    else
                    {
                        txtStatus.Text = "No data found to plot for the given set of parameters.Check Test Name";
                        return false;
                    }
                }
            }
            else
            {
                // In the non-legacy path, the selected parameters are passed as discriminators to
                // the format descriptor, each with the marker value "1".
                Dictionary<string, string> selectedParams = new Dictionary<string, string>();
                selectedAggressorsWithValue.Clear();
                if (aggressors != null && checkedListBox_Aggressors.CheckedItems != null)
                {
                    foreach (var plot_attribute_key in aggressors)
                    {
                        // A plot discriminator is used only when the loaded input has it with more
                        // than one value. Checked list items are added on top, each name once.
                        if (allParamsWithAggFromInputFile != null && allParamsWithAggFromInputFile.Count > 0 && allParamsWithAggFromInputFile.ContainsKey(plot_attribute_key) && allParamsWithAggMoreThanOneValFromFile.ContainsKey(plot_attribute_key))
                        {
                            selectedParams.Add(plot_attribute_key, "1"); //this will be filtered by dataminer using regex
                        }
                    }
                }
                if (checkedListBox_Aggressors.CheckedItems != null && checkedListBox_Aggressors.CheckedItems.Count > 0)
                {
                    for (int i = 0; i < checkedListBox_Aggressors.CheckedItems.Count; i++)
                    {
                        if (!selectedParams.ContainsKey(checkedListBox_Aggressors.CheckedItems[i].ToString()))
                        {
                            selectedParams.Add(checkedListBox_Aggressors.CheckedItems[i].ToString(), "1");
                        }
                    }
                }

                //Scenarios for having only non aggressor related data in input file
                if (((isNewFile) && (selectedParams.Count > 0)) || !isNewFile)
                {
                    String chartTitle = "";
                    if (cbEnableAutoChartTitle.Checked)//Auto chart Title
                    {
                        // This title goes into the format descriptor. It is CurrentChartTitle when
                        // auto title is on, otherwise the title box text.
                        chartTitle = CurrentChartTitle;
                    }
                    else
                    {
                        chartTitle = chartTitleTextBox.Text;
                    }
                    // Building and loading a new descriptor and then regenerating output replaces
                    // outputData, so later track-bar lookups refer to the new charts.
                    var format = reportGenerator.CreateDynamicFormatDescriptor(xParamName, yParamName, testName, chartTitle, zParamName, selectedParams, "MultiDimension");
                    reportGenerator.ReloadFormatDescriptor(format, "");
                    LoadDataMinerProcessedData();

                    // The unfiltered lookup returns the first chart's table and also resets
                    // aggressorAutoSelections to every chart name, which AttempToPlotAndSave
                    // relies on.
                    DataTable tblDm = FilterAssignDataMinerDatasourceToGraph("");

                    // sort dataset before processing
                    DataTable sortedData = new DataTable();
                    // A null table makes the first access throw, which lands in the catch and
                    // returns false.
                    try
                    {
                        if (tblDm.Rows.Count == 1)
                        {
                            tblDm.Rows[0][0] = "-1";//if only 1 row, changing first row name to minimum value, so it can be sorted later
                        }

                        List<double> SortCols = new List<double>();
                        foreach (DataColumn col in tblDm.Columns)
                        {
                            double result;
                            if (double.TryParse(col.ColumnName, out result))
                            {
                                SortCols.Add(result);
                            }
                        }
                        SortCols.Sort();

                        // Places numeric column names in ascending order from position 1 onward
                        // and leaves position 0, the Z label column, alone. For example, "
                        // ",300,100,200 becomes " ",100,200,300; the largest value needs no move
                        // because it ends up last.
                        for (int i = 1; i < SortCols.Count; i++)
                        {
                            tblDm.Columns[SortCols[i - 1].ToString()].SetOrdinal(i);
                        }

                        SortCols.Clear();
                        foreach (DataRow row in tblDm.Rows)
                        {
                            double result;
                            if (double.TryParse(row[0].ToString(), out result))
                            {
                                SortCols.Add(result);
                            }
                        }
                        // Rows are then rebuilt in ascending order of their first cell. A row
                        // whose first cell is not numeric is left out of the sorted copy.
                        SortCols.Sort();

                        sortedData = tblDm.Clone();
                        for (int i = 0; i < SortCols.Count; i++)
                        {
                            foreach (DataRow row in tblDm.Rows)
                            {
                                if (row[0].ToString() == SortCols[i].ToString())
                                {
                                    sortedData.ImportRow(row);
                                }
                            }
                        }
                    }
                    catch (Exception)
                    {
                        return false;
                    }

                    if (sortedData != null)
                    {
                        bool dataViewCreated = FormatTableForDataView(sortedData);

                        if (dataViewCreated)
                        {
                            // The track bars are created on the UI thread. Off that thread,
                            // BeginInvoke queues the work, so the bars are built after this method
                            // returns.
                            if (InvokeRequired)
                            {
                                this.BeginInvoke(new MethodInvoker(() =>
                                {
                                    CreateDynamicAggressorTrackBars();
                                }));
                            }
                            else
                            {
                                CreateDynamicAggressorTrackBars();
                            }

                            // Lists the first value of each Agg*_Tech parameter, one per line. For
                            // example, Agg_Tech:LTE appears with Agg2_Tech:GSM on the next line.
                            if (allParamsWithAggFromInputFile != null && allParamsWithAggFromInputFile.Count > 0)
                            {
                                lblTech.Text = "";
                                StringBuilder techBuilder = new StringBuilder();
                                foreach (var techKey in allParamsWithAggFromInputFile)
                                {
                                    if (techKey.Key.StartsWith("Agg") && techKey.Key.EndsWith("_Tech") && techKey.Value != null)
                                    {
                                        if (techBuilder.Length > 0)
                                        {
                                            techBuilder.Append("\n" + techKey.Key + ":" + techKey.Value.First());
                                        }
                                        else
                                        {
                                            techBuilder.Append(techKey.Key + ":" + techKey.Value.First());
                                        }
                                    }
                                }
                                if (techBuilder.Length > 0)
                                {
                                    lblTech.Text = techBuilder.ToString();
                                }
                            }
                        }
                        else
                        {
                            ClearAggressorTracBar();
                        }
                    }
                    else
                    {
                        PrintError(NO_DATA_ERROR);
                        ClearAggressorTracBar();
                        return false;
                    }
                }
                else
                {
                    PrintError("Please select aggressors to process and plot charts");
                    ClearAggressorTracBar();
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Copies a processed output table into the grid. Each row's first value becomes its row
        /// header and the remaining values become cells. A column named by a single space is not
        /// added to the grid. Returns false only for a null or empty table.
        /// </summary>
        private bool FormatTableForDataView(DataTable tblDm)
        {
            bool isValid = true;
            if (tblDm != null)
            {
                if (tblDm.Rows.Count > 0 && tblDm.Columns.Count > 0)
                {
                    for (int i = 0; i < tblDm.Columns.Count; i++)
                    {
                        if (tblDm.Columns[i].ColumnName != " ")
                        {
                            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
                            column.Name = tblDm.Columns[i].ColumnName;
                            dataGridView1.Columns.Add(column);
                        }
                    }
                    DataRow[] row = tblDm.Select();
                    // The full 3D path copies every row. The NoZAxisData namespace marks a table
                    // without Z data, and such a table goes to the other branch.
                    if (Slice2dCheckBox.Checked == false && tblDm.Namespace != "NoZAxisData")//2d and 3d plots
                    {
                        for (int i = 0; i < row.Count(); i++)
                        {

                            DataGridViewRow datarow = new DataGridViewRow();//column 0-indexed
                            object[] values = new object[row[i].ItemArray.Count() - 1];//Remove 1 column (first column, used for Z axis title)
                            datarow.HeaderCell.Value = row[i].ItemArray[0].ToString();//First column, used for Z axis title
                            for (int j = 0; j < row[i].ItemArray.Count() - 1; j++)//-1 so that, array won't index out of bound
                            {
                                values[j] = row[i].ItemArray[j + 1].ToString();
                            }
                            datarow.CreateCells(dataGridView1, values);
                            dataGridView1.Rows.Add(datarow);
                        }
                    }
                    else //slicing 3D plot from 2d, if checkBox is checked or Namespace valid, for 2d plots
                    {
                        for (int i = 0; i < tblDm.Rows.Count; i++)
                        {
                            // Slice mode copies only the first row whose first cell equals the
                            // slice text. An empty slice text copies nothing, which leaves an
                            // empty grid while the method still returns true.
                            if (Slice2dCheckBox.Checked)
                            {
                                if ((string.IsNullOrEmpty(Slice2DTextBox.Text)) || (tblDm.Rows[i][0].ToString() != Slice2DTextBox.Text))
                                {
                                    continue;
                                }
                                else
                                {
                                    DataGridViewRow datarow = new DataGridViewRow();//column 0-indexed
                                    object[] values = new object[tblDm.Rows[i].ItemArray.Count() - 1];//Remove 1 column (first column, used for Z axis title)
                                    datarow.HeaderCell.Value = tblDm.Rows[i].ItemArray[0].ToString();//First column, used for Z axis title
                                    for (int j = 0; j < tblDm.Rows[i].ItemArray.Count() - 1; j++)//-1 so that, array won't index out of bound
                                    {
                                        values[j] = tblDm.Rows[i].ItemArray[j + 1].ToString();
                                    }
                                    datarow.CreateCells(dataGridView1, values);
                                    dataGridView1.Rows.Add(datarow);
                                    break;//found the row break the loop
                                }
                            }
                            else if (tblDm.Namespace == "NoZAxisData")//2d plots
                            {
                                tblDm.Rows[i][0] = "2D";//only for 2d data in 3d plotter, Z Axis always labelled as 2d regardless
                                DataGridViewRow datarow = new DataGridViewRow();//column 0-indexed
                                object[] values = new object[tblDm.Rows[i].ItemArray.Count() - 1];//Remove 1 column (first column, used for Z axis title)
                                datarow.HeaderCell.Value = tblDm.Rows[i].ItemArray[0].ToString();//First column, used for Z axis title
                                for (int j = 0; j < tblDm.Rows[i].ItemArray.Count() - 1; j++)//-1 so that, array won't index out of bound
                                {
                                    values[j] = tblDm.Rows[i].ItemArray[j + 1].ToString();
                                }
                                datarow.CreateCells(dataGridView1, values);
                                dataGridView1.Rows.Add(datarow);
                                break;//found the row break the loop
                            }
                        }
                    }
                }
                else
                {
                    PrintError(NO_DATA_ERROR);
                    isValid = false;
                }
            }
            else
            {
                PrintError(NO_DATA_ERROR);
                isValid = false;
            }
            if (dataGridView1 == null)
            {
                isValid = false;
            }
            return isValid;
        }

        /// <summary>
        /// Builds one track bar per checked aggressor, up to six, placed left to right in
        /// PanelAggressors. Each bar steps through that aggressor's values, its label shows the
        /// current value, and its starting value is recorded in selectedAggressorsWithValue.
        /// </summary>
        private void CreateDynamicAggressorTrackBars()
        {
            int aggControlWidth = 93;
            int aggControlLeft = 3;
            int aggControlTop = 15;
            int aggControlMax = 10;
            int aggControlMin = 0;
            int aggControlValue = 0;
            int maxAggressors = 0;

            if (checkedListBox_Aggressors.CheckedItems != null && checkedListBox_Aggressors.CheckedItems.Count > 0)
            {
                maxAggressors = checkedListBox_Aggressors.CheckedItems.Count;
                if (maxAggressors > 6)
                    maxAggressors = 6;
                GroupBoxAggressors.Visible = true;
            }
            else
            {
                GroupBoxAggressors.Visible = false;
            }
            string[] updatedValues = null;
            // Both containers are emptied so that bars from a previous file do not remain.
            PanelAggressors.Controls.Clear();
            GroupBoxAggressors.Controls.Clear();

            for (int i = 0; i < maxAggressors; i++)
            {
                updatedValues = LoadControlValues(checkedListBox_Aggressors.CheckedItems[i].ToString());
                // For each bar, the header sits at the top offset, the bar 17 pixels lower, and
                // the value label 60 pixels lower and 40 pixels to the right. Adding the controls
                // to PanelAggressors later moves them out of graph and into the panel.
                Label label = new Label() { Top = aggControlTop + 60, Left = aggControlLeft + 40, Parent = graph, Width = 60, Height = 14, AutoSize = true };
                Label labelHeader = new Label() { Top = aggControlTop, Left = aggControlLeft, Parent = graph, Text = checkedListBox_Aggressors.CheckedItems[i].ToString(), Width = 70, Height = 15, AutoSize = true };
                // The Tag carries the value label and the value list, so OnTrackBarValueChanged
                // can update the label without another lookup.
                Tuple<Label, string[]> labelData = new Tuple<Label, string[]>(label, updatedValues);

                TrackBar trackBar = new TrackBar()
                {
                    Top = aggControlTop + 17,
                    Left = aggControlLeft,
                    Width = aggControlWidth,
                    Height = 35,
                    Name = checkedListBox_Aggressors.CheckedItems[i].ToString(),
                    Tag = labelData,
                    Minimum = aggControlMin,
                    Maximum = aggControlMax,
                    Value = aggControlValue,
                    Parent = graph,
                    AutoSize = false
                };
                trackBar.ValueChanged += OnTrackBarValueChanged;
                // With values, the range becomes 0 to count-1 and the first value is selected;
                // values {ON, OFF} give range 0..1 starting at ON. Without values, the bar keeps
                // 0..10 and no entry is recorded. Dictionary.Add throws on a repeated name, so the
                // dictionary must be cleared before a rebuild, as GetChartDataFromSuiteFile does.
                if (updatedValues != null && updatedValues.Count() > 0)
                {
                    trackBar.Minimum = 0;
                    trackBar.Maximum = updatedValues.Count() - 1;
                    label.Text = updatedValues[trackBar.Value];
                    selectedAggressorsWithValue.Add(trackBar.Name, updatedValues[0]);
                }
                PanelAggressors.Controls.Add(trackBar);
                PanelAggressors.Controls.Add(label);
                PanelAggressors.Controls.Add(labelHeader);
                GroupBoxAggressors.Controls.Add(PanelAggressors);

                // Each bar occupies its width plus a 5-pixel gap, so the left positions are 3,
                // 101, 199 and so on.
                aggControlLeft = aggControlLeft + aggControlWidth + 5;
            }
        }

        /// <summary>
        /// Returns the distinct values recorded for one discriminator in the first output group of
        /// the empty-key source. Returns null when anything on that path is missing or the list is
        /// empty.
        /// </summary>
        private string[] LoadControlValues(string aggressorText)
        {
            string[] values = null;
            List<string> selections = new List<string>();
            if (outputData != null
                && outputData.ContainsKey("")
                && outputData[""].OutputGroupSetList != null
                && outputData[""].OutputGroupSetList.Count > 0
                && outputData[""].OutputGroupSetList[0].OutputGroupList != null
                && outputData[""].OutputGroupSetList[0].OutputGroupList.Count > 0
                && outputData[""].OutputGroupSetList[0].OutputGroupList[0].OutputDataList != null
                && outputData[""].OutputGroupSetList[0].OutputGroupList[0].OutputDataList.Count > 0)
            {
                var discValList = outputData[""].OutputGroupSetList[0].OutputGroupList[0].ChartLevelDiscriminatorValues;
                if (discValList != null && outputData[""].OutputGroupSetList[0].OutputGroupList[0].ChartLevelDiscriminatorValues.ContainsKey(aggressorText))
                {
                    selections = outputData[""].OutputGroupSetList[0].OutputGroupList[0].ChartLevelDiscriminatorValues[aggressorText];
                    if (selections != null && selections.Count > 0)
                    {
                        values = selections.ToArray();
                    }
                }
            }
            return values;
        }

        /// <summary>
        /// Updates the selection for the moved bar. Once every checked aggressor has a value, it
        /// plots the matching chart on the visible graph only; nothing is saved. With more than six
        /// checked aggressors only six bars exist, so the counts never match and a prompt is shown
        /// instead.
        /// </summary>
        private void OnTrackBarValueChanged(object sender, EventArgs e)
        {
            TrackBar obj = (TrackBar)sender;
            string selectedLabelValue = string.Empty;

            if (obj != null && obj.Tag != null && ((Tuple<Label, string[]>)obj.Tag).Item2 != null)
            {
                Tuple<Label, string[]> labelDetails = (Tuple<Label, string[]>)obj.Tag;
                Label label = labelDetails.Item1;
                // Value indexes the list stored in Tag. It stays in range because the bar's
                // maximum was set to the list length minus one.
                label.Text = labelDetails.Item2[obj.Value];
                selectedLabelValue = label.Text;
                if (selectedAggressorsWithValue != null)
                {
                    if (!selectedAggressorsWithValue.ContainsKey(obj.Name))
                    {
                        selectedAggressorsWithValue.Add(obj.Name, selectedLabelValue);
                    }
                    else
                    {
                        selectedAggressorsWithValue[obj.Name] = selectedLabelValue;
                    }
                }
                if (selectedAggressorsWithValue.Count == checkedListBox_Aggressors.CheckedItems.Count)
                {
                    // The name must appear as a substring of a stored chart name, for example
                    // "Agg2_State=ON : Vic_NumRB=50".
                    string chartName = FormatChartNameFromAggressorSelection();
                    if (!string.IsNullOrEmpty(chartName))
                    {
                        DataTable tblDm = FilterAssignDataMinerDatasourceToGraph(chartName);

                        // sort dataset before processing
                        DataTable sortedData = new DataTable();
                        // Same sort as in GetChartDataFromSuiteFile. A missing table throws here
                        // and shows the no-data message.
                        try
                        {
                            if (tblDm.Rows.Count == 1)
                            {
                                tblDm.Rows[0][0] = "-1";//if only 1 row, changing first row name to minimum value, so it can be sorted later
                            }

                            List<double> SortCols = new List<double>();
                            foreach (DataColumn col in tblDm.Columns)
                            {
                                double result;
                                if (double.TryParse(col.ColumnName, out result))
                                {
                                    SortCols.Add(result);
                                }
                            }
                            SortCols.Sort();

                            for (int i = 1; i < SortCols.Count; i++)
                            {
                                tblDm.Columns[SortCols[i - 1].ToString()].SetOrdinal(i);
                            }

                            SortCols.Clear();
                            foreach (DataRow row in tblDm.Rows)
                            {
                                double result;
                                if (double.TryParse(row[0].ToString(), out result))
                                {
                                    SortCols.Add(result);
                                }
                            }
                            SortCols.Sort();

                            sortedData = tblDm.Clone();
                            for (int i = 0; i < SortCols.Count; i++)
                            {
                                foreach (DataRow row in tblDm.Rows)
                                {
                                    if (row[0].ToString() == SortCols[i].ToString())
                                    {
                                        sortedData.ImportRow(row);
                                    }
                                }
                            }
                        }
                        catch (Exception)
                        {
                            PrintError(NO_DATA_ERROR);
                        }

                        if (sortedData != null)
                        {
                            if (sortedData.Columns.Count > 0 && sortedData.Rows.Count > 0)
                            {
                                ClearGrid();
                                FormatTableForDataView(sortedData);
                                ClearChart();
                                // Uses the axis names and Y limits from the boxes, not those of
                                // the config row that produced the chart.
                                PlotChartPointsFromDataGridView(ref graph, xAxisParamcomboBox.Text, yAxisParamcomboBox.Text, zAxisParamcomboBox.Text, cbYmin.Text, cbYmax.Text);
                            }
                        }
                        else
                        {
                            PrintError(NO_DATA_ERROR);
                        }
                    }
                    else
                    {
                        PrintError(NO_DATA_ERROR);
                    }
                }
                else
                {
                    txtStatus.Text = "Please select required aggressor combinations and regenerate chart";
                }
            }
        }

        /// <summary>
        /// Runs the loaded descriptor over the loaded source data. It must follow
        /// ReloadFormatDescriptor so the new discriminators apply.
        /// </summary>
        private void LoadDataMinerProcessedData()
        {
            outputData = reportGenerator.GenerateOutputData(false);
        }

        /// <summary>
        /// With an empty filter, returns the first chart's table and resets aggressorAutoSelections
        /// to every chart name. Otherwise, returns the table of the first chart whose name contains
        /// the filter. When several sources qualify, the last one processed wins. Returns null when
        /// nothing matches.
        /// </summary>
        private DataTable FilterAssignDataMinerDatasourceToGraph(string filterString = "")
        {
            DataTable tblDm = null;
            if (outputData != null)
            {
                foreach (KeyValuePair<string, DescriptorAppliedData> kvp in outputData)
                {
                    if (kvp.Value != null
                        && kvp.Value.OutputGroupSetList != null
                        && kvp.Value.OutputGroupSetList.Count > 0
                        && kvp.Value.OutputGroupSetList[0].OutputGroupList != null
                        && kvp.Value.OutputGroupSetList[0].OutputGroupList.Count > 0
                        && kvp.Value.OutputGroupSetList[0].OutputGroupList[0].OutputDataList != null
                        && kvp.Value.OutputGroupSetList[0].OutputGroupList[0].OutputDataList.Count > 0)
                    {
                        if (string.IsNullOrEmpty(filterString))
                        {
                            if (kvp.Value.OutputGroupSetList[0].OutputGroupList[0].OutputDataList[0] is MultiDimensionData)
                            {
                                tblDm = (kvp.Value.OutputGroupSetList[0].OutputGroupList[0].OutputDataList[0] as MultiDimensionData).DataTbl;
                            }
                            aggressorAutoSelections.Clear();
                            // Each entry is cast to MultiDimensionData to read its name, so every
                            // output in the list must be of that type.
                            aggressorAutoSelections = kvp.Value.OutputGroupSetList[0].OutputGroupList[0].OutputDataList.Select(multiD => (multiD as MultiDimensionData).Name).ToList<string>();
                        }
                        else
                        {
                            var outputDataList = kvp.Value.OutputGroupSetList[0].OutputGroupList[0].OutputDataList;
                            List<OutputData> filteredOutput = outputDataList.FindAll(multiD => (multiD as MultiDimensionData).Name.Contains(filterString));
                            if (filteredOutput != null && filteredOutput.Count > 0)
                            {
                                tblDm = (filteredOutput.First() as MultiDimensionData).DataTbl;
                            }
                        }
                    }
                }
            }
            return tblDm;
        }

        /// <summary>
        /// Joins name=value pairs with " : "; {Agg2_State: ON, Vic_NumRB: 50} gives "Agg2_State=ON
        /// : Vic_NumRB=50". The result is empty when nothing is selected. Pairs follow the
        /// dictionary's enumeration order, and that order must match the stored chart names for the
        /// substring lookup to succeed.
        /// </summary>
        private string FormatChartNameFromAggressorSelection()
        {
            string chartName = string.Empty;
            string[] chartsparams = new string[selectedAggressorsWithValue.Count];
            if (selectedAggressorsWithValue != null && selectedAggressorsWithValue.Count > 0)
            {
                int i = 0;
                foreach (KeyValuePair<string, string> kvp in selectedAggressorsWithValue)
                {
                    chartsparams[i] = kvp.Key + "=" + kvp.Value;
                    i++;
                }
                chartName = string.Join(" : ", chartsparams);
            }
            return chartName;
        }

        /// <summary>
        /// Configures and draws one chart from the current grid. The ref parameter shares the name
        /// of the graph field, so inside this method graph means whichever chart was passed in, the
        /// visible one or oGraph. Axis ranges come from the grid: X from column headers, Y from
        /// cell values and Z from row headers.
        /// </summary>
        private void PlotChartPointsFromDataGridView(ref Super2d3dGraphLibrary.Super2d3dGraph graph,
            String xAxisParamName, String yAxisParamName, String ZaxisParamName, String sYmin, String sYmax,
                                                String chartTitle = null)
        {
            graph.AutoRefresh = false;
            graph.LicenseeIdentifier = "YOUR_LICENSEE_ID";
            graph.BackStyle = Super2d3dGraphLibrary.STYLEBACKGROUND.STYLEBACKGROUND_SOLID;
            graph.WallsBackStyle = Super2d3dGraphLibrary.STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID;
            graph.WallsBackColorPrincipal = System.Drawing.Color.White;
            graph.ShowDataTable = false;
            graph.ShowValues = false;
            graph.ShowLegend = false;
            graph.SurfaceGradientType = Super2d3dGraphLibrary.SURFACE_GRADIENT_TYPE.TWO_COLORS_HUE_GRADIENT;
            graph.SurfaceGradientHueStart = new Super2d3dGraphLibrary.HsbColorUtil(0, 0.5, 1);
            graph.SurfaceGradientHueEnd = new Super2d3dGraphLibrary.HsbColorUtil(360, 0.5, 1);
            graph.SetAllSeriesLineStyle(new Pen(Color.Black));
            graph.Quality = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            graph.Height = 750;
            graph.Width = 1100;

            float min = 0;
            float max = 0;

            graph.ShowXAxis = true;
            graph.XAxisLabelsRotated = true;
            graph.XAxisTitle = "X Axis (" + xAxisParamName + ")";
            graph.XAxisNumericFormat = "N1";
            graph.XAxisScaleMode = Super2d3dGraphLibrary.SCALEMODE.SCALEMODE_FIXED;
            GetMinAndMaxForXAxis(out min, out max);
            graph.XAxisScaleMinimum = min;
            graph.XAxisScaleMaximum = max;
            // X dividers match the number of columns up to a cap of 12. The Z dividers below
            // follow the same rule for rows.
            if (dataGridView1.Columns.Count > 12)
            {
                graph.XAxisDividersCount = 12;
            }
            else
            {
                graph.XAxisDividersCount = dataGridView1.Columns.Count;
            }

            graph.ShowYAxis = true;
            graph.YAxisTitle = "Y-Axis (" + yAxisParamName + ")";
            graph.YAxisNumericFormat = "N1";
            graph.YAxisScaleMode = Super2d3dGraphLibrary.SCALEMODE.SCALEMODE_FIXED;
            GetMinAndMaxForYAxis(out min, out max);
            float YminValue;
            // A limit is automatic when its text contains auto in any case. The automatic maximum
            // adds 1 to the largest Y, so cells from -95 to -80 give a scale of -95 to -79.
            // Unparsable text shows a message box and returns before the data, title and refresh
            // are applied, so the chart keeps its previous content.
            if (sYmin.ToLower().Contains("auto"))
            {
                graph.YAxisScaleMinimum = min;
            }
            else if (Single.TryParse(sYmin, out YminValue))
            {
                graph.YAxisScaleMinimum = YminValue;
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("Please enter a valid value for Y min or select AUTO");
                return;
            }
            float YmaxValue;
            if (sYmax.ToLower().Contains("auto"))
            {
                graph.YAxisScaleMaximum = max + 1;
            }
            else if (Single.TryParse(sYmax, out YmaxValue))
            {
                graph.YAxisScaleMaximum = YmaxValue;
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("Please enter a valid value for Y max or select AUTO");
                return;
            }

            graph.ShowZAxis = true;
            graph.ZAxisLabelsRotated = true;
            graph.ZAxisTitle = "Z-Axis (" + ZaxisParamName + ")";
            graph.ZAxisNumericFormat = "N1";
            graph.ZAxisScaleMode = Super2d3dGraphLibrary.SCALEMODE.SCALEMODE_FIXED;
            // A 2D grid's only row header is 2D, which does not parse, so the Z range stays at 0
            // to 0.
            GetMinAndMaxForZAxis(out min, out max);
            graph.ZAxisScaleMinimum = min;
            graph.ZAxisScaleMaximum = max;
            graph.ZAxisDividersCount = dataGridView1.Rows.Count > 12 ? 12 : dataGridView1.Rows.Count;

            graph.ShowDividersX = true;
            graph.ShowDividersZ = true;

            // Rows and columns without a header value are dropped before binding, so every
            // remaining row and column has a coordinate.
            RemoveExtraRowsAndColumns();

            graph.HotSpotsEnabled = true;

            graph.DataSource = dataGridView1;
            // One row or none is drawn as a line chart; two or more rows become a surface.
            if (IsData2D())
            {
                graph.Style = Super2d3dGraphLibrary.STYLE2D3D.STYLE3D_XYZ_LINE;
            }
            else
            {
                graph.Style = Super2d3dGraphLibrary.STYLE2D3D.STYLE3D_XYZ_SURFACE;
            }
            // Selects the headers-and-cells scheme, which fits how every path lays out the grid.
            graph.DataSourceMode = Super2d3dGraphLibrary.DATASOURCE_SCHEME.XZ_HEADERS_Y_CELLS;

            //Auto Chart Title formating logic
            if (cbEnableAutoChartTitle.Checked)
            {
                // Each auto-title piece is prepended, so the final text reads unit ID, then Agg4
                // down to Agg tech and band, then victim tech and band, then the incoming title. A
                // piece is skipped when the title already names it, and a band equal to its tech
                // is skipped. Unit SN1, Agg_Tech LTE with band B3, and Vic_Tech and Vic_Band both
                // GSM give "SN1  Agg_Tech=LTE (Band B3)  Vic_Tech=GSM" followed by the incoming
                // title.
                if (string.IsNullOrEmpty(chartTitle))
                {
                    chartTitle = "";
                }
                // Logic to Avoid adding duplicate value to chart title, for e.g: Vic_Band(if Vic_Band==Vic_Tech, no need to add, Vic_Band data is available from tech)
                if (!(CurrentVic_Band.Equals("")) && (!chartTitle.Contains("Vic_Band")) && (!(CurrentVic_Band.Equals(CurrentVic_Tech))))
                {
                    chartTitle = " (Band " + CurrentVic_Band + ") " + chartTitle;
                }
                if (!(CurrentVic_Tech.Equals("")) && (!chartTitle.Contains("Vic_Tech")))
                {
                    chartTitle = " Vic_Tech=" + CurrentVic_Tech + chartTitle;
                }
                if (!(CurrentAgg_Band.Equals("")) && (!chartTitle.Contains("Agg_Band")) && (!(CurrentAgg_Band.Equals(CurrentAgg_Tech))))
                {
                    chartTitle = " (Band " + CurrentAgg_Band + ") " + chartTitle;
                }
                if (!(CurrentAgg_Tech.Equals("")) && (!chartTitle.Contains("Agg_Tech")))
                {
                    chartTitle = " Agg_Tech=" + CurrentAgg_Tech + chartTitle;
                }
                if (!(CurrentAgg2_Band.Equals("")) && (!chartTitle.Contains("Agg2_Band")) && (!(CurrentAgg2_Band.Equals(CurrentAgg2_Tech))))
                {
                    chartTitle = " (Band " + CurrentAgg2_Band + " )" + chartTitle;
                }
                if (!(CurrentAgg2_Tech.Equals("")) && (!chartTitle.Contains("Agg2_Tech")))
                {
                    chartTitle = " Agg2_Tech=" + CurrentAgg2_Tech + chartTitle;
                }
                if (!(CurrentAgg3_Band.Equals("")) && (!chartTitle.Contains("Agg3_Band")) && (!(CurrentAgg3_Band.Equals(CurrentAgg3_Tech))))
                {
                    chartTitle = " (Band " + CurrentAgg3_Band + ") " + chartTitle;
                }
                if (!(CurrentAgg3_Tech.Equals("")) && (!chartTitle.Contains("Agg3_Tech")))
                {
                    chartTitle = " Agg3_Tech=" + CurrentAgg3_Tech + chartTitle;
                }
                if (!(CurrentAgg4_Band.Equals("")) && (!chartTitle.Contains("Agg4_Band")) && (!(CurrentAgg4_Band.Equals(CurrentAgg4_Tech))))
                {
                    chartTitle = " (Band " + CurrentAgg4_Band + ") " + chartTitle;
                }
                if (!(CurrentAgg4_Tech.Equals("")) && (!chartTitle.Contains("Agg4_Tech")))
                {
                    chartTitle = " Agg4_Tech=" + CurrentAgg4_Tech + chartTitle;
                }
                if (!(CurrentUUTId.Equals("")))
                {
                    chartTitle = CurrentUUTId + " " + chartTitle;
                }
            }
            else if (string.IsNullOrEmpty(chartTitle))
            {
                if (!string.IsNullOrEmpty(chartTitleTextBox.Text))
                {
                    chartTitle = chartTitleTextBox.Text;
                }
                else
                {
                    chartTitle = "";
                }
            }
            Font fontCT = new Font("Times New Roman", 13, FontStyle.Bold);
            // Titles longer than 150 characters drop from 13 to 10 point.
            if (chartTitle.Length > 150) { fontCT = new Font("Times New Roman", 10, FontStyle.Bold); }
            graph.TitleFont = fontCT;
            graph.Title = chartTitle;

            graph.RefreshChart();
        }

        /// <summary>
        /// Counts grid rows only: zero rows or one row is treated as 2D.
        /// </summary>
        private bool IsData2D()
        {
            if (dataGridView1.Rows.Count > 1) { return false; }
            return true;
        }

        /// <summary>
        /// Collects the indexes first and then removes from the highest down, so earlier removals
        /// do not shift the indexes still to be removed.
        /// </summary>
        private void RemoveExtraRowsAndColumns()
        {
            List<int> rowIndexArray = new List<int>();
            for (int i = 0; i < dataGridView1.Rows.Count; i++)
            {
                if (dataGridView1.Rows[i].HeaderCell.Value == null)
                {
                    rowIndexArray.Add(i);
                }
            }
            List<int> colIndexArray = new List<int>();
            for (int i = 0; i < dataGridView1.Columns.Count; i++)
            {
                if (dataGridView1.Columns[i].HeaderCell.Value == null)
                {
                    colIndexArray.Add(i);
                }
            }
            for (int i = rowIndexArray.Count - 1; i >= 0; i--)
            {
                dataGridView1.Rows.RemoveAt(rowIndexArray[i]);
            }
            for (int i = colIndexArray.Count - 1; i >= 0; i--)
            {
                dataGridView1.Columns.RemoveAt(colIndexArray[i]);
            }
        }

        /// <summary>
        /// The X range comes from column header text. Headers that do not parse as numbers are
        /// ignored.
        /// </summary>
        private void GetMinAndMaxForXAxis(out float min, out float max)
        {
            min = 0;
            max = 0;
            List<float> values = new List<float>();
            for (int i = 0; i < dataGridView1.Columns.Count; i++)
            {
                float result = 0;
                if ((dataGridView1.Columns[i].HeaderText != null) && (float.TryParse(dataGridView1.Columns[i].HeaderText, out result)))
                {
                    values.Add(result);
                }
            }
            GetMinAndMax(values, out min, out max);
        }

        /// <summary>
        /// The Y range comes from every grid cell whose value parses as a number. Empty cells are
        /// skipped.
        /// </summary>
        private void GetMinAndMaxForYAxis(out float min, out float max)
        {
            min = 0;
            max = 0;
            List<float> values = new List<float>();
            for (int i = 0; i < dataGridView1.Rows.Count; i++)
            {
                for (int j = 0; j < dataGridView1.Columns.Count; j++)
                {
                    float result = 0;
                    if ((dataGridView1.Rows[i].Cells[j].Value != null) && (float.TryParse(dataGridView1.Rows[i].Cells[j].Value.ToString(), out result)))
                    {
                        values.Add(result);
                    }
                }
            }
            GetMinAndMax(values, out min, out max);
        }

        private void GetMinAndMaxForZAxis(out float min, out float max)
        {
            min = 0;
            max = 0;
            List<float> values = new List<float>();
            for (int i = 0; i < dataGridView1.Rows.Count; i++)
            {
                float result = 0;
                if (dataGridView1.Rows[i].HeaderCell.Value != null && Single.TryParse(dataGridView1.Rows[i].HeaderCell.Value.ToString(), out result))
                {
                    values.Add(result);
                }
            }
            GetMinAndMax(values, out min, out max);
        }

        /// <summary>
        /// A single pass keeps the smallest and largest value, and an empty list leaves both at 0.
        /// For example, 3, -1, 7 gives -1 and 7.
        /// </summary>
        private void GetMinAndMax(List<float> values, out float min, out float max)
        {
            min = 0;
            max = 0;
            bool isFirst = true;
            foreach (var f in values)
            {
                float val = f;
                if (isFirst)
                {
                    min = max = val;
                    isFirst = false;
                }
                else if (val < min)
                    min = val;
                else if (val > max)
                    max = val;
            }
        }

        /// <summary>
        /// Builds the grid from a folder of CSV files instead of a suite log. Each file is one
        /// column, keyed by the text between '@' and the next '_' in its name. Each distinct Freq
        /// value is one row, and each cell holds that row's average RSSI. Throws when the folder is
        /// missing or a file name lacks that pattern.
        /// </summary>
        public void GetChartDataFromCsvToDataTable(string csvFolder)
        {
            if (Directory.Exists(csvFolder))
            {
                DirectoryInfo d = new DirectoryInfo(csvFolder);
                Dictionary<float, int> zList = new Dictionary<float, int>();
                Dictionary<string, int> xList = new Dictionary<string, int>();
                foreach (var file in d.GetFiles("*.csv"))
                {
                    string xKey = GetBTFreq(file.Name);
                    if (!xList.ContainsKey(xKey))
                    {
                        xList.Add(xKey, dataGridView1.Columns.Add(xKey, xKey));
                    }
                    DataTable tbl = GetDataTableFromCsv(file.FullName, true);

                    //calculate the average of all RSSI columns and add it as a single column
                    AverageRSSI(ref tbl);

                    foreach (DataRow row in tbl.Rows)
                    {
                        // Freq and AVG_RSSI are parsed with float.Parse, so an empty or
                        // non-numeric value throws and stops the whole folder.
                        float z = float.Parse(row["Freq"].ToString());
                        if (!zList.ContainsKey(z))
                        {
                            DataGridViewRow newrow = new DataGridViewRow();
                            newrow.HeaderCell.Value = z.ToString();
                            zList.Add(z, dataGridView1.Rows.Add(newrow));
                        }
                        float y = float.Parse(row["AVG_RSSI"].ToString());
                        dataGridView1.Rows[zList[z]].Cells[xList[xKey]].Value = y;
                    }
                }
            }
            else { throw new Exception("csv folder doesn't exist"); }
        }

        /// <summary>
        /// Adds AVG_RSSI and fills it with the mean of every parsable value in columns whose name
        /// contains RSSI; -70 and -74 give -72. The new column matches that test too, but it is
        /// still empty while a row is summed, so it is never counted. A row with no parsable RSSI
        /// value divides 0 by 0, which in float arithmetic gives NaN.
        /// </summary>
        private void AverageRSSI(ref DataTable dt)
        {
            if (dt != null)
            {
                //added new col to dt
                DataColumn column = new DataColumn("AVG_RSSI");
                dt.Columns.Add(column);

                foreach (DataRow row in dt.Rows)
                {
                    float sum = 0;
                    int count = 0;
                    foreach (DataColumn col in dt.Columns)
                    {
                        if (col.ColumnName.Contains("RSSI"))
                        {
                            float result = 0;
                            if (float.TryParse(row[col].ToString(), out result))
                            {
                                count++;
                                sum += result;
                            }
                        }
                    }
                    row["AVG_RSSI"] = sum / count;
                }
            }
        }

        private string GetBTFreq(string fileName)
        {
            string[] temp = fileName.Split('@');
            if (temp.Length == 2)
            {
                string[] temp1 = temp[1].Split('_');
                if (temp1.Length > 1)
                    return temp1[0];
                else
                    throw new Exception("Bad file name" + fileName);
            }
            else
            { throw new Exception("Bad file name" + fileName); }
        }

        /// <summary>
        /// Reads one CSV through the Jet OLE DB text driver, with the folder as the data source and
        /// the file name as the table. Names containing square brackets are refused because the
        /// name is placed inside brackets in the query. HDR=Yes makes the first line the column
        /// names.
        /// </summary>
        private DataTable GetDataTableFromCsv(string path, bool isFirstRowHeader)
        {
            var header = isFirstRowHeader ? "Yes" : "No";

            string pathOnly = Path.GetDirectoryName(path);
            string fileName = Path.GetFileName(path);

            if (fileName.IndexOfAny(new char[] { '[', ']' }) >= 0)
            { throw new Exception("Bad file name" + fileName); }

            var sql = @"SELECT * FROM [" + fileName + "]";

            OleDbConnectionStringBuilder connectionBuilder = new OleDbConnectionStringBuilder();
            connectionBuilder.Provider = "Microsoft.Jet.OLEDB.4.0";
            connectionBuilder.DataSource = pathOnly;
            connectionBuilder["Extended Properties"] = "Text;HDR=" + header;

            using (OleDbConnection connection =
                        new OleDbConnection(connectionBuilder.ConnectionString))
            using (OleDbCommand command = new OleDbCommand(sql, connection))
            using (OleDbDataAdapter adapter = new OleDbDataAdapter(command))
            {
                DataTable dataTable = new DataTable();
                dataTable.Locale = CultureInfo.CurrentCulture;
                adapter.Fill(dataTable);
                return dataTable;
            }
        }

        #region Button and check box events region

        /// <summary>
        /// Redraws the visible chart from the grid as it stands, so new Y limits can be applied
        /// without reading the file again.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            try
            {
                ClearChart();
                PlotChartPointsFromDataGridView(ref graph, xAxisParamcomboBox.Text, yAxisParamcomboBox.Text, zAxisParamcomboBox.Text, cbYmin.Text, cbYmax.Text);
            }
            catch (Exception ex) { System.Windows.Forms.MessageBox.Show("There was an error in redrawing chart: " + ex.Message); }
        }

        /// <summary>
        /// Picking a file loads its input straight away, which refreshes the aggressor list and the
        /// victim/aggressor fields before any plot.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            OpenFileDialog ofd = new OpenFileDialog();
            ofd.Filter = "Suite log files (*.xml)|*.xml";
            if (ofd.ShowDialog() == DialogResult.OK)
            {
                suiteFileNameTextBox.Text = ofd.FileName;
                if (!string.IsNullOrEmpty(suiteFileNameTextBox.Text) && File.Exists(suiteFileNameTextBox.Text))
                {
                    LoadInputDataFromDataminer(new List<string>() { suiteFileNameTextBox.Text });
                }
            }
        }

        private void browseInputFolderButton_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog browserDlg = new FolderBrowserDialog();
            if (browserDlg.ShowDialog() == DialogResult.OK)
            {
                inputFolderTextBox.Text = browserDlg.SelectedPath;
            }
        }

        private void browseOutputFolderButton_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog browserDlg = new FolderBrowserDialog();
            if (browserDlg.ShowDialog() == DialogResult.OK)
            {
                outputFolderTextBox.Text = browserDlg.SelectedPath;
            }
        }

        /// <summary>
        /// Rebuilds the aggressor list and related state from one input data set. For every
        /// parameter in every run of the named test, it collects the distinct values and captures
        /// the first value of each victim, aggressor and unit field. Parameters with more than one
        /// value become list items and discriminator candidates.
        /// </summary>
        private void AssignAggressorComboDataSource(InputData inputDataFromDataminer, string testName)
        {
            this.checkedListBox_Aggressors.DataBindings.Clear();
            this.checkedListBox_Aggressors.Items.Clear();
            this.selectedAggressorsWithValue.Clear();
            this.checkedListBox_Aggressors.Refresh();
            CurrentVic_Tech = "";
            CurrentVic_Band = "";
            CurrentVic_Carr2_Band = "";
            CurrentAgg_Tech = "";
            CurrentAgg_Band = "";
            CurrentAgg2_Tech = "";
            CurrentAgg2_Band = "";
            CurrentAgg3_Tech = "";
            CurrentAgg3_Band = "";
            CurrentAgg4_Tech = "";
            CurrentAgg4_Band = "";
            CurrentUUTId = "";
            CurrentChartTitle = "";
            if (inputDataFromDataminer != null)
            {
                // Only the first unit's serial number is used, and it ends up in the auto title.
                UnitInformation unitInfo = inputDataFromDataminer.UnitInfoDict[0];
                CurrentUUTId = unitInfo.SerialNumber;
                var testInfoLists = inputDataFromDataminer.TestInfoDict != null && inputDataFromDataminer.TestInfoDict.ContainsKey(testName) ? inputDataFromDataminer.TestInfoDict[testName].TestRunsList : null;
                Dictionary<string, List<string>> allParamValues = new Dictionary<string, List<string>>();
                if (testInfoLists != null && testInfoLists.Count > 0)
                {
                    foreach (var tstRunInfo in testInfoLists)
                    {
                        foreach (KeyValuePair<string, ParamInfo> paramVal in tstRunInfo.ParamsDict)
                        {
                            if (!allParamValues.ContainsKey(paramVal.Key))
                            {
                                // With the filter on, only aggressor and victim related names are
                                // collected: any name starting with Agg, or containing StartRB,
                                // NumRB, Vic_Band, Vic_Tech or Vic_Carr2. A value is its string
                                // form when present, otherwise the numeric value as text.
                                if (cbFilterAggInCBEnable.Checked == false || ((paramVal.Key.StartsWith("Agg")) || paramVal.Key.Contains("StartRB") || paramVal.Key.Contains("NumRB") || paramVal.Key.Contains("Vic_Band") || paramVal.Key.Contains("Vic_Tech") || paramVal.Key.Contains("Vic_Carr2")))
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    List<string> values = new List<string>();
                                    if (pInfo != null)
                                    {
                                        values.Add(!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                        allParamValues.Add(paramVal.Key, values);
                                    }
                                }
                                // These captures happen only while a name has not yet been
                                // collected, and each keeps its first value. Later runs with
                                // another value do not change the title fields.
                                if (paramVal.Key == "Vic_Tech" && CurrentVic_Tech == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentVic_Tech = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Vic_Band" && CurrentVic_Band == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentVic_Band = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Vic_Carr2_Band" && CurrentVic_Carr2_Band == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentVic_Carr2_Band = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Agg_Tech" && CurrentAgg_Tech == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentAgg_Tech = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Agg_Band" && CurrentAgg_Band == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentAgg_Band = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Agg2_Tech" && CurrentAgg2_Tech == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentAgg2_Tech = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Agg2_Band" && CurrentAgg2_Band == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentAgg2_Band = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Agg3_Tech" && CurrentAgg3_Tech == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentAgg3_Tech = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Agg3_Band" && CurrentAgg3_Band == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentAgg3_Band = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Agg4_Tech" && CurrentAgg4_Tech == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentAgg4_Tech = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                                if (paramVal.Key == "Agg4_Band" && CurrentAgg4_Band == "")
                                {
                                    ParamInfo pInfo = paramVal.Value;
                                    CurrentAgg4_Band = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                }
                            }
                            else
                            {
                                // Later runs add only new values, so each list holds distinct
                                // values in first-seen order.
                                ParamInfo pInfo = paramVal.Value;
                                if (pInfo != null)
                                {
                                    string val = (!string.IsNullOrEmpty(pInfo.StrVal) ? pInfo.StrVal : pInfo.Val.ToString());
                                    if (!allParamValues[paramVal.Key].Contains(val))
                                    {
                                        allParamValues[paramVal.Key].Add(val);
                                    }
                                }
                            }
                        }
                    }

                    allParamsWithAggMoreThanOneValFromFile.Clear();
                    allParamsWithAggFromInputFile.Clear();
                    // The query is deferred. It runs when enumerated below, after the assignment,
                    // over the same dictionary and in that dictionary's order.
                    var aggTechWithMoreThanOneVal = from multiParamVal in allParamValues
                                                    where multiParamVal.Value.Count() > 1
                                                    select multiParamVal;
                    allParamsWithAggFromInputFile = allParamValues;
                    // The presence of Agg2_State decides isNewFile, which
                    // GetChartDataFromSuiteFile uses to require a selection.
                    if (!allParamValues.ContainsKey("Agg2_State"))
                    {
                        isNewFile = false;
                        //Scenarios for having only non aggressor related data in input file
                    }
                    else
                    {
                        isNewFile = true;
                    }
                    if (aggTechWithMoreThanOneVal != null)
                    {
                        foreach (KeyValuePair<string, List<string>> techKey in aggTechWithMoreThanOneVal)
                        {
                            if (!checkedListBox_Aggressors.Items.Contains(techKey.Key))
                            {
                                checkedListBox_Aggressors.Items.Add(techKey.Key);
                            }
                            allParamsWithAggMoreThanOneValFromFile.Add(techKey.Key, techKey.Value);
                        }
                    }
                }
                else { PrintError("There is no matching data, Please verify Axis ID's and Test Name match the file"); return; }
            }
            else { PrintError("There is no matching data, Please verify Axis ID's and Test Name match the file"); }
        }

        private void PrintError(string message)
        {
            txtStatus.Text = message;
        }

        private void ClearError()
        {
            txtStatus.Text = string.Empty;
        }
        #endregion

        #region XML open file and save region

        /// <summary>
        /// Processes every .xml file in the input folder and its subfolders. With Default Plots
        /// checked, each file goes through AutoGenerateChart with a forced reload. Otherwise, each
        /// file is loaded and every comma-separated Y parameter is plotted with GenerateChart and
        /// saved. Folder mode stays on afterwards.
        /// </summary>
        private void processFolderButton_Click(object sender, EventArgs e)
        {
            SetFolderProcessMode(true);
            if (Directory.Exists(inputFolderTextBox.Text))//check if folder is valid
            {
                string[] folderFiles = Directory.GetFiles(inputFolderTextBox.Text, "*.xml", SearchOption.AllDirectories);//all xml files within and below specified folder
                if (folderFiles.Length > 0)
                {
                    if (cbFolderDefaultPlots.Checked)//use default axis plots (check AutoPlotConfig.scv for details)
                    {
                        foreach (string file in folderFiles)
                        {
                            AutoGenerateChart(file, null, null, true);//refresh inputDataFile when a new file name is supplied
                        }
                    }
                    else//manually specify plots
                    {
                        List<string> yAxisParams = new List<string>();
                        yAxisParams.AddRange(yAxisParamcomboBox.Text.Split(','));//use all comma separated Y axis params
                        //for each param folder file, for each yAxisParam plot (GenerateChart), then save (SaveChart)
                        foreach (string file in folderFiles)
                        {
                            txtStatus.Text = "Processing file: " + file;
                            // Each file's input is loaded before its plots, so the aggressor list
                            // and title fields describe that file.
                            if (!string.IsNullOrEmpty(file) && File.Exists(file))
                            {
                                LoadInputDataFromDataminer(new List<string>() { file });
                                foreach (string yAxis in yAxisParams)
                                {
                                    GenerateChart(file, yAxis, yAxis);//GenerateChart ignores chartTitleSuffix; the file name below adds yAxis
                                    string batchOutputFolderPath;
                                    if (outputFolderTextBox.Text == "" || outputFolderTextBox.Text == "OutputFolder")
                                        batchOutputFolderPath = inputFolderTextBox.Text;
                                    else
                                        batchOutputFolderPath = outputFolderTextBox.Text;

                                    if (!Directory.Exists(batchOutputFolderPath))
                                    {
                                        System.IO.Directory.CreateDirectory(batchOutputFolderPath);
                                    }
                                    // For example, run1.xml with Y parameter Vic_RxAGC is saved as
                                    // run1_Vic_RxAGC_.png in the chosen output folder.
                                    string saveFileName = Path.Combine(batchOutputFolderPath,
                                        Path.GetFileNameWithoutExtension(file) + "_" + yAxis + "_" + ".png");

                                    SaveChart(saveFileName);
                                    txtStatus.Text = "Generated image file: " + saveFileName;
                                }
                            }
                        }
                    }
                }
                else { System.Windows.Forms.MessageBox.Show("No xml files found in folder: " + inputFolderTextBox.Text); }
            }
            else { System.Windows.Forms.MessageBox.Show("Wrong input/output directory path specified"); }
        }

        /// <summary>
        /// Writes the off-screen chart only, so the PNG shows the last plot drawn on oGraph,
        /// whether or not the visible graph was updated.
        /// </summary>
        private void SaveChart(string path)
        {
            if (oGraph != null)
            {
                oGraph.Image.Save(path, ImageFormat.Png);
            }
        }
        #endregion

        #region Manual Plot Controls

        private void ManualPlottingEnabled_CheckedChanged(object sender, EventArgs e)
        {
        }

        private void Slice2dCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (Slice2dCheckBox.Checked)
                Slice2DTextBox.Enabled = true;
            else
                Slice2DTextBox.Enabled = false;
        }

        /// <summary>
        /// The tooltip lists the selected item's distinct values separated by commas, such as
        /// "ON,OFF". Checking more than six items only shows a warning; nothing is unchecked.
        /// </summary>
        private void checkedListBox_Aggressors_SelectedIndexChanged(object sender, EventArgs e)
        {
            CheckedListBox selectedListbox = sender as CheckedListBox;
            if (selectedListbox != null && allParamsWithAggMoreThanOneValFromFile != null)
            {
                if (selectedListbox.SelectedItem != null)
                {
                    if (allParamsWithAggMoreThanOneValFromFile.ContainsKey(selectedListbox.SelectedItem.ToString()))
                    {
                        toolTip1.SetToolTip(selectedListbox, String.Join(",", String.Join(",", allParamsWithAggMoreThanOneValFromFile[selectedListbox.SelectedItem.ToString()])));
                    }
                    else
                    {
                        toolTip1.RemoveAll();
                        toolTip1.Hide(selectedListbox);
                    }
                }
            }
            if (checkedListBox_Aggressors.CheckedItems != null && checkedListBox_Aggressors.CheckedItems.Count > 0 && checkedListBox_Aggressors.CheckedItems.Count > 6)
            {
                PrintError("Please select only 6 or lesser aggressors");
            }
        }

        private void checkedListBox_Aggressors_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                ListBox lb = (ListBox)sender;
                int index = -1;
                if (allParamsWithAggMoreThanOneValFromFile != null && lb.ItemHeight != 0)
                {
                    // Finds the item index under the pointer. With ItemHeight 13, Y 40 and
                    // TopIndex 2, integer division 40/13 gives 3, plus 2 gives 5.
                    index = e.Y / lb.ItemHeight;
                    index += lb.TopIndex;
                }
            }
            catch (Exception)
            {

            }

        }
        #endregion

        private void button3_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog pickFolder = new FolderBrowserDialog();
            pickFolder.ShowDialog();
        }

        /// <summary>
        /// Loads all parameters of the given files through a descriptor built from the current test
        /// name, axis boxes and title, using only the first Y parameter of a comma list. Only the
        /// result under the empty key is used. When it is missing, inputDataLoaded becomes false
        /// and an error is shown.
        /// </summary>
        private void LoadInputDataFromDataminer(List<string> fileFolderNames)
        {
            string yAxisFormatParam = yAxisParamcomboBox.Text;
            if (!string.IsNullOrEmpty(yAxisFormatParam))
            {
                if (yAxisParamcomboBox.Text.Contains(","))
                {
                    yAxisFormatParam = yAxisParamcomboBox.Text.Split(',')[0];
                }
            }
            var format = reportGenerator.CreateDynamicFormatDescriptor(xAxisParamcomboBox.Text, yAxisFormatParam, testNameTextBox.Text, chartTitleTextBox.Text, zAxisParamcomboBox.Text);
            reportGenerator.LoadDescriptor(format);
            Dictionary<string, InputData> inputData = reportGenerator.LoadSourceDataWithAllParameters(fileFolderNames);
            if (inputData != null && inputData.ContainsKey(""))
            {
                AssignAggressorComboDataSource(inputData[""], this.testNameTextBox.Text);
                this.inputDataLoaded = true;
            }
            else { PrintError("There is no matching data, Please verify Axis ID's and Test Name match the file"); this.inputDataLoaded = false; }
        }

        /// <summary>
        /// Legacy mode hides the track bars, which only the non-legacy path uses. Leaving legacy
        /// mode shows them again only when aggressors are checked.
        /// </summary>
        private void checkBox1_CheckStateChanged(object sender, EventArgs e)
        {
            if (checkBox1.Checked)
            {
                GroupBoxAggressors.Visible = false;
            }
            else
            {
                if (checkedListBox_Aggressors.CheckedItems != null && checkedListBox_Aggressors.CheckedItems.Count > 0)
                {
                    GroupBoxAggressors.Visible = true;
                }
                else { GroupBoxAggressors.Visible = false; }
            }
        }
        /// <summary>
        /// Leaving the suite box with a valid path reloads input, so typing a path has the same
        /// effect as browsing for it.
        /// </summary>
        private void suiteFileNameTextBox_Leave(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(suiteFileNameTextBox.Text) && File.Exists(suiteFileNameTextBox.Text))
            {
                LoadInputDataFromDataminer(new List<string>() { suiteFileNameTextBox.Text });
            }
        }

        public void SetFolderProcessMode(bool state)
        {
            IsFolderProcessMode = state;
        }

        /// <summary>
        /// The manual title box is read only when auto title is off, so it is disabled while auto
        /// title is on.
        /// </summary>
        private void cbEnableAutoChartTitle_CheckedChanged(object sender, EventArgs e)
        {
            if (cbEnableAutoChartTitle.Checked)
            {
                chartTitleTextBox.Enabled = false;
            }
            else
            {
                chartTitleTextBox.Enabled = true;
            }
        }

        /// <summary>
        /// Writes the default config, replacing any existing file. The first line is a legend and
        /// the second a start marker, and the readers skip both. Each following line defines one
        /// chart (data set, X, Y, Z, YMIN group, YMAX group), and the last line lists the plot
        /// discriminators. The folder must already exist; otherwise the FileStream throws and a
        /// message box appears.
        /// </summary>
        private void CreateAutoPlotConfigFile()
        {
            try
            {
                FileStream fs = new FileStream(@"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv", FileMode.Create, FileAccess.Write, FileShare.Read);
                using (StreamWriter WriteAutoPlotConfig = new StreamWriter(fs))
                {
                    WriteAutoPlotConfig.WriteLine("DataSet Name, X Axis Param Name, Y Axis Param Name, Z Axis Param Name,YMIN=<value>;YMIN_VIC_GSM=<value>,YMAX=<value>");
                    WriteAutoPlotConfig.WriteLine("-- Start from next Line --");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Reference scan,Vic_Chan_DLFreq,Vic_RefRxAGC_C1,Agg_Chan_ULFreq,YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Reference scan,Vic_Chan_DLFreq,Vic_RefRxAGC,Agg_Chan_ULFreq,YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,Vic_RxAGC_C1,Agg_Chan_ULFreq,YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,Vic_RxAGC,Agg_Chan_ULFreq,YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,Vic_RxDelta_C1,Agg_Chan_ULFreq,YMIN=-5,YMAX=15");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,Vic_RxDelta,Agg_Chan_ULFreq,YMIN=-5,YMAX=15");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Reference scan,Vic_Chan_DLFreq,Vic_Carr2_RefRxAGC_C1,Agg_Chan_ULFreq,YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Reference scan,Vic_Chan_DLFreq,Vic_Carr2_RefRxAGC,Agg_Chan_ULFreq,YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,Vic_Carr2_RxAGC_C1,Agg_Chan_ULFreq,YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,Vic_Carr2_RxAGC,Agg_Chan_ULFreq,YMIN=-110;YMIN_VIC_GSM=-115,YMAX=-80");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,Vic_Carr2_RxDelta_C1,Agg_Chan_ULFreq,YMIN=-5,YMAX=15");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,Vic_Carr2_RxDelta,Agg_Chan_ULFreq,YMIN=-5,YMAX=15");
                    WriteAutoPlotConfig.WriteLine("MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,FTM_RF_Test_Tx_Meas,Agg_Chan_ULFreq,YMIN=10,YMAX=31");
                    WriteAutoPlotConfig.WriteLine("Plot_Discriminators: Agg_Tech,Agg_Band,Vic_Tech,Vic_Band,Agg2_Tech,Agg2_Chan_ULFreq,Agg2_State,Agg3_Tech,Agg3_Chan_ULFreq,Agg3_State,Vic_NumRB,Vic_StartRB,Vic_Carr2_Chan_DLFreq");
                }

            }
            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show(@"Failed to create and save default config file C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv: Message" + e.Message);
            }
        }

        /// <summary>
        /// Creates the config if needed and opens it in Notepad. The using block only releases the
        /// process handle; it does not wait for the editor to close.
        /// </summary>
        private void bnOpenConfigFile_Click(object sender, EventArgs e)
        {
            if (!File.Exists(@"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv"))
            {
                CreateAutoPlotConfigFile();
            }
            try
            {
                System.Diagnostics.ProcessStartInfo configFilestartInfo = new System.Diagnostics.ProcessStartInfo();
                configFilestartInfo.FileName = "notepad.exe";
                configFilestartInfo.CreateNoWindow = true;
                configFilestartInfo.Arguments = @"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv";
                using (Process exeProcess = Process.Start(configFilestartInfo)) { }
            }
            catch (Exception)
            {
                System.Windows.Forms.MessageBox.Show(@"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv for editing. Please make sure the file exists.");
            }
        }

        /// <summary>
        /// Keeps the settings object in step with the check box and writes it to the XML file at
        /// once. A save failure is appended to txtStatus.
        /// </summary>
        private void OpenFolderAfterSave_CheckedChanged(object sender, EventArgs e)
        {
            if (cbOpenFolderAfterSave.Checked)
                chartSettings.OpenFolderAfterPlot = true;
            else
                chartSettings.OpenFolderAfterPlot = false;

            try
            {
                //Save To XML
                if (chartSettings != null)
                {
                    XMLHandler.SaveSettingsXML(chartSettings, ChartSetingsPath);
                }
            }
            catch (Exception ex)
            {
                txtStatus.AppendText(ex.Message);
            }
        }

        /// <summary>
        /// Same as for the open-folder option, but for the auto-plot option, which
        /// AutoGenerateChart checks when triggered by data-logging finalization.
        /// </summary>
        private void cbEnableAutoPlot_CheckedChanged(object sender, EventArgs e)
        {
            if (cbEnableAutoPlot.Checked)
                chartSettings.AutoPlot = true;
            else
                chartSettings.AutoPlot = false;

            try
            {
                //Save To XML
                if (chartSettings != null)
                {
                    XMLHandler.SaveSettingsXML(chartSettings, ChartSetingsPath);
                }
            }
            catch (Exception ex)
            {
                txtStatus.AppendText(ex.Message);
            }
        }

        /// <summary>
        /// Runs the config-driven auto plot for the file in the suite box without forcing a reload,
        /// so previously loaded input is reused. It keeps whatever folder mode was last set.
        /// </summary>
        private void bnAutoPlot_Click(object sender, EventArgs e)
        {
            AutoGenerateChart(this.suiteFileNameTextBox.Text, null, null, false);

        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Designer-generated layout: a left panel holding the input, manual plotting, status and
        /// advanced-option controls, and a right panel split into the value grid above and the
        /// chart with its aggressor group below.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Chart3DPlugin));
            this.dataGridView1 = new DataGridView();
            this.suiteFileNameTextBox = new TextBox();
            this.label5 = new Label();
            this.label1 = new Label();
            this.testNameTextBox = new TextBox();
            this.splitContainer1 = new SplitContainer();
            this.gbManualSection = new GroupBox();
            this.lblYmax = new Label();
            this.lblYmin = new Label();
            this.cbYmax = new ComboBox();
            this.cbYmin = new ComboBox();
            this.checkedListBox_Aggressors = new CheckedListBox();
            this.Slice2DTextBox = new TextBox();
            this.Slice2dCheckBox = new CheckBox();
            this.dataSetNamecomboBox = new ComboBox();
            this.zAxisParamcomboBox = new ComboBox();
            this.yAxisParamcomboBox = new ComboBox();
            this.xAxisParamcomboBox = new ComboBox();
            this.button1 = new Button();
            this.label7 = new Label();
            this.lblAggressors = new Label();
            this.generateChartButton = new Button();
            this.label2 = new Label();
            this.label4 = new Label();
            this.label3 = new Label();
            this.cbEnableAutoChartTitle = new CheckBox();
            this.label11 = new Label();
            this.groupBox1 = new GroupBox();
            this.button2 = new Button();
            this.txtStatus = new TextBox();
            this.label8 = new Label();
            this.groupBox2 = new GroupBox();
            this.cbEnableAutoPlot = new CheckBox();
            this.bnAutoPlot = new Button();
            this.groupBox4 = new GroupBox();
            this.cbOpenFolderAfterSave = new CheckBox();
            this.bnOpenConfigFile = new Button();
            this.cbFilterAggInCBEnable = new CheckBox();
            this.groupBoxProcessMultipleDataFiles = new GroupBox();
            this.cbFolderDefaultPlots = new CheckBox();
            this.browseInputFolderButton = new Button();
            this.outputFolderTextBox = new TextBox();
            this.processFolderButton = new Button();
            this.browseOutputFolderButton = new Button();
            this.label10 = new Label();
            this.label9 = new Label();
            this.inputFolderTextBox = new TextBox();
            this.checkBox1 = new CheckBox();
            this.chartTitleTextBox = new TextBox();
            this.label6 = new Label();
            this.splitContainer2 = new SplitContainer();
            this.lblTech = new Label();
            this.GroupBoxAggressors = new GroupBox();
            this.PanelAggressors = new Panel();
            this.graph = new Super2d3dGraphLibrary.Super2d3dGraph();
            this.toolTip1 = new ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.gbManualSection.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.groupBoxProcessMultipleDataFiles.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).BeginInit();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.GroupBoxAggressors.SuspendLayout();
            this.SuspendLayout();
            // 
            // dataGridView1
            // 
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = SystemColors.Control;
            dataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = DataGridViewTriState.True;
            this.dataGridView1.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = SystemColors.Window;
            dataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
            this.dataGridView1.DefaultCellStyle = dataGridViewCellStyle2;
            this.dataGridView1.Dock = DockStyle.Fill;
            this.dataGridView1.Location = new Point(0, 0);
            this.dataGridView1.Name = "dataGridView1";
            dataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = SystemColors.Control;
            dataGridViewCellStyle3.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = DataGridViewTriState.True;
            this.dataGridView1.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dataGridView1.Size = new Size(655, 303);
            this.dataGridView1.TabIndex = 11;
            // 
            // suiteFileNameTextBox
            // 
            this.suiteFileNameTextBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.suiteFileNameTextBox.Location = new Point(119, 17);
            this.suiteFileNameTextBox.Name = "suiteFileNameTextBox";
            this.suiteFileNameTextBox.Size = new Size(184, 20);
            this.suiteFileNameTextBox.TabIndex = 9;
            this.suiteFileNameTextBox.Leave += new EventHandler(this.suiteFileNameTextBox_Leave);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new Point(8, 23);
            this.label5.Name = "label5";
            this.label5.Size = new Size(82, 13);
            this.label5.TabIndex = 8;
            this.label5.Text = "Suite xml log file";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = Color.FromArgb(192, 0, 0);
            this.label1.Location = new Point(8, 47);
            this.label1.Name = "label1";
            this.label1.Size = new Size(59, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Test Name";
            // 
            // testNameTextBox
            // 
            this.testNameTextBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.testNameTextBox.Location = new Point(119, 43);
            this.testNameTextBox.Name = "testNameTextBox";
            this.testNameTextBox.Size = new Size(272, 20);
            this.testNameTextBox.TabIndex = 0;
            this.testNameTextBox.Text = "MultiRadioNoiseProfiler";
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = DockStyle.Fill;
            this.splitContainer1.Location = new Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Panel1.AutoScroll = true;
            this.splitContainer1.Panel1.Controls.Add(this.gbManualSection);
            this.splitContainer1.Panel1.Controls.Add(this.cbEnableAutoChartTitle);
            this.splitContainer1.Panel1.Controls.Add(this.label11);
            this.splitContainer1.Panel1.Controls.Add(this.groupBox1);
            this.splitContainer1.Panel1.Controls.Add(this.txtStatus);
            this.splitContainer1.Panel1.Controls.Add(this.label8);
            this.splitContainer1.Panel1.Controls.Add(this.groupBox2);
            this.splitContainer1.Panel1.Controls.Add(this.groupBox4);
            this.splitContainer1.Panel1.Controls.Add(this.chartTitleTextBox);
            this.splitContainer1.Panel1.Controls.Add(this.label6);
            this.splitContainer1.Panel2.Controls.Add(this.splitContainer2);
            this.splitContainer1.Size = new Size(1107, 683);
            this.splitContainer1.SplitterDistance = 448;
            this.splitContainer1.TabIndex = 2;
            // 
            // gbManualSection
            // 
            this.gbManualSection.Controls.Add(this.lblYmax);
            this.gbManualSection.Controls.Add(this.lblYmin);
            this.gbManualSection.Controls.Add(this.cbYmax);
            this.gbManualSection.Controls.Add(this.cbYmin);
            this.gbManualSection.Controls.Add(this.checkedListBox_Aggressors);
            this.gbManualSection.Controls.Add(this.Slice2DTextBox);
            this.gbManualSection.Controls.Add(this.Slice2dCheckBox);
            this.gbManualSection.Controls.Add(this.dataSetNamecomboBox);
            this.gbManualSection.Controls.Add(this.zAxisParamcomboBox);
            this.gbManualSection.Controls.Add(this.yAxisParamcomboBox);
            this.gbManualSection.Controls.Add(this.xAxisParamcomboBox);
            this.gbManualSection.Controls.Add(this.button1);
            this.gbManualSection.Controls.Add(this.label7);
            this.gbManualSection.Controls.Add(this.lblAggressors);
            this.gbManualSection.Controls.Add(this.generateChartButton);
            this.gbManualSection.Controls.Add(this.label2);
            this.gbManualSection.Controls.Add(this.label4);
            this.gbManualSection.Controls.Add(this.label3);
            this.gbManualSection.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.gbManualSection.Location = new Point(12, 162);
            this.gbManualSection.Name = "gbManualSection";
            this.gbManualSection.Size = new Size(406, 315);
            this.gbManualSection.TabIndex = 42;
            this.gbManualSection.TabStop = false;
            this.gbManualSection.Text = "Manual Plotting";
            // 
            // lblYmax
            // 
            this.lblYmax.AutoSize = true;
            this.lblYmax.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblYmax.Location = new Point(249, 155);
            this.lblYmax.Name = "lblYmax";
            this.lblYmax.Size = new Size(37, 13);
            this.lblYmax.TabIndex = 30;
            this.lblYmax.Text = "Y Max";
            // 
            // lblYmin
            // 
            this.lblYmin.AutoSize = true;
            this.lblYmin.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblYmin.Location = new Point(135, 156);
            this.lblYmin.Name = "lblYmin";
            this.lblYmin.Size = new Size(34, 13);
            this.lblYmin.TabIndex = 29;
            this.lblYmin.Text = "Y Min";
            // 
            // cbYmax
            // 
            this.cbYmax.AutoCompleteCustomSource.AddRange(new string[] {
            "Vic_Chan",
            "Vic_Chan_DLFreq"});
            this.cbYmax.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.cbYmax.AutoCompleteSource = AutoCompleteSource.CustomSource;
            this.cbYmax.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.cbYmax.FormattingEnabled = true;
            this.cbYmax.Items.AddRange(new object[] {
            "AUTO",
            "Enter Custom Value"});
            this.cbYmax.Location = new Point(292, 152);
            this.cbYmax.Name = "cbYmax";
            this.cbYmax.Size = new Size(59, 21);
            this.cbYmax.TabIndex = 32;
            // 
            // cbYmin
            // 
            this.cbYmin.AutoCompleteCustomSource.AddRange(new string[] {
            "Vic_Chan",
            "Vic_Chan_DLFreq"});
            this.cbYmin.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.cbYmin.AutoCompleteSource = AutoCompleteSource.CustomSource;
            this.cbYmin.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.cbYmin.FormattingEnabled = true;
            this.cbYmin.Items.AddRange(new object[] {
            "AUTO",
            "Enter Custom Value"});
            this.cbYmin.Location = new Point(175, 153);
            this.cbYmin.Name = "cbYmin";
            this.cbYmin.Size = new Size(59, 21);
            this.cbYmin.TabIndex = 31;
            // 
            // checkedListBox_Aggressors
            // 
            this.checkedListBox_Aggressors.BackColor = SystemColors.Window;
            this.checkedListBox_Aggressors.CheckOnClick = true;
            this.checkedListBox_Aggressors.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.checkedListBox_Aggressors.FormattingEnabled = true;
            this.checkedListBox_Aggressors.Location = new Point(113, 212);
            this.checkedListBox_Aggressors.Name = "checkedListBox_Aggressors";
            this.checkedListBox_Aggressors.Size = new Size(281, 64);
            this.checkedListBox_Aggressors.TabIndex = 27;
            this.checkedListBox_Aggressors.SelectedIndexChanged += new EventHandler(this.checkedListBox_Aggressors_SelectedIndexChanged);
            // 
            // Slice2DTextBox
            // 
            this.Slice2DTextBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Slice2DTextBox.Location = new Point(164, 181);
            this.Slice2DTextBox.Name = "Slice2DTextBox";
            this.Slice2DTextBox.Size = new Size(53, 20);
            this.Slice2DTextBox.TabIndex = 26;
            // 
            // Slice2dCheckBox
            // 
            this.Slice2dCheckBox.AutoSize = true;
            this.Slice2dCheckBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Slice2dCheckBox.Location = new Point(19, 183);
            this.Slice2dCheckBox.Name = "Slice2dCheckBox";
            this.Slice2dCheckBox.Size = new Size(146, 17);
            this.Slice2dCheckBox.TabIndex = 25;
            this.Slice2dCheckBox.Text = "2D Slice from 3D; for Z = ";
            this.Slice2dCheckBox.UseVisualStyleBackColor = true;
            this.Slice2dCheckBox.CheckedChanged += new EventHandler(this.Slice2dCheckBox_CheckedChanged);
            // 
            // dataSetNamecomboBox
            // 
            this.dataSetNamecomboBox.AutoCompleteCustomSource.AddRange(new string[] {
            "Vic_Chan",
            "Vic_Chan_DLFreq"});
            this.dataSetNamecomboBox.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.dataSetNamecomboBox.AutoCompleteSource = AutoCompleteSource.CustomSource;
            this.dataSetNamecomboBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.dataSetNamecomboBox.FormattingEnabled = true;
            this.dataSetNamecomboBox.Items.AddRange(new object[] {
            "MEASUREMENTS: Reference scan",
            "MEASUREMENTS: Noise Profiler"});
            this.dataSetNamecomboBox.Location = new Point(122, 26);
            this.dataSetNamecomboBox.Name = "dataSetNamecomboBox";
            this.dataSetNamecomboBox.Size = new Size(271, 21);
            this.dataSetNamecomboBox.TabIndex = 24;
            // 
            // zAxisParamcomboBox
            // 
            this.zAxisParamcomboBox.AutoCompleteCustomSource.AddRange(new string[] {
            "Vic_Chan",
            "Vic_Chan_DLFreq"});
            this.zAxisParamcomboBox.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.zAxisParamcomboBox.AutoCompleteSource = AutoCompleteSource.CustomSource;
            this.zAxisParamcomboBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.zAxisParamcomboBox.FormattingEnabled = true;
            this.zAxisParamcomboBox.Items.AddRange(new object[] {
            "Agg_Chan_ULFreq",
            "Agg_Chan"});
            this.zAxisParamcomboBox.Location = new Point(122, 127);
            this.zAxisParamcomboBox.Name = "zAxisParamcomboBox";
            this.zAxisParamcomboBox.Size = new Size(271, 21);
            this.zAxisParamcomboBox.TabIndex = 23;
            // 
            // yAxisParamcomboBox
            // 
            this.yAxisParamcomboBox.AutoCompleteCustomSource.AddRange(new string[] {
            "Vic_Chan",
            "Vic_Chan_DLFreq"});
            this.yAxisParamcomboBox.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.yAxisParamcomboBox.AutoCompleteSource = AutoCompleteSource.CustomSource;
            this.yAxisParamcomboBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.yAxisParamcomboBox.FormattingEnabled = true;
            this.yAxisParamcomboBox.Items.AddRange(new object[] {
            "Vic_RefRxAGC",
            "Vic_RxAGC",
            "Vic_RxDelta",
            "Vic_RefRxAGC_C1",
            "Vic_RxAGC_C1",
            "Vic_RxDelta_C1",
            "Top Jamm Lvl",
            "Vic_NF_dB"});
            this.yAxisParamcomboBox.Location = new Point(122, 95);
            this.yAxisParamcomboBox.Name = "yAxisParamcomboBox";
            this.yAxisParamcomboBox.Size = new Size(271, 21);
            this.yAxisParamcomboBox.TabIndex = 22;
            // 
            // xAxisParamcomboBox
            // 
            this.xAxisParamcomboBox.AutoCompleteCustomSource.AddRange(new string[] {
            "Vic_Chan",
            "Vic_Chan_DLFreq"});
            this.xAxisParamcomboBox.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.xAxisParamcomboBox.AutoCompleteSource = AutoCompleteSource.CustomSource;
            this.xAxisParamcomboBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.xAxisParamcomboBox.FormattingEnabled = true;
            this.xAxisParamcomboBox.Items.AddRange(new object[] {
            "Vic_Chan",
            "Vic_Chan_DLFreq"});
            this.xAxisParamcomboBox.Location = new Point(122, 61);
            this.xAxisParamcomboBox.Name = "xAxisParamcomboBox";
            this.xAxisParamcomboBox.Size = new Size(271, 21);
            this.xAxisParamcomboBox.TabIndex = 21;
            // 
            // button1
            // 
            this.button1.FlatAppearance.BorderColor = SystemColors.ButtonShadow;
            this.button1.FlatStyle = FlatStyle.Flat;
            this.button1.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.button1.Location = new Point(53, 283);
            this.button1.Name = "button1";
            this.button1.Size = new Size(112, 23);
            this.button1.TabIndex = 16;
            this.button1.Text = "Redraw Chart";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new EventHandler(this.button1_Click);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label7.Location = new Point(11, 32);
            this.label7.Name = "label7";
            this.label7.Size = new Size(77, 13);
            this.label7.TabIndex = 13;
            this.label7.Text = "DataSet Name";
            // 
            // lblAggressors
            // 
            this.lblAggressors.AutoSize = true;
            this.lblAggressors.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblAggressors.Location = new Point(21, 221);
            this.lblAggressors.Name = "lblAggressors";
            this.lblAggressors.Size = new Size(86, 52);
            this.lblAggressors.TabIndex = 11;
            this.lblAggressors.Text = "Aggressors \r\n(Select max of 6)\r\n*MultiAggressor\r\nTest cases only";
            // 
            // generateChartButton
            // 
            this.generateChartButton.Font = new Font("Microsoft Sans Serif", 9.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.generateChartButton.Location = new Point(225, 282);
            this.generateChartButton.Name = "generateChartButton";
            this.generateChartButton.Size = new Size(167, 23);
            this.generateChartButton.TabIndex = 10;
            this.generateChartButton.Text = "Generate Chart";
            this.generateChartButton.UseVisualStyleBackColor = true;
            this.generateChartButton.Click += new EventHandler(this.generateChartButton_Click);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label2.ForeColor = Color.FromArgb(192, 0, 0);
            this.label2.Location = new Point(11, 66);
            this.label2.Name = "label2";
            this.label2.Size = new Size(100, 13);
            this.label2.TabIndex = 2;
            this.label2.Text = "X Axis Param Name";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label4.ForeColor = Color.FromArgb(192, 0, 0);
            this.label4.Location = new Point(11, 131);
            this.label4.Name = "label4";
            this.label4.Size = new Size(100, 13);
            this.label4.TabIndex = 6;
            this.label4.Text = "Z Axis Param Name";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label3.ForeColor = Color.FromArgb(192, 0, 0);
            this.label3.Location = new Point(11, 100);
            this.label3.Name = "label3";
            this.label3.Size = new Size(100, 13);
            this.label3.TabIndex = 4;
            this.label3.Text = "Y Axis Param Name";
            // 
            // cbEnableAutoChartTitle
            // 
            this.cbEnableAutoChartTitle.AutoSize = true;
            this.cbEnableAutoChartTitle.Checked = true;
            this.cbEnableAutoChartTitle.CheckState = CheckState.Checked;
            this.cbEnableAutoChartTitle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.cbEnableAutoChartTitle.Location = new Point(302, 138);
            this.cbEnableAutoChartTitle.Name = "cbEnableAutoChartTitle";
            this.cbEnableAutoChartTitle.Size = new Size(99, 17);
            this.cbEnableAutoChartTitle.TabIndex = 34;
            this.cbEnableAutoChartTitle.Text = "Auto Chart Title";
            this.toolTip1.SetToolTip(this.cbEnableAutoChartTitle, "If selected Chart Title will be generated from xml data");
            this.cbEnableAutoChartTitle.UseVisualStyleBackColor = true;
            this.cbEnableAutoChartTitle.CheckedChanged += new EventHandler(this.cbEnableAutoChartTitle_CheckedChanged);
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.label11.Location = new Point(14, 485);
            this.label11.Name = "label11";
            this.label11.Size = new Size(94, 13);
            this.label11.TabIndex = 44;
            this.label11.Text = "Error Messages";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.button2);
            this.groupBox1.Controls.Add(this.suiteFileNameTextBox);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.testNameTextBox);
            this.groupBox1.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.groupBox1.Location = new Point(13, 7);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new Size(410, 67);
            this.groupBox1.TabIndex = 40;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Input file";
            // 
            // button2
            // 
            this.button2.FlatAppearance.BorderColor = SystemColors.ButtonShadow;
            this.button2.FlatAppearance.MouseOverBackColor = SystemColors.ActiveCaption;
            this.button2.FlatStyle = FlatStyle.Flat;
            this.button2.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.button2.Location = new Point(309, 15);
            this.button2.Name = "button2";
            this.button2.Size = new Size(81, 22);
            this.button2.TabIndex = 17;
            this.button2.Text = "Browse";
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new EventHandler(this.button2_Click);
            // 
            // txtStatus
            // 
            this.txtStatus.Location = new Point(13, 501);
            this.txtStatus.Multiline = true;
            this.txtStatus.Name = "txtStatus";
            this.txtStatus.ReadOnly = true;
            this.txtStatus.ScrollBars = ScrollBars.Vertical;
            this.txtStatus.Size = new Size(404, 26);
            this.txtStatus.TabIndex = 33;
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Font = new Font("Microsoft Sans Serif", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label8.ForeColor = Color.FromArgb(192, 0, 0);
            this.label8.Location = new Point(222, 480);
            this.label8.Name = "label8";
            this.label8.Size = new Size(190, 13);
            this.label8.TabIndex = 15;
            this.label8.Text = "Fields marked in red are required fields.";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.cbEnableAutoPlot);
            this.groupBox2.Controls.Add(this.bnAutoPlot);
            this.groupBox2.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.groupBox2.Location = new Point(17, 79);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new Size(406, 50);
            this.groupBox2.TabIndex = 41;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Auto Plot and Save";
            // 
            // cbEnableAutoPlot
            // 
            this.cbEnableAutoPlot.AutoSize = true;
            this.cbEnableAutoPlot.Font = new Font("Microsoft Sans Serif", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.cbEnableAutoPlot.Location = new Point(9, 22);
            this.cbEnableAutoPlot.Name = "cbEnableAutoPlot";
            this.cbEnableAutoPlot.Size = new Size(184, 17);
            this.cbEnableAutoPlot.TabIndex = 40;
            this.cbEnableAutoPlot.Text = "Auto Plot at 'FinalizeDataLogging'";
            this.cbEnableAutoPlot.UseVisualStyleBackColor = true;
            this.cbEnableAutoPlot.CheckedChanged += new EventHandler(this.cbEnableAutoPlot_CheckedChanged);
            // 
            // bnAutoPlot
            // 
            this.bnAutoPlot.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.bnAutoPlot.Location = new Point(223, 16);
            this.bnAutoPlot.Name = "bnAutoPlot";
            this.bnAutoPlot.Size = new Size(167, 23);
            this.bnAutoPlot.TabIndex = 39;
            this.bnAutoPlot.Text = "Auto plot default plots";
            this.bnAutoPlot.UseVisualStyleBackColor = true;
            this.bnAutoPlot.Click += new EventHandler(this.bnAutoPlot_Click);
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.cbOpenFolderAfterSave);
            this.groupBox4.Controls.Add(this.bnOpenConfigFile);
            this.groupBox4.Controls.Add(this.cbFilterAggInCBEnable);
            this.groupBox4.Controls.Add(this.groupBoxProcessMultipleDataFiles);
            this.groupBox4.Controls.Add(this.checkBox1);
            this.groupBox4.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.groupBox4.Location = new Point(7, 531);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new Size(412, 151);
            this.groupBox4.TabIndex = 43;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "Advanced Options";
            // 
            // cbOpenFolderAfterSave
            // 
            this.cbOpenFolderAfterSave.AutoSize = true;
            this.cbOpenFolderAfterSave.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.cbOpenFolderAfterSave.Location = new Point(17, 129);
            this.cbOpenFolderAfterSave.Name = "cbOpenFolderAfterSave";
            this.cbOpenFolderAfterSave.Size = new Size(142, 17);
            this.cbOpenFolderAfterSave.TabIndex = 38;
            this.cbOpenFolderAfterSave.Text = "Open folder after plotting";
            this.cbOpenFolderAfterSave.UseVisualStyleBackColor = true;
            this.cbOpenFolderAfterSave.CheckedChanged += new EventHandler(this.OpenFolderAfterSave_CheckedChanged);
            // 
            // bnOpenConfigFile
            // 
            this.bnOpenConfigFile.FlatStyle = FlatStyle.Flat;
            this.bnOpenConfigFile.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.bnOpenConfigFile.Location = new Point(241, 105);
            this.bnOpenConfigFile.Name = "bnOpenConfigFile";
            this.bnOpenConfigFile.Size = new Size(145, 29);
            this.bnOpenConfigFile.TabIndex = 37;
            this.bnOpenConfigFile.Text = "Open Auto Plot Config File";
            this.bnOpenConfigFile.UseVisualStyleBackColor = true;
            this.bnOpenConfigFile.Click += new EventHandler(this.bnOpenConfigFile_Click);
            // 
            // cbFilterAggInCBEnable
            // 
            this.cbFilterAggInCBEnable.AutoSize = true;
            this.cbFilterAggInCBEnable.Checked = true;
            this.cbFilterAggInCBEnable.CheckState = CheckState.Checked;
            this.cbFilterAggInCBEnable.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.cbFilterAggInCBEnable.Location = new Point(17, 95);
            this.cbFilterAggInCBEnable.Name = "cbFilterAggInCBEnable";
            this.cbFilterAggInCBEnable.Size = new Size(157, 17);
            this.cbFilterAggInCBEnable.TabIndex = 35;
            this.cbFilterAggInCBEnable.Text = "Filter param list for Multi Agg";
            this.toolTip1.SetToolTip(this.cbFilterAggInCBEnable, "Advanced option: Default state is checked, no need to change");
            this.cbFilterAggInCBEnable.UseVisualStyleBackColor = true;
            // 
            // groupBoxProcessMultipleDataFiles
            // 
            this.groupBoxProcessMultipleDataFiles.Controls.Add(this.cbFolderDefaultPlots);
            this.groupBoxProcessMultipleDataFiles.Controls.Add(this.browseInputFolderButton);
            this.groupBoxProcessMultipleDataFiles.Controls.Add(this.outputFolderTextBox);
            this.groupBoxProcessMultipleDataFiles.Controls.Add(this.processFolderButton);
            this.groupBoxProcessMultipleDataFiles.Controls.Add(this.browseOutputFolderButton);
            this.groupBoxProcessMultipleDataFiles.Controls.Add(this.label10);
            this.groupBoxProcessMultipleDataFiles.Controls.Add(this.label9);
            this.groupBoxProcessMultipleDataFiles.Controls.Add(this.inputFolderTextBox);
            this.groupBoxProcessMultipleDataFiles.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxProcessMultipleDataFiles.Location = new Point(5, 21);
            this.groupBoxProcessMultipleDataFiles.Name = "groupBoxProcessMultipleDataFiles";
            this.groupBoxProcessMultipleDataFiles.Size = new Size(387, 73);
            this.groupBoxProcessMultipleDataFiles.TabIndex = 19;
            this.groupBoxProcessMultipleDataFiles.TabStop = false;
            this.groupBoxProcessMultipleDataFiles.Text = "Process multiple data files";
            // 
            // cbFolderDefaultPlots
            // 
            this.cbFolderDefaultPlots.AutoSize = true;
            this.cbFolderDefaultPlots.Location = new Point(293, 46);
            this.cbFolderDefaultPlots.Name = "cbFolderDefaultPlots";
            this.cbFolderDefaultPlots.Size = new Size(86, 17);
            this.cbFolderDefaultPlots.TabIndex = 8;
            this.cbFolderDefaultPlots.Text = "Default Plots";
            this.cbFolderDefaultPlots.UseVisualStyleBackColor = true;
            // 
            // browseInputFolderButton
            // 
            this.browseInputFolderButton.FlatAppearance.BorderColor = SystemColors.ButtonShadow;
            this.browseInputFolderButton.FlatStyle = FlatStyle.Flat;
            this.browseInputFolderButton.Location = new Point(217, 16);
            this.browseInputFolderButton.Name = "browseInputFolderButton";
            this.browseInputFolderButton.Size = new Size(69, 23);
            this.browseInputFolderButton.TabIndex = 7;
            this.browseInputFolderButton.Text = "Browse";
            this.browseInputFolderButton.UseVisualStyleBackColor = true;
            this.browseInputFolderButton.Click += new EventHandler(this.browseInputFolderButton_Click);
            // 
            // outputFolderTextBox
            // 
            this.outputFolderTextBox.Location = new Point(78, 43);
            this.outputFolderTextBox.Name = "outputFolderTextBox";
            this.outputFolderTextBox.Size = new Size(133, 20);
            this.outputFolderTextBox.TabIndex = 3;
            // 
            // processFolderButton
            // 
            this.processFolderButton.Location = new Point(292, 20);
            this.processFolderButton.Name = "processFolderButton";
            this.processFolderButton.Size = new Size(89, 23);
            this.processFolderButton.TabIndex = 6;
            this.processFolderButton.Text = "Process Folder";
            this.processFolderButton.UseVisualStyleBackColor = true;
            this.processFolderButton.Click += new EventHandler(this.processFolderButton_Click);
            // 
            // browseOutputFolderButton
            // 
            this.browseOutputFolderButton.FlatAppearance.BorderColor = SystemColors.ButtonShadow;
            this.browseOutputFolderButton.FlatStyle = FlatStyle.Flat;
            this.browseOutputFolderButton.Location = new Point(217, 41);
            this.browseOutputFolderButton.Name = "browseOutputFolderButton";
            this.browseOutputFolderButton.Size = new Size(69, 23);
            this.browseOutputFolderButton.TabIndex = 5;
            this.browseOutputFolderButton.Text = "Browse";
            this.browseOutputFolderButton.UseVisualStyleBackColor = true;
            this.browseOutputFolderButton.Click += new EventHandler(this.browseOutputFolderButton_Click);
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new Point(6, 46);
            this.label10.Name = "label10";
            this.label10.Size = new Size(74, 13);
            this.label10.TabIndex = 4;
            this.label10.Text = "Output Folder:";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new Point(7, 20);
            this.label9.Name = "label9";
            this.label9.Size = new Size(66, 13);
            this.label9.TabIndex = 1;
            this.label9.Text = "Input Folder:";
            // 
            // inputFolderTextBox
            // 
            this.inputFolderTextBox.Location = new Point(78, 17);
            this.inputFolderTextBox.Name = "inputFolderTextBox";
            this.inputFolderTextBox.Size = new Size(133, 20);
            this.inputFolderTextBox.TabIndex = 0;
            // 
            // checkBox1
            // 
            this.checkBox1.AutoSize = true;
            this.checkBox1.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.checkBox1.Location = new Point(17, 112);
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.Size = new Size(91, 17);
            this.checkBox1.TabIndex = 28;
            this.checkBox1.Text = "Legacy Mode";
            this.checkBox1.UseVisualStyleBackColor = true;
            this.checkBox1.CheckStateChanged += new EventHandler(this.checkBox1_CheckStateChanged);
            // 
            // chartTitleTextBox
            // 
            this.chartTitleTextBox.Enabled = false;
            this.chartTitleTextBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.chartTitleTextBox.Location = new Point(132, 136);
            this.chartTitleTextBox.Name = "chartTitleTextBox";
            this.chartTitleTextBox.Size = new Size(164, 20);
            this.chartTitleTextBox.TabIndex = 12;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label6.Location = new Point(23, 137);
            this.label6.Name = "label6";
            this.label6.Size = new Size(51, 13);
            this.label6.TabIndex = 11;
            this.label6.Text = "Chart title";
            // 
            // splitContainer2
            // 
            this.splitContainer2.Dock = DockStyle.Fill;
            this.splitContainer2.Location = new Point(0, 0);
            this.splitContainer2.Name = "splitContainer2";
            this.splitContainer2.Orientation = Orientation.Horizontal;
            this.splitContainer2.Panel1.Controls.Add(this.dataGridView1);
            this.splitContainer2.Panel2.Controls.Add(this.lblTech);
            this.splitContainer2.Panel2.Controls.Add(this.GroupBoxAggressors);
            this.splitContainer2.Panel2.Controls.Add(this.graph);
            this.splitContainer2.Size = new Size(655, 683);
            this.splitContainer2.SplitterDistance = 303;
            this.splitContainer2.TabIndex = 0;
            // 
            // lblTech
            // 
            this.lblTech.AutoSize = true;
            this.lblTech.Location = new Point(14, 45);
            this.lblTech.Name = "lblTech";
            this.lblTech.Size = new Size(0, 13);
            this.lblTech.TabIndex = 3;
            // 
            // GroupBoxAggressors
            // 
            this.GroupBoxAggressors.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.GroupBoxAggressors.Controls.Add(this.PanelAggressors);
            this.GroupBoxAggressors.Location = new Point(572, 7);
            this.GroupBoxAggressors.Name = "GroupBoxAggressors";
            this.GroupBoxAggressors.Size = new Size(259, 106);
            this.GroupBoxAggressors.TabIndex = 2;
            this.GroupBoxAggressors.TabStop = false;
            this.GroupBoxAggressors.Text = "Aggressors";
            this.GroupBoxAggressors.Visible = false;
            // 
            // PanelAggressors
            // 
            this.PanelAggressors.AutoScroll = true;
            this.PanelAggressors.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.PanelAggressors.Dock = DockStyle.Fill;
            this.PanelAggressors.Location = new Point(3, 16);
            this.PanelAggressors.Margin = new Padding(3, 1, 3, 3);
            this.PanelAggressors.Name = "PanelAggressors";
            this.PanelAggressors.Size = new Size(253, 87);
            this.PanelAggressors.TabIndex = 0;
            // 
            // graph
            // 
            this.graph.AutoRefresh = false;
            this.graph.BackStyle = default(Super2d3dGraphLibrary.STYLEBACKGROUND);
            this.graph.BorderColor = Color.Red;
            this.graph.BubbleMaxRadius = 100;
            this.graph.BuiltinDialogAllowed = true;
            this.graph.BuiltinDialogLanguage = default(Super2d3dGraphLibrary.LANGUAGE);
            this.graph.Calculation = default(Super2d3dGraphLibrary.CALCULATION);
            this.graph.CastShadows = true;
            this.graph.ChartInnerRectangle = new Rectangle(0, 0, 0, 0);
            this.graph.CompositeMode = false;
            this.graph.DataSource = null;
            this.graph.DataSourceMode = default(Super2d3dGraphLibrary.DATASOURCE_SCHEME);
            this.graph.DataTableAdditionalRowTitle = null;
            this.graph.DataTableAdditionalRowValues = null;
            this.graph.DataTableBackColor = Color.White;
            this.graph.DataTableColor = Color.Black;
            this.graph.DataTableFont = new Font("Verdana", 11F);
            this.graph.DataTableLastIndex = 0;
            this.graph.DataTableStartIndex = 0;
            this.graph.DataTableText = "Data Table";
            this.graph.Depth = 30;
            this.graph.Dock = DockStyle.Fill;
            this.graph.FrontLayerColor = Color.White;
            this.graph.GanttSetToday = new DateTime(2012, 9, 11, 15, 29, 54, 392);
            this.graph.GanttSetTodayLabel = "Today";
            this.graph.GaugeBackStyle = null;
            this.graph.GaugeBigTickStyle = null;
            this.graph.GaugeBorderStyle = null;
            this.graph.GaugeCentralCircleBackStyle = null;
            this.graph.GaugeCentralCircleBorderStyle = null;
            this.graph.GaugeCentralCircleRadius = null;
            this.graph.GaugeMarginFactor = 0.1F;
            this.graph.GaugeNeedleStyle = null;
            this.graph.GaugeRangeColors = null;
            this.graph.GaugesDividersCount = null;
            this.graph.GaugeSmallTickStyle = null;
            this.graph.GaugesNumericFormat = null;
            this.graph.GaugesScaleMaximum = null;
            this.graph.GaugesScaleMinimum = null;
            this.graph.GaugesScaleMode = null;
            this.graph.GaugeTitles = null;
            this.graph.GaugeTitlesFont = new Font("Verdana", 10F);
            this.graph.GridBackgroundImage = null;
            this.graph.GridBackgroundImageTransparency = 0;
            this.graph.HoleSize = 40;
            this.graph.HotSpotBackColor = Color.FromArgb(220, 255, 255, 64);
            this.graph.HotSpotColor = Color.FromArgb(0, 0, 128);
            this.graph.HotSpotDateTimeFormat = "d";
            this.graph.HotSpotNumericFormat = "N";
            this.graph.HotSpotOutlineEnabled = true;
            this.graph.HotSpotsEnabled = true;
            this.graph.HotSpotsHitTestPrecision = 10;
            this.graph.HotSpotShowCross = false;
            this.graph.HotSpotTooltips = null;
            this.graph.Image = ((Bitmap)(resources.GetObject("graph.Image")));
            this.graph.ItemColors = null;
            this.graph.ItemsHighlight = null;
            this.graph.ItemsLegend = null;
            this.graph.LegendAlignment = default(Super2d3dGraphLibrary.STYLEALIGNMENT);
            this.graph.LegendBackColor = Color.White;
            this.graph.LegendColor = Color.Black;
            this.graph.LegendFont = new Font("Verdana", 12F);
            this.graph.LegendText = "Legend";
            this.graph.LicenseeIdentifier = "YOUR_LICENSEE_ID";
            this.graph.Location = new Point(0, 0);
            this.graph.MarginBottom = 20;
            this.graph.MarginLeft = 20;
            this.graph.MarginRight = 20;
            this.graph.MarginTop = 20;
            this.graph.MarkHighest = false;
            this.graph.MarkLowest = false;
            this.graph.Name = "graph";
            this.graph.PointSize = 4;
            this.graph.PointStyle = default(Super2d3dGraphLibrary.STYLEPOINT);
            this.graph.Quality = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            this.graph.Resolution = 72;
            this.graph.Series = null;
            this.graph.SeriesBorderStyle = null;
            this.graph.SeriesColor = null;
            this.graph.SeriesFillStyle = null;
            this.graph.SeriesGap = 0.25F;
            this.graph.SeriesLegend = null;
            this.graph.SeriesLineStyle = null;
            this.graph.SeriesPictures = null;
            this.graph.SeriesPointSize = null;
            this.graph.SeriesPointStyle = null;
            this.graph.ShadowColored = false;
            this.graph.ShadowOffset = 5;
            this.graph.ShadowSmooth = true;
            this.graph.ShowDataTable = true;
            this.graph.ShowDividersX = false;
            this.graph.ShowDividersZ = true;
            this.graph.ShowFrontLayer = false;
            this.graph.ShowItemsLegend = false;
            this.graph.ShowLegend = true;
            this.graph.ShowLegendInDataTable = true;
            this.graph.ShowPoints = true;
            this.graph.ShowSolidColors = false;
            this.graph.ShowSurface = true;
            this.graph.ShowValues = true;
            this.graph.ShowValuesMax = double.MaxValue;
            this.graph.ShowValuesMin = double.MinValue;
            this.graph.ShowXAxis = true;
            this.graph.ShowYAxis = true;
            this.graph.ShowZAxis = true;
            this.graph.Size = new Size(655, 376);
            this.graph.SlantX = 30F;
            this.graph.SlantY = 30F;
            this.graph.Style = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_BAR;
            this.graph.SurfaceBrushMaxBrightness = 100;
            this.graph.SurfaceBrushMinBrightness = 0;
            this.graph.SurfaceGradientHueEnd = null;
            this.graph.SurfaceGradientHueStart = null;
            this.graph.SurfaceGradientType = default(Super2d3dGraphLibrary.SURFACE_GRADIENT_TYPE);
            this.graph.SurfaceWireOnly = false;
            this.graph.TabIndex = 1;
            this.graph.Thickness = 0.85F;
            this.graph.Title = "Title";
            this.graph.TitleColor = Color.Black;
            this.graph.TitleFont = new Font("Verdana", 14F, FontStyle.Bold);
            this.graph.ValuesAlignment = StringAlignment.Far;
            this.graph.ValuesBackColor = Color.FromArgb(192, 255, 255);
            this.graph.ValuesCaptions = new string[] {
        ""};
            this.graph.ValuesColor = Color.Black;
            this.graph.ValuesFont = new Font("Verdana", 11F);
            this.graph.ValuesFormat = "N";
            this.graph.ValuesLocationStyle = default(Super2d3dGraphLibrary.STYLECAPTIONLOCATION);
            this.graph.ValuesStyle = Super2d3dGraphLibrary.STYLECAPTION.STYLECAPTION_ROUNDED_SQUARE;
            this.graph.WallsBackColorPrincipal = Color.FromArgb(228, 249, 255);
            this.graph.WallsBackColorSecondary = Color.FromArgb(201, 243, 255);
            this.graph.WallsBackStyle = Super2d3dGraphLibrary.STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID;
            this.graph.WallStyle = default(Super2d3dGraphLibrary.STYLEWALLS);
            this.graph.XAxisAngle = 0.3141593F;
            this.graph.XAxisColor = Color.Black;
            this.graph.XAxisDividersCount = 0L;
            this.graph.XAxisHeight = 1000;
            this.graph.XAxisLabelsRotated = false;
            this.graph.XAxisLabelsRotated90 = false;
            this.graph.XAxisNumericFormat = "N";
            this.graph.XAxisReverseOrder = false;
            this.graph.XAxisScaleMaximum = 0F;
            this.graph.XAxisScaleMaximumDateTime = new DateTime(0L);
            this.graph.XAxisScaleMinimum = 0F;
            this.graph.XAxisScaleMinimumDateTime = new DateTime(0L);
            this.graph.XAxisScaleMode = default(Super2d3dGraphLibrary.SCALEMODE);
            this.graph.XAxisTickLength = 5;
            this.graph.XAxisTitle = "";
            this.graph.XAxisTitleFont = new Font("Verdana", 11F, FontStyle.Bold);
            this.graph.XAxisValuesFont = new Font("Verdana", 11F);
            this.graph.YAxisAngle = 0.6283185F;
            this.graph.YAxisColor = Color.Black;
            this.graph.YAxisDividersCount = 10L;
            this.graph.YAxisIndicators = null;
            this.graph.YAxisLabelsRotated = false;
            this.graph.YAxisLeftWidth = 0;
            this.graph.YAxisLocation = default(Super2d3dGraphLibrary.STYLEYAXISLOCATION);
            this.graph.YAxisNumericFormat = "N";
            this.graph.YAxisRightWidth = 0;
            this.graph.YAxisScaleMaximum = 0F;
            this.graph.YAxisScaleMinimum = 0F;
            this.graph.YAxisScaleMode = default(Super2d3dGraphLibrary.SCALEMODE);
            this.graph.YAxisShowDividers = true;
            this.graph.YAxisTickLength = 5;
            this.graph.YAxisTitle = "";
            this.graph.YAxisTitleFont = new Font("Verdana", 11F, FontStyle.Bold);
            this.graph.YAxisValuesFont = new Font("Verdana", 11F);
            this.graph.ZAxisAngle = 0F;
            this.graph.ZAxisColor = Color.Black;
            this.graph.ZAxisDividersCount = 0L;
            this.graph.ZAxisLabelsRotated = false;
            this.graph.ZAxisNumericFormat = "N";
            this.graph.ZAxisScaleMaximum = 0F;
            this.graph.ZAxisScaleMinimum = 0F;
            this.graph.ZAxisScaleMode = default(Super2d3dGraphLibrary.SCALEMODE);
            this.graph.ZAxisShowDividers = true;
            this.graph.ZAxisTickLength = 5;
            this.graph.ZAxisTitle = "";
            this.graph.ZAxisTitleFont = new Font("Verdana", 11F, FontStyle.Bold);
            this.graph.ZAxisValuesFont = new Font("Verdana", 11F);
            this.graph.ZoomEnabled = false;
            this.graph.ZoomFactor = 1F;
            this.graph.ZoomInterval = 0.1F;
            this.graph.ZoomMode = default(Super2d3dGraphLibrary.ZOOM_MODE);
            this.graph.ZoomOffsetX = 0F;
            this.graph.ZoomOffsetY = 0F;
            this.graph.ZoomOffsetZ = 0F;
            // 
            // Chart3DPlugin
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "Chart3DPlugin";
            this.Size = new Size(1107, 683);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.gbManualSection.ResumeLayout(false);
            this.gbManualSection.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.groupBoxProcessMultipleDataFiles.ResumeLayout(false);
            this.groupBoxProcessMultipleDataFiles.PerformLayout();
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).EndInit();
            this.splitContainer2.ResumeLayout(false);
            this.GroupBoxAggressors.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.ComponentModel.IContainer components = null;
        private Label label1;
        private TextBox testNameTextBox;
        private TextBox suiteFileNameTextBox;
        private Label label5;
        /// <summary>
        /// Shared grid that every plot path fills before drawing, with X in column headers, Z in
        /// row headers and Y in the cells.
        /// </summary>
        private DataGridView dataGridView1;
        private SplitContainer splitContainer1;
        private SplitContainer splitContainer2;
        private TextBox chartTitleTextBox;
        private Label label6;
        private Label label8;
        private Button button2;
        private GroupBox groupBoxProcessMultipleDataFiles;
        private Button processFolderButton;
        private Button browseOutputFolderButton;
        private Label label10;
        private TextBox outputFolderTextBox;
        private Label label9;
        private TextBox inputFolderTextBox;
        /// <summary>
        /// Labelled Legacy Mode in the layout. When checked, GetChartDataFromSuiteFile reads the
        /// suite log directly and the track bars are hidden.
        /// </summary>
        private CheckBox checkBox1;
        /// <summary>
        /// Visible chart; oGraph is its off-screen counterpart used for saving.
        /// </summary>
        private Super2d3dGraphLibrary.Super2d3dGraph graph;
        private ToolTip toolTip1;
        private Button browseInputFolderButton;
        private GroupBox GroupBoxAggressors;
        private Panel PanelAggressors;
        private Label lblTech;
        private TextBox txtStatus;
        private CheckBox cbEnableAutoChartTitle;
        /// <summary>
        /// Checked by default; it limits which parameters AssignAggressorComboDataSource collects.
        /// </summary>
        private CheckBox cbFilterAggInCBEnable;
        private Button bnOpenConfigFile;
        private CheckBox cbOpenFolderAfterSave;
        private GroupBox groupBox4;
        private GroupBox groupBox1;
        private GroupBox groupBox2;
        private Button bnAutoPlot;
        private Label label11;
        private CheckBox cbEnableAutoPlot;
        private CheckBox cbFolderDefaultPlots;
        private GroupBox gbManualSection;
        private Label lblYmax;
        private Label lblYmin;
        private ComboBox cbYmax;
        private ComboBox cbYmin;
        private CheckedListBox checkedListBox_Aggressors;
        private TextBox Slice2DTextBox;
        private CheckBox Slice2dCheckBox;
        private ComboBox dataSetNamecomboBox;
        private ComboBox zAxisParamcomboBox;
        private ComboBox yAxisParamcomboBox;
        private ComboBox xAxisParamcomboBox;
        private Button button1;
        private Label label7;
        private Label lblAggressors;
        private Button generateChartButton;
        private Label label2;
        private Label label4;
        private Label label3;
    }
}
