/*
 * Tests the tool's window and command line end to end. They open MainForm directly or run the
 * non-public Program.Main and PopulateCommandLineObject by reflection, read private controls and
 * fields by name, and check the files a run leaves in a temp folder. xUnit makes a new instance
 * for each test, so the constructor resets the base and current folders and creates that folder
 * for each test, and Dispose closes the opened forms and deletes it. A run started from the window
 * goes on after the click returns, so WaitForFiles pumps the message loop until the run's files
 * appear. Process-wide changes, such as the exit code or an extra database file, are undone in
 * finally blocks.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using NPTGUI;
using Xunit;

namespace NPTGUI.Tests
{
    // The tool runs from its own folder, where SubSysNPT_NET.dll lies and ..\Databases holds the
    // shipped NPT_TechInfo.xml, as it is installed.
    public class NPTGUITests : IDisposable
    {
        /// <summary>
        /// Program is looked up by name so that its non-public static Main and
        /// PopulateCommandLineObject can be invoked below.
        /// </summary>
        static readonly Type program = typeof(MainForm).Assembly.GetType("NPTGUI.Program");
        /// <summary>
        /// Trimming before appending leaves exactly one closing '/', whether or not the base folder
        /// already had one. Field initializers run before the constructor, so this is read before
        /// Host.SetBaseDirectory changes the setup.
        /// </summary>
        readonly string dir = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/') + "/";
        readonly List<Form> forms = new List<Form>();
        /// <summary>
        /// A new unique folder for each test instance, so file counts and globs see only this
        /// test's output.
        /// </summary>
        readonly string logs = Path.Combine(Path.GetTempPath(), "npt" + Guid.NewGuid().ToString("N"));

        public NPTGUITests()
        {
            // This must come before any MainForm is built, because the tool finds its database by
            // adding "..\Databases\" straight onto the base folder.
            Host.SetBaseDirectory();
            // The Version test moves the current folder, so it is set back here for every test.
            Environment.CurrentDirectory = dir;
            // Mono writes the tool's files in C:\Talvavan\QDART\Temp\ (kept as written) once
            // that folder is there as C:/Talvavan/QDART/Temp under the current folder.
            Directory.CreateDirectory(Path.Combine(dir, "C:", "Talvavan", "QDART", "Temp"));
            Directory.CreateDirectory(logs);
        }

        public void Dispose()
        {
            foreach (Form form in forms)
                form.Dispose();
            // Deleting recursively removes every file a run wrote, including those of runs a test
            // stopped early.
            Directory.Delete(logs, true);
        }

        static object Call(object o, string name, params object[] args)
        {
            // The lookup is by name alone, so it only works for a non-public instance method with
            // a single overload of that name.
            return o.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(o, args);
        }

        // Lets the window work until the run's chart is saved, the last of its files.
        string[] WaitForFiles(Func<bool> until = null)
        {
            // After 30 seconds it stops waiting and returns whatever is there, so a stalled run
            // fails on the assertions that follow, not by hanging.
            DateTime end = DateTime.Now.AddSeconds(30);
            while ((until != null ? !until() : Directory.GetFiles(logs, "*.png").Length == 0) && DateTime.Now < end)
            {
                // The run reports back through the window's message loop, so the loop must be
                // pumped here for the run to make progress and write its files.
                Application.DoEvents();
                Thread.Sleep(10);
            }
            // Sorted by full path, so the results .csv comes before its .png and _raw.csv, the
            // same order the command-line run test checks. Callers take [0] as the results file.
            return Directory.GetFiles(logs).OrderBy(f => f).ToArray();
        }

        static string[][] Csv(string path)
        {
            // This is a plain split on commas with no quoting. The time column, such as
            // "01-02-2020 3:04:05 PM", contains no comma, so the columns stay aligned.
            return File.ReadAllLines(path).Select(line => line.Split(',')).ToArray();
        }

        static double[] Column(string[][] csv, string name)
        {
            // A header that is missing gives -1, and then row[-1] throws, so a renamed column
            // fails the test loudly.
            int index = Array.IndexOf(csv[0], name);
            return csv.Skip(1).Select(row => double.Parse(row[index])).ToArray();
        }

        static T Get<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(o);
        }

        static CommandLineParameters Parse(params string[] args)
        {
            // Parses exactly as the tool does, without running Main, so tests can inspect the
            // resulting CommandLineParameters or hand it to MainForm.
            return (CommandLineParameters)program.GetMethod("PopulateCommandLineObject", BindingFlags.Static | BindingFlags.NonPublic)
                .Invoke(null, new object[] { args });
        }

        MainForm Open(CommandLineParameters parameters)
        {
            // Each form is recorded so that Dispose closes it even when an assertion fails first.
            var form = new MainForm(parameters);
            forms.Add(form);
            return form;
        }

        static string RunMain(params string[] args)
        {
            TextWriter console = Console.Out;
            var output = new StringWriter();
            // Main writes its usage and error text to the console, so it is captured here. The
            // finally block restores the real writer even when Main throws through Invoke.
            Console.SetOut(output);
            try
            {
                program.GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { args });
            }
            finally
            {
                Console.SetOut(console);
            }
            return output.ToString();
        }

        static string[] Items(ComboBox box)
        {
            return box.Items.Cast<object>().Select(i => i.ToString()).ToArray();
        }

        static string[] Rows(MainForm form)
        {
            // Only the channel lists whose boxes (1 to 5) are ticked are shown, each as
            // start..stop/step. For example, LTE B7 by default gives "20850..21100/250".
            return Enumerable.Range(1, 5).Where(i => Get<CheckBox>(form, "chkboxChList" + i).Checked)
                .Select(i => Get<NumericUpDown>(form, "ncStart" + i).Value + ".." + Get<NumericUpDown>(form, "ncStop" + i).Value
                    + "/" + Get<TextBox>(form, "tbStep" + i).Text).ToArray();
        }

        /// <summary>
        /// Setting SelectedItem raises the same change events a user's pick would, so each
        /// assignment below checks that the dependent lists are refilled from the database.
        /// </summary>
        [Fact]
        public void Window_FillsModesBandsChannelsAndChainsFromTheDatabase_AndRefillsThemOnChange()
        {
            MainForm form = Open(new CommandLineParameters());
            ComboBox mode = Get<ComboBox>(form, "cbMode"), band = Get<ComboBox>(form, "cbBand");

            Assert.Equal(new[] { "LTE", "WLAN", "GPS" }, Items(mode));
            Assert.Equal(new[] { "B7", "B41" }, Items(band));
            Assert.Equal(new[] { "20850..21100/250" }, Rows(form));
            Assert.Equal(new[] { "0", "2" }, Items(Get<ComboBox>(form, "cbChain")));
            Assert.Equal(new[] { "10MHz", "20MHz" }, Items(Get<ComboBox>(form, "cbBW")));
            // Each LTE band opens with 10 MHz to receive and transmit.
            Func<object[]> bandwidths = () => new[] { Get<ComboBox>(form, "cbBW").SelectedItem, Get<ComboBox>(form, "cbTxBW").SelectedItem };
            Assert.Equal(new[] { "10MHz", "10MHz" }, bandwidths());

            band.SelectedItem = "B41";
            Assert.Equal(new[] { "40140..40620/480" }, Rows(form));
            Assert.Equal(new[] { "10MHz", "10MHz" }, bandwidths());

            mode.SelectedItem = "WLAN";
            Assert.Equal(new[] { "2.4G" }, Items(band));
            Assert.Equal(new[] { "1..11/5" }, Rows(form));
            Assert.Equal("WLAN0", Get<string>(form, "ChipID"));
            // The single channel is kept within the band's edges.
            NumericUpDown channel = Get<NumericUpDown>(form, "ncSingleChannel");
            Assert.Equal(new[] { 1m, 11m }, new[] { channel.Minimum, channel.Maximum });

            // A GNSS band runs as a single channel.
            mode.SelectedItem = "GPS";
            // Only the forced tick is checked here, not the channel range.
            Assert.True(Get<CheckBox>(form, "chkBoxSingleChMode").Checked);
        }

        [Fact]
        public void Help_PrintsTheUsageAndEnds()
        {
            string output = RunMain("/help");

            Assert.Contains("QDART_NoiseProfilingTool.exe /logfileprefix=LTETest1", output);
            Assert.Contains("wlanphyid", output);
        }

        [Fact]
        public void Version_PrintsTheDllFileVersion()
        {
            // The DLL is found beside the tool from another current folder, here the database's.
            Environment.CurrentDirectory = Path.Combine(dir, "..", "Databases");
            Assert.Contains("SubSysNPT_NET.dll [ Version 1.0.0.0]", RunMain("/version"));
        }

        [Fact]
        public void ArgumentsWithoutRun_OpenTheWindowPreconfigured_AndChannelsOutsideTheBandAreRefused()
        {
            // WLAN 2.4G allows channels 1 to 11. The start of 0 is therefore refused and replaced
            // by 1, while the stop of 6 and the default step of 5 stay, which gives "1..6/5".
            MainForm form = Open(Parse("/tech=WLAN", "/band=2.4G", "/chainsub=3", "/samplenum=5", "/logfileprefix=W1",
                "/chlist1start=0", "/chlist1stop=6", "/limittesting=fixedlimit", "/limitrx0=-90"));

            Assert.Equal("WLAN", Get<ComboBox>(form, "cbMode").Text);
            Assert.Equal("2.4G", Get<ComboBox>(form, "cbBand").Text);
            Assert.Equal(3, Get<int>(form, "WLANrxChainMask"));
            Assert.Equal("5", Get<TextBox>(form, "tbNoOfAverages").Text);
            Assert.True(Get<RadioButton>(form, "radioButtonLimitLine").Checked);
            Assert.Equal("-90", Get<TextBox>(form, "tbLimitLineRX0").Text);
            Assert.Equal(new[] { "1..6/5" }, Rows(form));
            Assert.Contains("ERROR: Value provided for Ch list 1 start  channel is out of valid range", Get<string>(form, "errorString"));
            // No /autocloseapp was given, so the window stays open instead of closing itself after
            // a run.
            Assert.False(Get<bool>(form, "AutoCloseApp_CLI"));
            Assert.True(form.Visible);
        }

        [Fact]
        public void InvalidArguments_PrintTheirErrors_LogThem_AndEndWithCode2()
        {
            // The unique prefix makes the glob below match only this test's error log.
            string prefix = "bad" + Guid.NewGuid().ToString("N");
            try
            {
                string output = RunMain("/tech=XYZ", "/band=B7", "/startdelay=5001", "/autocloseapp=true", "/logfileprefix=" + prefix);

                Assert.Contains("ERROR: Invalid option used with /tech. Available options are: " + Environment.NewLine + "LTE", output);
                Assert.Contains("ERROR: Value provided with /startdelay is not a valid number", output);
                Assert.Contains("Exiting because of invalid arguments", output);
                // Mono keeps the log's Windows name (a file in the current folder) but maps it when
                // reading, so the test sees that it was written.
                Assert.Single(Directory.GetFiles(dir, "*QDART_NPTAutomationErrorLog_" + prefix + "_*.txt", SearchOption.AllDirectories));
                Assert.Equal(2, Environment.ExitCode);
            }
            finally
            {
                // Exit code 2 would otherwise carry over into the command-line run test, which
                // expects 0.
                Environment.ExitCode = 0;
            }
        }

        [Fact]
        public void Parsing_KeepsGoodArgumentsAndTheLastError()
        {
            // Every argument is still read after an error: /TECH is matched without regard to case
            // and is kept, while errorString holds only the last of the three faults.
            CommandLineParameters bad = Parse("/TECH=LTE", "/nosuch=1", "band=B7", "/run");
            Assert.Equal("LTE", bad.tech);
            Assert.Equal("Invalid command line argument format: run. Are you missing an = sign ?" + Environment.NewLine, bad.errorString);

            // Swapping the order of the two bad arguments swaps which message survives, so the
            // later error replaces the earlier one.
            Assert.StartsWith("Invalid command line argument format: band=B7. Are you missing a / prefix ?", Parse("/x=1", "band=B7").errorString);
            Assert.StartsWith("Invalid command line argument: x", Parse("band=B7", "/x=1").errorString);
            // A help or version word anywhere wins, even inside a value.
            Assert.True(Parse("/tech=LTE", "/logfolderpath=c:\\help").helpMode);
        }

        [Fact]
        public void Database_AddsTheNR5GFilesBesideIt()
        {
            // An extra mmW database beside the shipped one. The finally block deletes it so that
            // other tests see only the three shipped modes.
            string extra = Path.Combine(dir, "..", "Databases", "NPT_TechInfo_NR5G_mmW.xml");
            File.WriteAllText(extra, "<ArrayOfTechInfo><TechInfo><Alias>NR5GMMW</Alias><VisibleOnGUI><string>true</string></VisibleOnGUI>"
                + "<BandAndChannels><BandToChans><Band>150 NR5G n261</Band><Chans>SSS(2070833,2084999,100)</Chans><Bandwidths><string>4 100 MHz</string></Bandwidths></BandToChans></BandAndChannels>"
                + "</TechInfo></ArrayOfTechInfo>");
            try
            {
                MainForm form = Open(new CommandLineParameters());
                ComboBox mode = Get<ComboBox>(form, "cbMode");

                Assert.Equal("NR5GMMW", Items(mode).Last());
                Assert.True(Get<NumericUpDown>(form, "numeric_BmId").Visible);
                mode.SelectedItem = "NR5GMMW";
                // The three numbers in the file's Chans entry become the list's start, stop and
                // step.
                Assert.Equal(new[] { "2070833..2084999/100" }, Rows(form));
            }
            finally
            {
                File.Delete(extra);
            }
        }

        [Fact]
        public void CommandLineRun_WritesResultsRawReadingsAndChart_OneRowPerChannel_AndExitsWith0_AGnssRunKeepsItsReferenceScan()
        {
            // /autocloseapp lets Main return only when the run is done, so the files can be
            // checked straight away without WaitForFiles.
            RunMain("/tech=LTE", "/band=B7", "/samplenum=20", "/logfileprefix=run", "/logfolderpath=" + logs, "/run=true", "/autocloseapp=true");

            string[] files = Directory.GetFiles(logs).Select(Path.GetFileName).OrderBy(f => f).ToArray();
            Assert.Equal(3, files.Length);
            Assert.Matches(@"^run__LTEB7_\d{12}\.csv$", files[0]);
            Assert.Equal(new[] { ".csv", ".png", "_raw.csv" }.Select(end => Path.GetFileNameWithoutExtension(files[0]) + end), files);
            Assert.Equal(0, Environment.ExitCode);

            string[][] results = Csv(Path.Combine(logs, files[0]));
            Assert.Equal("Time,Mode,Band,Channel,Freq,Num of Averages,RX0,RX1", string.Join(",", results[0]));
            // Columns 1 to 5 are Mode, Band, Channel, Freq and Num of Averages. The step of 250
            // gives exactly two channels, 20850 and 21100.
            Assert.Equal(new[] { "LTE,B7,20850,2085,20", "LTE,B7,21100,2110,20" }, results.Skip(1).Select(row => string.Join(",", row.Skip(1).Take(5))));

            // One row per channel and chain: its readings, their mean, 95th percentile (nearest
            // rank: the 19th of 20) and maximum.
            string[][] raw = Csv(Path.Combine(logs, files[2]));
            Assert.Equal(new[] { "Time", "Mode", "Band", "Channel", "Freq", "RxId" }.Concat(Enumerable.Range(0, 20).Select(i => "RX" + i.ToString("D4")))
                .Concat(new[] { "RxAGC_Mean", "RxAGC_95thPercentile", "RxAGC_Max" }), raw[0]);
            // Rows alternate RxId 0 and 1 within each channel, which is why the check below keeps
            // the even rows for RX0.
            Assert.Equal(new[] { "20850,0", "20850,1", "21100,0", "21100,1" }, raw.Skip(1).Select(row => row[3] + "," + row[5]));
            foreach (string[] row in raw.Skip(1))
            {
                double[] readings = row.Skip(6).Take(20).Select(double.Parse).OrderBy(v => v).ToArray();
                double[] summary = row.Skip(26).Select(double.Parse).ToArray();
                // Compared to one decimal place only.
                Assert.Equal(readings.Average(), summary[0], 1);
                // With 20 sorted readings, the nearest rank for 95% is ceil(0.95 × 20) = 19, that
                // is index 18. The maximum is index 19.
                Assert.Equal(new[] { readings[18], readings[19] }, new[] { Math.Round(summary[1], 2), Math.Round(summary[2], 2) });
            }
            // The results file's RX0 is chain 0's mean from the raw file, rounded to 2 decimals.
            Assert.Equal(Column(raw, "RxAGC_Mean").Where((v, i) => i % 2 == 0).Select(v => Math.Round(v, 2)), Column(results, "RX0"));

            // A GNSS run keeps, in place of its results, the reference scan that the measuring
            // library leaves of its channel's readings, the picture of it and its summary.
            RunMain("/tech=GPS", "/logfileprefix=gps", "/logfolderpath=" + logs, "/run=true", "/autocloseapp=true");

            // Ordinal order puts '.' (46) before '_' (95) and 'S' before 'r', which gives .png,
            // .txt, _Summary.txt, then _raw.csv.
            string[] gnss = Directory.GetFiles(logs, "gps_*").Select(Path.GetFileName).OrderBy(f => f, StringComparer.Ordinal).ToArray();
            Assert.Matches(@"^gps__GPS_L1_CH1_\d{12}\.png$", gnss[0]);
            string gps = Path.GetFileNameWithoutExtension(gnss[0]);
            Assert.Equal(new[] { ".png", ".txt", "_Summary.txt", "_raw.csv" }.Select(end => gps + end), gnss);
            string[] scan = File.ReadAllLines(Path.Combine(logs, gps + ".txt"));
            string[] rx0 = Csv(Path.Combine(logs, gps + "_raw.csv"))[1];
            Assert.Equal(new[] { "Gen8", "9999 9999" }, scan.Take(2));
            // From the third line on, each line's second space-separated field is one RX0 reading,
            // in the same order as in the raw file.
            Assert.Equal(rx0.Skip(6).Take(20).Select(double.Parse), scan.Skip(2).Select(line => double.Parse(line.Split(' ')[1])));
            // From the fifth line on, each summary line ends in "<value> dBm", giving the mean,
            // 95th percentile and maximum rounded to 2 decimals.
            Assert.Equal(rx0.Skip(26).Select(v => Math.Round(double.Parse(v), 2)),
                File.ReadAllLines(Path.Combine(logs, gps + "_Summary.txt")).Skip(4).Select(line => double.Parse(Regex.Match(line, @"(\S+) dBm$").Groups[1].Value)));
        }

        [Fact]
        public void WindowRun_PlotsEachChainWithItsLimitLine_AndWritesTheDeltasFromTheLimit()
        {
            MainForm form = Open(new CommandLineParameters());
            Get<TextBox>(form, "tbLogFileFolder").Text = logs;
            Get<TextBox>(form, "tbNoOfAverages").Text = "5";
            Get<RadioButton>(form, "radioButtonLimitLine").Checked = true;
            Get<TextBox>(form, "tbLimitLineRX0").Text = "-99";
            // PerformClick only starts the run; WaitForFiles lets it finish.
            Get<Button>(form, "bnRunStop").PerformClick();

            string[][] results = Csv(WaitForFiles()[0]);

            Chart chart = Get<Chart>(form, "chart1");
            Assert.Equal(new[] { "RX0", "Limit_RX0", "RX1", "Limit_RX1" }, chart.Series.Select(s => s.Name));
            Assert.Equal(new[] { "20850" + Environment.NewLine + "2085", "21100" + Environment.NewLine + "2110" }, chart.Series["RX0"].Points.Select(p => p.AxisLabel));
            Assert.Equal(new[] { -99.0, -99.0 }, chart.Series["Limit_RX0"].Points.Select(p => p.YValues[0]));
            // RX1's limit is not set by the test, but it is -96 here.
            Assert.Equal(new[] { -96.0, -96.0 }, chart.Series["Limit_RX1"].Points.Select(p => p.YValues[0]));
            // Each delta is the reading minus the limit, so -99 becomes +99, rounded to 2
            // decimals.
            Assert.Equal(Column(results, "RX0").Select(v => Math.Round(v + 99, 2)), Column(results, "DELTA_RX0 (from Limit)"));
            Assert.Equal(Column(results, "RX1").Select(v => Math.Round(v + 96, 2)), Column(results, "DELTA_RX1 (from Limit)"));
            // The button's caption goes back from Stop to Run once the run has ended.
            Assert.Equal("Run", Get<Button>(form, "bnRunStop").Text);
        }

        [Fact]
        public void Stop_EndsTheRunEarly_AndSavesWhatWasMeasured()
        {
            // B41 from 40140 to 40620 in steps of 1 is 481 channels, so the run is long enough to
            // be stopped midway.
            MainForm form = Open(Parse("/tech=LTE", "/band=B41", "/chlist1step=1", "/logfolderpath=" + logs, "/run=true"));
            var results = Get<System.Collections.IList>(form, "ResList");
            // ResList grows by one entry per measured channel, so this waits until at least one
            // channel is done before stopping.
            WaitForFiles(() => results.Count > 0);

            Get<Button>(form, "bnRunStop").PerformClick();

            int rows = File.ReadAllLines(WaitForFiles()[0]).Length - 1;
            // At most 480 rows, one fewer than the 481 channels, which proves the run ended early.
            // At least 1 row proves that what was measured was still saved.
            Assert.InRange(rows, 1, 480);
            // The chart shows one point per saved row, nothing more.
            Assert.Equal(rows, Get<Chart>(form, "chart1").Series["RX0"].Points.Count);
        }

        [Fact]
        public void DeltaRun_AgainstAParentFile_ReportsTheWorstDeltaOfEachChain()
        {
            // Written into the tool's folder, not the temp folder, so that WaitForFiles()[0] is
            // still this run's results file.
            string parent = Path.Combine(dir, "parent" + Guid.NewGuid().ToString("N") + ".csv");
            File.WriteAllLines(parent, new[] { "Time,Mode,Band,Channel,Freq,Num of Averages,RX0,RX1",
                "01-02-2020 3:04:05 PM,LTE,B7,20850,2085,20,-120,-80", "01-02-2020 3:04:06 PM,LTE,B7,21100,2110,20,-110,-80" });
            try
            {
                MainForm form = Open(Parse("/tech=LTE", "/band=B7", "/limittesting=deltawithparent", "/parentdatafile=" + parent,
                    "/deltalimitrx0=2", "/logfolderpath=" + logs, "/run=true"));
                string[][] results = Csv(WaitForFiles()[0]);

                // RX0 lies about 20 dB above the parent at 20850 and 10 dB at 21100; RX1 about 20 dB below.
                Assert.Equal(new[] { "Yes", "20850", "2085" }, new[] { "tbLimitExcdRX0", "tbMaxChanRX0", "tbMaxFreqRX0" }.Select(name => Get<TextBox>(form, name).Text));
                // The readings vary from run to run, so only a range around the expected 20 dB is
                // checked.
                Assert.InRange(double.Parse(Get<TextBox>(form, "tbMaxDeltaRX0").Text), 15, 25);
                Assert.Equal(new[] { "No", "" }, new[] { "tbLimitExcdRX1", "tbMaxDeltaRX1" }.Select(name => Get<TextBox>(form, name).Text));
                Assert.Equal(new[] { -120.0, -110.0 }, Get<Chart>(form, "chart1").Series["Parent_RX0"].Points.Select(p => p.YValues[0]));
                // A delta from the parent is the reading minus the parent's value. For example,
                // against -120 it is v + 120.
                Assert.Equal(Column(results, "RX0").Zip(new[] { 120.0, 110.0 }, (v, p) => Math.Round(v + p, 2)), Column(results, "DELTA_RX0 (from Parent)"));
            }
            finally
            {
                File.Delete(parent);
            }
        }

        [Fact]
        public void Transients_AreMarked3Or6dBAboveTheMean_OnlyWhenTicked()
        {
            MainForm form = Open(new CommandLineParameters());
            // This tick gives the chart four chains, RX0 to RX3. InitializeChart is called
            // directly to build their series without starting a run.
            Get<CheckBox>(form, "cb_LTEC2C3").Checked = true;
            Get<CheckBox>(form, "cbTransientCheck").Checked = true;
            Call(form, "InitializeChart");
            Chart chart = Get<Chart>(form, "chart1");
            // Means -99.2 (peak 3.2 above), -98 (8 above), -98 (8 above) and -100.
            double[][] chains = { new[] { -100, -100, -100, -100, -96.0 }, new[] { -100, -100, -100, -100, -90.0 },
                new[] { -100, -100, -100, -100, -90.0 }, new[] { -100, -100, -100, -100, -100.0 } };
            // Each buffer is 40 bytes, room for the 5 doubles of one chain's readings at 8 bytes
            // each.
            IntPtr[] buffers = chains.Select(c => { IntPtr b = Marshal.AllocHGlobal(40); Marshal.Copy(c, 0, b, 5); return b; }).ToArray();
            try
            {
                // rssiCBack is called as the measuring library would call it: for each of the four
                // chains a channel, frequency, mean and readings pointer, then the reading count
                // of 5.
                Action measure = () => Call(form, "rssiCBack", 20850, 2085.0, -99.0, buffers[0], 20850, 2085.0, -98.0, buffers[1],
                    20850, 2085.0, -98.0, buffers[2], 20850, 2085.0, -100.0, buffers[3], 5);
                measure();
                // A peak more than 3 dB above the mean gets Star5 (3.2 above), one more than 6 dB
                // above gets Star10 (8 above), and the flat chain gets no marker.
                Assert.Equal(new[] { MarkerStyle.Star5, MarkerStyle.Star10, MarkerStyle.Star10, MarkerStyle.None },
                    new[] { "RX0", "RX1", "RX2", "RX3" }.Select(name => chart.Series[name].Points[0].MarkerStyle).ToArray());

                Get<CheckBox>(form, "cbTransientCheck").Checked = false;
                measure();
                // The second call adds point 1 to each series, and with the box unticked none of
                // them is marked.
                Assert.All(new[] { "RX0", "RX1", "RX2", "RX3" }, name => Assert.Equal(MarkerStyle.None, chart.Series[name].Points[1].MarkerStyle));
            }
            finally
            {
                // The buffers are unmanaged, so they are freed here even if an assertion failed.
                foreach (IntPtr b in buffers)
                    Marshal.FreeHGlobal(b);
            }
        }
    }
}
