/*
 * Exercises the chart plugin the way its host and its buttons do, on the copied example suite log.
 * A scratch folder stands in for the drive root: the constructor builds the folder that holds the
 * configuration and settings files, makes it the current directory, and links Mono's mapped names
 * to the literal ones. Private controls are read through Field, and handlers run through Click.
 * Each test therefore starts a fresh plugin over its own folder, and Dispose removes that folder.
 * Configure and Tick must run before generateChartButton_Click, because the log, the axes and the
 * ticked aggressors decide what the grid and graph hold.
 */
using System;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using RALNOZA.ThreeDChartsPlugin;
using Xunit;

namespace ThreeDChartsPlugin.Tests
{
    /// <summary>
    /// Drives Chart3DPlugin as its buttons and its callers do, on the example's suite log, in a
    /// scratch folder that stands for C:\ (the code's Windows paths stay as written).
    /// </summary>
    public class Chart3DPluginTests : IDisposable
    {
        /// <summary>
        /// Used both as the TestName restored by Configure and as the test looked up by
        /// GetChartData.
        /// </summary>
        const string Test = "MultiRadioNoiseProfiler";
        /// <summary>
        /// Auto plot writes this file when it is absent, and one test writes it first to supply Y
        /// limits. Under the mapped paths it lands inside scratch.
        /// </summary>
        const string ConfigFile = @"C:\Talvavan\QDART\NPTConfig\NPTAutoPlotConfig.csv";
        /// <summary>
        /// xUnit builds a new instance for each test, so every test gets its own folder and its own
        /// settings and configuration files.
        /// </summary>
        readonly string scratch = Path.Combine(Path.GetTempPath(), "charts3d-" + Guid.NewGuid().ToString("N"));
        readonly string log;
        readonly Chart3DPlugin chart;

        /// <summary>
        /// Returns 0 on success; the result is ignored, so a failed link only shows later as a file
        /// the plugin can't see.
        /// </summary>
        [DllImport("libc")]
        static extern int symlink(string target, string link);

