/*
 * Builds a four-case TestPlan from the catalogue and writes it with TestTreeGenerator to an .xtt
 * file in a per-test folder. One test checks the XML tree, and the other checks what
 * XttConverter_NPT makes of it. Each test calls GenerateTree to get the same tree. The cases cover
 * a plain aggressor/victim pair, battery power, a second WLAN aggressor and a self-desense case.
 * Parameter and the converter test's value lambda look values up by parameter name.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using TestPlanPlugin;
using XTTConverter;
using Xunit;

namespace TestPlanPluginTests
{
    public class TreeTests : IDisposable
    {
        /// <summary>
        /// Runs once, before TreeOptions is first loaded.
        /// </summary>
        static TreeTests() { Host.SetBaseDirectory(); }

        readonly string folder = Path.Combine(Path.GetTempPath(), "npt-trees-" + Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            if (Directory.Exists(folder))
                Directory.Delete(folder, true);
        }

        string GenerateTree()
        {
            TreeOptions.initializeOptionsFromXML();
            var plan = new TestPlan();
            // Takes the first catalogue match and clones it, so the edits below change only the
            // plan's copy.
            Func<Func<TestCase, bool>, TestCase> pick = match => TreeOptions.getCases().First(match).Clone();

            TestCase lteVsWlan = pick(c => c.AggBandID == "LTE_B7 B7" && c.AggBandwidth == "10MHz" && c.VicTech == "WLAN");
            lteVsWlan.Voltage = "3.8";
            TestCase wlanVsGps = pick(c => c.AggTech == "WLAN" && c.VicTech == "GPS");
            wlanVsGps.DevicePowerType = DevicePowerTypeEnum.Battery;
            // Adding AggTech2 and its band, channels and ID turns this LTE B41 against GPS case
            // into one with a second WLAN aggressor.
            TestCase withSecondAggressor = pick(c => c.AggBandID == "LTE_B41 B41" && c.VicTech == "GPS");
            withSecondAggressor.AggTech2 = "WLAN";
            withSecondAggressor.AggBandID2 = "WLAN_2G 2.4G";
            withSecondAggressor.AggBand2 = "2.4G";
            withSecondAggressor.AggChans2 = "1,6";
            withSecondAggressor.ID2 = "1 WLAN0";
            // A victim-only self-desense case, which has no aggressor group after conversion.
            TestCase selfDesense = TreeOptions.getSelfDesenseOnlyCases().First().Clone();
            plan.TestCases.AddRange(new[] { lteVsWlan, wlanVsGps, withSecondAggressor, selfDesense });

            bool result;
            // The constructor does all the work and reports success only through the out
            // parameter.
            new TestTreeGenerator(plan, folder, "NPTTree.xtt", false, out result);
            Assert.True(result);
            return Path.Combine(folder, "NPTTree.xtt");
        }

        static string Parameter(XElement test, string name)
        {
            // Single throws unless exactly one Parameter under the test has this name.
            return test.Descendants("Parameter").Where(p => (string)p.Attribute("Name") == name).Select(p => (string)p.Attribute("Value")).Single();
        }

        [Fact]
        public void TreeGenerator_WritesAFolderPerCaseWithItsTestsLoopsAndParameters()
        {
            // The root Folder holds a single folder named after the file without its extension.
            XElement main = XDocument.Load(GenerateTree()).Root.Element("Folder").Elements().Single();
            Assert.Equal("NPTTree", (string)main.Attribute("TestName"));
            // NPT_GetUUTID comes first, then one child per case in plan order, named
            // aggressor__vs__victim.
            Assert.Equal(new[] { "NPT_GetUUTID", "LTE_B7__vs__WLAN_2.4G", "WLAN_2.4G__vs__GPS_GPS_L1", "WLAN2.4G_LTE_B41__vs__GPS_GPS_L1", "B7__Standalone" },
                         main.Elements().Select(e => (string)e.Attribute("TestName")));

            XElement[] cases = main.Elements("Folder").ToArray();
            // Each case folder opens with logging and power supply setup, runs its main test, sets
            // the power supply again and closes logging.
            Assert.Equal(new[] { "RFCal_QDART_InitializeDataLogging", "NPT_InitPowerSupply", "NPT_CheckPhoneCommAndPhoneMode", "NPT_LTE_vs_WLAN", "NPT_InitPowerSupply", "RFCal_QDART_FinalizeDataLogging" },
                         cases[0].Elements("Test").Select(e => (string)e.Attribute("TestName")));
            XElement lteVsWlan = cases[0].Elements("Test").ElementAt(3);
            Assert.Equal("NPT_B7_vs_2.4G", (string)lteVsWlan.Attribute("RealName"));
            // The first nested Parameter of the main test holds the aggressor band ID.
            Assert.Equal("LTE_B7 B7", (string)lteVsWlan.Element("Parameter").Element("Parameter").Attribute("Value"));
            // The power of 23 and the "3 10MHz" bandwidth ID come from the catalogue, and "0"
            // marks a case that is not self-desense.
            Assert.Equal(new[] { "1 WLAN0", "23", "3 10MHz", "0" },
                         new[] { "WLAN ID", "Aggressor1 LTE Tx Power", "Aggressor1 LTE Tx Bandwidth", "Self Desense" }.Select(n => Parameter(lteVsWlan, n)));
            // The voltage set on the case lands on the power supply test that follows the logging
            // setup.
            Assert.Equal("3.8", Parameter(cases[0].Element("Test").ElementsAfterSelf().First(), "Voltage Level"));

            // Battery power resets the phone.
            Assert.Equal("NPT_WLAN_vs_GPS", (string)cases[1].Elements("Test").ElementAt(2).Attribute("TestName"));
            // For the battery case, the power supply test carries reset method 1, and
            // NPT_ResetPhone comes just before the closing logging step.
            Assert.Equal("1", Parameter(cases[1].Elements("Test").ElementAt(1), "Phone Reset Method"));
            Assert.Equal("NPT_ResetPhone", (string)cases[1].Elements("Test").Reverse().Skip(1).First().Attribute("TestName"));

            // The second aggressor's on/off and channel loops hold the main test.
            XElement onOff = cases[2].Element("Folder"), channels = onOff.Element("Folder");
            // The outer loop runs Action over 2 then 1, and the inner loop runs the second
            // aggressor's channels 1 and 6.
            Assert.Equal("Action 2,1", (string)onOff.Element("ParamLoop").Attribute("Parameter") + " " + (string)onOff.Element("ParamLoop").Attribute("Values"));
            Assert.Equal("Aggressor Channel List 1,6", (string)channels.Element("ParamLoop").Attribute("Parameter") + " " + (string)channels.Element("ParamLoop").Attribute("Values"));
            Assert.Equal(new[] { "NPT_WLANAgg", "NPT_LTE_vs_GPS" }, channels.Elements("Test").Select(e => (string)e.Attribute("TestName")));
            XElement secondAggressor = channels.Element("Test");
            // The WLAN aggressor test takes index 2, the plan's WLAN ID and chain 1.
            Assert.Equal(new[] { "2", "1 WLAN0", "1" }, new[] { "Aggressor Index", "WLAN ID", "Aggressor WLAN Chain" }.Select(n => Parameter(secondAggressor, n)));
            // After the loops, an NPT_WLANAgg_OFF test with Action 0 sits in the case folder
            // itself.
            Assert.Equal("0", Parameter(cases[2].Elements("Test").Single(t => (string)t.Attribute("RealName") == "NPT_WLANAgg_OFF"), "Action"));

            // The victim-only case's main test is LTE against LTE with the self-desense flag set
            // to 1.
            Assert.Equal("1", Parameter(cases[3].Elements("Test").Single(t => (string)t.Attribute("TestName") == "NPT_LTE_vs_LTE"), "Self Desense"));
        }

        [Fact]
        public void Converter_TurnsTheTreeIntoOnDeviceTestCases()
        {
            // The converter takes the .xtt path and returns a document whose root is read here.
            XElement source = new XttConverter_NPT().ConvertXttToXML(GenerateTree()).Root;

            Assert.Equal(new[] { "NPTTree", "NPT" }, new[] { (string)source.Element("FileName"), (string)source.Element("TestType") });
            // The second aggressor's loops are left out; the copy of its test in the case folder stays.
            Assert.Equal(new[] { "LTE_B7__vs__WLAN_2.4G", "WLAN_2.4G__vs__GPS_GPS_L1", "WLAN2.4G_LTE_B41__vs__GPS_GPS_L1", "B7__Standalone" },
                         source.Elements("TestCase").Select(t => (string)t.Element("Name")));

            XElement lteVsWlan = source.Element("TestCase");
            XElement[] groups = lteVsWlan.Element("ParameterGroups").Elements().ToArray();
            // Each group label is its group attribute, Index and Name; the names keep an
            // underscore on the side with no band.
            Assert.Equal(new[] { "Aggressor 1 B7_", "Victim 1 _2.4G" },
                         groups.Select(g => (string)g.Attribute("group") + " " + (string)g.Attribute("Index") + " " + (string)g.Element("Name")));
            // Single requires each parameter name to occur once under the given parent.
            Func<XElement, string, string> value = (parent, name) =>
                parent.Descendants("Parameter").Single(p => (string)p.Element("Name") == name).Element("Value").Value;
            Assert.Equal("LTE_B7 B7", value(groups[0], "RF Mode"));
            Assert.Equal("WLAN_2G 2.4G", value(groups[1], "RF Mode"));
            Assert.Equal("0", value(lteVsWlan.Element("CommonParameters"), "Self Desense"));
            // Neither a Calibration Scan nor an Aggressor parameter survives the conversion.
            Assert.DoesNotContain(lteVsWlan.Descendants("Name"), n => n.Value == "Calibration Scan" || n.Value == "Aggressor");

            // A self-desense case has no aggressor group.
            Assert.Equal(new[] { "Victim" }, source.Elements("TestCase").Last().Descendants("ParameterGroup").Select(g => (string)g.Attribute("group")));
        }
    }
}
