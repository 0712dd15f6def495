using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using NPTGUI;
using Xunit;

namespace NPTGUI.Tests
{
    // The tool runs from its own folder, where SubSysNPT_NET.dll lies and ..\Databases holds the
    // shipped NPT_TechInfo.xml, as it is installed.
    public class NPTGUITests : IDisposable
    {
        static readonly Type program = typeof(MainForm).Assembly.GetType("NPTGUI.Program");
        readonly string dir = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/') + "/";
        readonly List<Form> forms = new List<Form>();

        public NPTGUITests()
        {
            // The tool adds ..\Databases\ to its base folder, which ends with a separator in a
            // program's own domain but not in the test runner's (Mono keeps the setup as given).
            var setup = (AppDomainSetup)typeof(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.Instance | BindingFlags.NonPublic)
                .GetValue(AppDomain.CurrentDomain);
            setup.ApplicationBase = dir;
            Environment.CurrentDirectory = dir;
            // Mono writes the tool's files in C:\Talvavan\QDART\Temp\ (kept as written) once
            // that folder is there as C:/Talvavan/QDART/Temp under the current folder.
            Directory.CreateDirectory(Path.Combine(dir, "C:", "Talvavan", "QDART", "Temp"));
        }

        public void Dispose()
        {
            foreach (Form form in forms)
                form.Dispose();
        }

        static T Get<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(o);
        }

        static CommandLineParameters Parse(params string[] args)
        {
            return (CommandLineParameters)program.GetMethod("PopulateCommandLineObject", BindingFlags.Static | BindingFlags.NonPublic)
                .Invoke(null, new object[] { args });
        }

        MainForm Open(CommandLineParameters parameters)
        {
            var form = new MainForm(parameters);
            forms.Add(form);
            return form;
        }

        static string RunMain(params string[] args)
        {
            TextWriter console = Console.Out;
            var output = new StringWriter();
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
            return Enumerable.Range(1, 5).Where(i => Get<CheckBox>(form, "chkboxChList" + i).Checked)
                .Select(i => Get<NumericUpDown>(form, "ncStart" + i).Value + ".." + Get<NumericUpDown>(form, "ncStop" + i).Value
                    + "/" + Get<TextBox>(form, "tbStep" + i).Text).ToArray();
        }

        [Fact]
        public void Window_FillsModesBandsChannelsAndChainsFromTheDatabase_AndRefillsThemOnChange()
        {
            MainForm form = Open(new CommandLineParameters());
            ComboBox mode = Get<ComboBox>(form, "cbMode"), band = Get<ComboBox>(form, "cbBand");

            Assert.Equal(new[] { "LTE", "WLAN", "GPS" }, Items(mode));
            Assert.Equal(new[] { "B7", "B41" }, Items(band));
            Assert.Equal(new[] { "20850..21100/250" }, Rows(form));
            Assert.Equal(new[] { "0", "2" }, Items(Get<ComboBox>(form, "cbChain")));
            Assert.Equal(new[] { "10M", "20M" }, Items(Get<ComboBox>(form, "cbBW")));

            band.SelectedItem = "B41";
            Assert.Equal(new[] { "40140..40620/480" }, Rows(form));

            mode.SelectedItem = "WLAN";
            Assert.Equal(new[] { "2.4G" }, Items(band));
            Assert.Equal(new[] { "1..11/5" }, Rows(form));
            Assert.Equal("WLAN0", Get<string>(form, "ChipID"));
            // The single channel is kept within the band's edges.
            NumericUpDown channel = Get<NumericUpDown>(form, "ncSingleChannel");
            Assert.Equal(new[] { 1m, 11m }, new[] { channel.Minimum, channel.Maximum });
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
            Assert.Contains("SubSysNPT_NET.dll [ Version 1.0.0.0]", RunMain("/version"));
        }

        [Fact]
        public void ArgumentsWithoutRun_OpenTheWindowPreconfigured_AndChannelsOutsideTheBandAreRefused()
        {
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
            Assert.False(Get<bool>(form, "AutoCloseApp_CLI"));
            Assert.True(form.Visible);
        }

        [Fact]
        public void InvalidArguments_PrintTheirErrors_LogThem_AndEndWithCode2()
        {
            string prefix = "bad" + Guid.NewGuid().ToString("N");
            try
            {
                string output = RunMain("/tech=XYZ", "/band=B7", "/autocloseapp=true", "/logfileprefix=" + prefix);

                Assert.Contains("ERROR: Invalid option used with /tech. Available options are: " + Environment.NewLine + "LTE", output);
                Assert.Contains("Exiting because of invalid arguments", output);
                // Mono keeps the log's Windows name (a file in the current folder) but maps it when
                // reading, so the test sees that it was written.
                Assert.Single(Directory.GetFiles(dir, "*QDART_NPTAutomationErrorLog_" + prefix + "_*.txt", SearchOption.AllDirectories));
                Assert.Equal(2, Environment.ExitCode);
            }
            finally
            {
                Environment.ExitCode = 0;
            }
        }

        [Fact]
        public void Parsing_KeepsGoodArgumentsAndTheLastError()
        {
            CommandLineParameters bad = Parse("/TECH=LTE", "/nosuch=1", "band=B7", "/run");
            Assert.Equal("LTE", bad.tech);
            Assert.Equal("Invalid command line argument format: run. Are you missing an = sign ?" + Environment.NewLine, bad.errorString);

            Assert.StartsWith("Invalid command line argument format: band=B7. Are you missing a / prefix ?", Parse("/x=1", "band=B7").errorString);
            Assert.StartsWith("Invalid command line argument: x", Parse("band=B7", "/x=1").errorString);
            // A help or version word anywhere wins, even inside a value.
            Assert.True(Parse("/tech=LTE", "/logfolderpath=c:\\help").helpMode);
        }

        [Fact]
        public void Database_AddsTheNR5GFilesBesideIt()
        {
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
                Assert.Equal(new[] { "2070833..2084999/100" }, Rows(form));
            }
            finally
            {
                File.Delete(extra);
            }
        }
    }
}