        /// <summary>
        /// The folders and links exist before the plugin is built, because a new plugin reads the
        /// saved settings back at start, as the settings test shows.
        /// </summary>
        public Chart3DPluginTests()
        {
            Directory.CreateDirectory(Path.Combine(scratch, "C:", "Talvavan", "QDART", "NPTConfig"));
            // The mapped name C:/Talvavan/... is a relative path, so it resolves under scratch
            // only while scratch is the current directory.
            Environment.CurrentDirectory = scratch;
            // Mono's path mapping (MONO_IOMAP) opens C:\a\b as C:/a/b but File.Exists looks for the
            // literal name; a link from the mapped name to the literal one makes both one file, as
            // on Windows.
            foreach (string file in new[] { "NPTAutoPlotConfig.csv", "3DChartsPluginSettings.xml" })
                symlink(@"../../../../C:\Talvavan\QDART\NPTConfig\" + file, "C:/Talvavan/QDART/NPTConfig/" + file);
            // The log sits directly in scratch because auto plot writes its pictures next to the
            // log, which is where Pngs(scratch) looks.
            log = Path.Combine(scratch, "SN0001_1201_0930.xml");
            File.Copy(Path.Combine(RepoRoot(), "001_ThreeDChartsPlugin", "example", "SN0001_1201_0930.xml"), log);
            chart = new Chart3DPlugin();
        }

        public void Dispose()
        {
            chart.Dispose();
            // Directory.Delete can't remove the literal C:\ names while paths are mapped.
            Process.Start("rm", "-rf " + scratch).WaitForExit();
        }

        /// <summary>
        /// Walks up one folder at a time until Tools.slnx is found. If it never is,
        /// GetDirectoryName returns null at the root and Path.Combine throws.
        /// </summary>
        static string RepoRoot()
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(dir, "Tools.slnx")))
                dir = Path.GetDirectoryName(dir);
            return dir;
        }

        /// <summary>
        /// Reads a private instance field of the given plugin, or of the shared one when none is
        /// given. A wrong name gives a null FieldInfo and a NullReferenceException, and a wrong T
        /// gives an InvalidCastException.
        /// </summary>
        T Field<T>(string name, Chart3DPlugin of = null)
        {
            return (T)typeof(Chart3DPlugin).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(of ?? chart);
        }

        /// <summary>
        /// Calls the private handler with a null sender and EventArgs.Empty, as a button click
        /// would. Anything it throws comes back wrapped in a TargetInvocationException.
        /// </summary>
        void Click(string handler)
        {
            typeof(Chart3DPlugin).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(chart, new object[] { null, EventArgs.Empty });
        }

        /// <summary>
        /// The plugin reports errors here instead of throwing, so the tests read failures from this
        /// text.
        /// </summary>
        string Status { get { return Field<TextBox>("txtStatus").Text; } }

        DataGridView Grid { get { return Field<DataGridView>("dataGridView1"); } }

        /// <summary>The grid's Y at row header z and column x.</summary>
        string Cell(string z, string x)
        {
            // Single throws when no row, or more than one row, has header z. The column is looked
            // up by its name, which is the X value.
            return Grid.Rows.Cast<DataGridViewRow>().Single(r => r.HeaderCell.Value.ToString() == z).Cells[x].Value.ToString();
        }

        Super2d3dGraphLibrary.Super2d3dGraph Graph(string name) { return Field<Super2d3dGraphLibrary.Super2d3dGraph>(name); }

        /// <summary>
        /// Only the names are kept, sorted, so the comparison does not depend on the order in which
        /// the file system lists them.
        /// </summary>
        string[] Pngs(string folder) { return Directory.GetFiles(folder, "*.png").Select(Path.GetFileName).OrderBy(n => n).ToArray(); }

        /// <summary>Restores a configuration as the host does, loading the suite log.</summary>
        void Configure(string y, string dataSet = "")
        {
            // Names and values are matched by position. Passing the log as SuiteFileFolderName is
            // what makes the plugin load it; the data set stays empty unless legacy mode needs
            // one.
            chart.SetPlugInConfigInfo(new ArrayList { "TestName", "DataSetName", "XAxisParamName", "YAxisParamName", "ZAxisParamName", "SuiteFileFolderName" },
                new ArrayList { Test, dataSet, "Vic_Chan_DLFreq", y, "Agg_Chan_ULFreq", log });
        }

        void Tick(string aggressor)
        {
            CheckedListBox list = Field<CheckedListBox>("checkedListBox_Aggressors");
            // IndexOf gives -1 for an item that isn't listed, and SetItemChecked then throws, so a
            // misspelt aggressor fails loudly.
            list.SetItemChecked(list.Items.IndexOf(aggressor), true);
        }

        [Fact]
        public void ConfigurationRestoreLoadsTheLogAndListsItsAggressors()
        {
            Configure("Vic_RxAGC");

            CheckedListBox list = Field<CheckedListBox>("checkedListBox_Aggressors");
            Assert.Equal(new[] { "Agg_Chan_ULFreq", "Agg2_State" }, list.Items.Cast<string>());
            ArrayList names = new ArrayList(), values = new ArrayList();
            // Both lists are filled by the call, so the values are looked up by name rather than
            // by position.
            chart.GetPlugInConfigInfo(ref names, ref values);
            Assert.Equal(log, values[names.IndexOf("SuiteFileFolderName")]);
            Assert.Equal("Vic_RxAGC", values[names.IndexOf("YAxisParamName")]);
        }

        [Fact]
        public void GenerateChartFillsTheSortedGridOfTheFirstCombinationAndTrackbarsPickAnother()
        {
            Configure("Vic_RxAGC");
            Tick("Agg2_State");
            Click("generateChartButton_Click");

            // X values become the columns and Z values the row headers, both in ascending order,
            // whatever order the runs come in.
            Assert.Equal(new[] { "1930", "1940", "1950" }, Grid.Columns.Cast<DataGridViewColumn>().Select(c => c.Name));
            Assert.Equal(new[] { "1710", "1720", "1730" }, Grid.Rows.Cast<DataGridViewRow>().Select(r => r.HeaderCell.Value.ToString()));
            Assert.Equal("-98", Cell("1710", "1930"));
            Assert.NotNull(Graph("graph").Image);

            TrackBar state = Field<Panel>("PanelAggressors").Controls.OfType<TrackBar>().Single();
            // Setting Value raises ValueChanged at once, which reselects the Agg2_State
            // combination and rebuilds the grid; that is why the same cell now reads -102.2
            // instead of -98.
            state.Value = 1;
            Assert.Equal("-102.2", Cell("1710", "1930"));

            // The reference scan has no Agg2_State values: its trackbar keeps 0..10 and moving it
            // changes nothing.
            Configure("Vic_RefRxAGC");
            Tick("Agg2_State");
            Click("generateChartButton_Click");
            // There is no assertion here, so this step passes as long as moving the trackbar
            // throws nothing.
            Field<Panel>("PanelAggressors").Controls.OfType<TrackBar>().Single().Value = 3;
        }

        [Fact]
        public void LegacyModeBuildsTheGridFromTheConverterRowsOfTheDataSet()
        {
            Configure("Vic_RxDelta", "MEASUREMENTS: Noise Profiler");
            // checkBox1 switches generation to the data set's converter rows, which is why a data
            // set name is given above.
            Field<CheckBox>("checkBox1").Checked = true;
            Click("generateChartButton_Click");

            // Three X values by three Z values, the same shape as in the aggressor mode.
            Assert.Equal(3, Grid.Columns.Count);
            Assert.Equal(3, Grid.Rows.Count);
            // On and Off runs share X and Z; the later (Off) value stays.
            Assert.Equal("1.8", Cell("1710", "1930"));
        }

        [Fact]
        public void RedrawUsesTheTypedYLimits()
        {
            Configure("Vic_RxAGC");
            Tick("Agg2_State");
            Click("generateChartButton_Click");
            Field<ComboBox>("cbYmin").Text = "-120";
            Field<ComboBox>("cbYmax").Text = "-70";
            // The limits are typed as text and only take effect when the redraw handler runs.
            Click("button1_Click");

            Assert.Equal(-120f, Graph("graph").YAxisScaleMinimum);
            Assert.Equal(-70f, Graph("graph").YAxisScaleMaximum);
        }

        [Fact]
        public void AutoPlotWritesTheDefaultChartsSplitByTheFileDiscriminators()
        {
            // No configuration file exists yet, so the plugin writes its default one and plots its
            // default charts. Each name joins the log name, the file's discriminators and the Y
            // name, which gives five pictures.
            chart.AutoGenerateChart(log, null, null, true, true);

            Assert.True(File.Exists(ConfigFile));
            Assert.Equal(new[]
            {
                "SN0001_1201_0930_GSM_1800_LTE_B2_AggState=NPTScan_ Agg2_State=Off_Vic_RxAGC.png",
                "SN0001_1201_0930_GSM_1800_LTE_B2_AggState=NPTScan_ Agg2_State=Off_Vic_RxDelta.png",
                "SN0001_1201_0930_GSM_1800_LTE_B2_AggState=NPTScan_Vic_RxAGC.png",
                "SN0001_1201_0930_GSM_1800_LTE_B2_AggState=NPTScan_Vic_RxDelta.png",
                "SN0001_1201_0930_GSM_1800_LTE_B2_AggState=RefScan_Vic_RefRxAGC.png",
            }, Pngs(scratch));
        }

        [Fact]
        public void AutoPlotTakesYLimitsForTheVictimTechnologyFromTheConfig()
        {
            // This is a header line, a marker line, one chart row (data set, X, Y, Z, Y minimum, Y
            // maximum) and a discriminator row.
            File.WriteAllLines(ConfigFile, new[]
            {
                "header", "marker",
                "MEASUREMENTS: Noise Profiler,Vic_Chan_DLFreq,Vic_RxAGC,Agg_Chan_ULFreq,YMIN=-110;YMIN_VIC_LTE=-125,YMAX=-60;YMAX_VIC_GSM=-50",
                "Plot_Discriminators: Agg2_State",
            });
            chart.AutoGenerateChart(log, null, null, true, false);

            // The victim-specific YMIN_VIC_LTE (-125) overrides YMIN (-110). YMAX_VIC_GSM does not
            // apply to this victim, so the plain YMAX (-60) stays.
            Assert.Equal(-125f, Graph("oGraph").YAxisScaleMinimum);
            Assert.Equal(-60f, Graph("oGraph").YAxisScaleMaximum);
            // The single chart row is split by Agg2_State into two pictures.
            Assert.Equal(2, Pngs(scratch).Length);
        }

        [Fact]
        public void ProcessFolderSavesDefaultPlotsOrOneChartPerYName()
        {
            string input = Path.Combine(scratch, "in"), output = Path.Combine(scratch, "out");
            Directory.CreateDirectory(input);
            // Moving the log out of scratch leaves the input folder holding exactly one log.
            File.Move(log, Path.Combine(input, Path.GetFileName(log)));
            Field<TextBox>("inputFolderTextBox").Text = input;
            Field<TextBox>("outputFolderTextBox").Text = output;
            Field<CheckBox>("cbFolderDefaultPlots").Checked = true;
            Click("processFolderButton_Click");
            // With default plots on, the five default charts of the one log land in the output
            // folder.
            Assert.Equal(5, Pngs(output).Length);

            // The output folder is cleared so the second run's names are compared alone.
            Directory.Delete(output, true);
            Field<CheckBox>("cbFolderDefaultPlots").Checked = false;
            Field<CheckBox>("checkBox1").Checked = true;
            Field<ComboBox>("dataSetNamecomboBox").Text = "MEASUREMENTS: Noise Profiler";
            Field<ComboBox>("xAxisParamcomboBox").Text = "Vic_Chan_DLFreq";
            Field<ComboBox>("zAxisParamcomboBox").Text = "Agg_Chan_ULFreq";
            // A comma-separated Y list gives one chart per name, named after the log plus the Y
            // name and a trailing underscore.
            Field<ComboBox>("yAxisParamcomboBox").Text = "Vic_RxAGC,Vic_RxDelta";
            Click("processFolderButton_Click");
            Assert.Equal(new[] { "SN0001_1201_0930_Vic_RxAGC_.png", "SN0001_1201_0930_Vic_RxDelta_.png" }, Pngs(output));
        }

        [Fact]
        public void SettingsCheckBoxesPersistAndAreReadBackAtStart()
        {
            Field<CheckBox>("cbEnableAutoPlot").Checked = false;
            Field<CheckBox>("cbOpenFolderAfterSave").Checked = true;
            // The host reads and sets the open-folder state, here from the control's own thread.
            bool open;
            // GetAutoFolderOpenState reports the box's state, which was set just above.
            chart.GetAutoFolderOpenState(out open);
            Assert.True(open);

            // The second plugin reads the same settings file in this test's folder, so it sees the
            // states saved by the first.
            using (Chart3DPlugin next = new Chart3DPlugin())
            {
                Assert.False(Field<CheckBox>("cbEnableAutoPlot", next).Checked);
                Assert.True(Field<CheckBox>("cbOpenFolderAfterSave", next).Checked);
            }
            chart.AutoFolderOpenState(false);
            Assert.False(Field<CheckBox>("cbOpenFolderAfterSave").Checked);
            // With auto plot off, FinalizeDataLogging plots nothing.
            chart.AutoGenerateChart(log, null, null, true, true);
            // No picture appears in scratch even though the log is there.
            Assert.Empty(Pngs(scratch));
        }

        [Fact]
        public void ResetUIClearsTheBoxesTheListAndTheGrid()
        {
            Configure("Vic_RxAGC");
            Tick("Agg2_State");
            Click("generateChartButton_Click");
            chart.ResetUI();

            // The test name survives the reset, while the suite file name, the aggressor list and
            // the grid are emptied.
            Assert.Equal("MultiRadioNoiseProfiler", Field<TextBox>("testNameTextBox").Text);
            Assert.Equal("", Field<TextBox>("suiteFileNameTextBox").Text);
            Assert.Empty(Field<CheckedListBox>("checkedListBox_Aggressors").Items);
            Assert.Equal(0, Grid.Rows.Count);
        }

        [Fact]
        public void GetChartDataReadsThePointsThatPlotChartPointsDraws()
        {
            string small = Path.Combine(scratch, "small.xml");
            // There are four runs over X in {1,2} and Z in {5,6}, which form a full 2 by 2 grid in
            // shuffled order.
            File.WriteAllText(small, "<SuiteLog SerialNumber=\"S\"><Test Name=\"T\">"
                + "<Run><Param Name=\"X\" Value=\"1\" /><Param Name=\"Y\" Value=\"-90.5\" /><Param Name=\"Z\" Value=\"5\" /></Run>"
                + "<Run><Param Name=\"X\" Value=\"2\" /><Param Name=\"Y\" Value=\"-91\" /><Param Name=\"Z\" Value=\"6\" /></Run>"
                + "<Run><Param Name=\"X\" Value=\"2\" /><Param Name=\"Y\" Value=\"-93\" /><Param Name=\"Z\" Value=\"5\" /></Run>"
                + "<Run><Param Name=\"X\" Value=\"1\" /><Param Name=\"Y\" Value=\"-92\" /><Param Name=\"Z\" Value=\"6\" /></Run>"
                + "</Test></SuiteLog>");

            ChartPointCollection points = chart.GetChartData(small, "T", "X", "Y", "Z");
            // Points come back in file order, one per run, with no sorting or merging.
            Assert.Equal(new[] { "1 -90.5 5", "2 -91 6", "2 -93 5", "1 -92 6" }, points.Select(p => p.X + " " + p.Y + " " + p.Z));
            chart.PlotChartPoints(points);
            Assert.Equal("Y", Graph("graph").YAxisTitle);
            // The points of the 2 by 2 grid, given in no order, make a green surface.
            Bitmap image = Graph("graph").Image;
            // A pixel counts as green when its green channel beats both red and blue by more than
            // 40.
            int green = Enumerable.Range(0, image.Width * image.Height).Select(i => image.GetPixel(i % image.Width, i / image.Width)).Count(c => c.G > c.R + 40 && c.G > c.B + 40);
            Assert.True(green > 1000, green + " green pixels");
        }

        [Fact]
        public void BadInputIsReportedInTheStatusBox()
        {
            // On the example log these three names give counts that differ, so an empty collection
            // comes back with the message in the status box.
            Assert.Empty(chart.GetChartData(log, Test, "Vic_Chan_DLFreq", "Vic_RxAGC", "Agg_Chan_ULFreq"));
            Assert.StartsWith("Unequal number of x, y and z data points", Status);
            // An empty path gives null rather than an empty collection.
            Assert.Null(chart.GetChartData("", Test, "X", "Y", "Z"));
            Assert.StartsWith("Exception Suite log file cannot be empty", Status);

            chart.GenerateChart(Path.Combine(scratch, "missing.xml"));
            Assert.Equal("Invalid suite path specified", Status);
            Configure("Vic_RxAGC");
            Click("generateChartButton_Click");
            Assert.Equal("Please select aggressors to process and plot charts", Status);
            // Aggressors are still unticked here, so the "No Y axis specified" message shows that
            // the Y check comes before the aggressor check.
            Field<ComboBox>("yAxisParamcomboBox").Text = "";
            Click("generateChartButton_Click");
            Assert.Equal("No Y axis specified", Status);
        }
    }
}
