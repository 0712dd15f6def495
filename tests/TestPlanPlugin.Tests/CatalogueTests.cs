/*
 * Checks the case lists TreeOptions builds from the options database, the band-label stripping and
 * Clone of TestCase, and a save/load round trip through XMLHandler. The static constructor calls
 * Host.SetBaseDirectory once, and each test that reads the catalogue loads it first with
 * initializeOptionsFromXML. The expected counts and strings follow the database contents.
 */
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using TestPlanPlugin;
using Xunit;

namespace TestPlanPluginTests
{
    public class CatalogueTests
    {
        /// <summary>
        /// Runs once before the first test of the class.
        /// </summary>
        static CatalogueTests() { Host.SetBaseDirectory(); }

        [Fact]
        public void Catalogue_BuildsEveryCaseListFromTheDatabase()
        {
            // The getters below read what this loads, so it must run first.
            TreeOptions.initializeOptionsFromXML();

            // LTE (2 bands, 4 bandwidths) and WLAN (1 ID) as aggressors against their compatible
            // victims, then one victim-only set per victim tech.
            Assert.Equal(35, TreeOptions.getCases().Count);
            // 35 cases in all with 29 not self-desense leaves 6 self-desense cases in getCases.
            Assert.Equal(29, TreeOptions.getCases().Count(c => !c.SelfDesense));
            // No case uses GPS as an aggressor, and WLAN faces WLAN only in a self-desense case.
            Assert.DoesNotContain(TreeOptions.getCases(), c => c.AggTech == "GPS" || (c.AggTech == "WLAN" && c.VicTech == "WLAN" && !c.SelfDesense));

            // Single also checks that exactly one case matches B7 at 10MHz against a WLAN victim.
            TestCase wlanVictim = TreeOptions.getCases().Single(c => c.AggBandID == "LTE_B7 B7" && c.AggBandwidth == "10MHz" && c.VicTech == "WLAN");
            Assert.Equal(new[] { "B7", "2.4G", "1 WLAN0", "SSS(20850,21100,250)", "SSS(1,11,5)" },
                         new[] { wlanVictim.AggBand, wlanVictim.VicBand, wlanVictim.ID, wlanVictim.AggChans, wlanVictim.VicChans });

            // Victim-only cases: LTE may transmit (self desense), WLAN and GPS only receive.
            Assert.Equal(4, TreeOptions.getSelfDesenseOnlyCases().Count);
            // Every victim-only case has an LTE victim, SelfDesense true and "-1" as its aggressor
            // band ID.
            Assert.All(TreeOptions.getSelfDesenseOnlyCases(), c => Assert.Equal(new object[] { "LTE", true, "-1" }, new object[] { c.VicTech, c.SelfDesense, c.AggBandID }));
            // The rx-only list holds WLAN, then GPS, in that order.
            Assert.Equal(new[] { "WLAN", "GPS" }, TreeOptions.getRxOnlyCases().Select(c => c.VicTech));

            // Carrier aggregation: LTE against LTE only, 4 aggressor x 4 victim expansions.
            Assert.Equal(16, TreeOptions.getLTECAOnlyCases().Count);
            Assert.All(TreeOptions.getLTECAOnlyCases(), c => Assert.Equal("LTE LTE", c.AggTech + " " + c.VicTech));
            // For this database the LTE carrier aggregation list and the multi-tech one are equal.
            Assert.Equal(TreeOptions.getLTECAOnlyCases(), TreeOptions.getMultiTechCAOnlyCases());
            Assert.Equal(new[] { "B7", "B41" }, TreeOptions.getCABands());
            // Maps a bare band name back to its full band ID.
            Assert.Equal("LTE_B41 B41", TreeOptions.getCABandIDfromBand("B41"));

            // The two bandwidth IDs appear twice, in the same order.
            Assert.Equal(new[] { "3 10MHz", "5 20MHz", "3 10MHz", "5 20MHz" }, TreeOptions.getAgg2Cases().Select(c => c.BandwidthID));
            Assert.Equal("1 WLAN0", TreeOptions.getAgg3Cases().Single().ID);
            Assert.True(TreeOptions.IsTxAllowedForVictim("LTE"));
            Assert.False(TreeOptions.IsTxAllowedForVictim("GPS"));
        }

        [Fact]
        public void TestCase_StripsBandLabelsAndCloneRebuildsThemWithThePlanValues()
        {
            // scell2band is passed by name after the thirteen positional arguments.
            var source = new TestCase("LTE", "LTE_B7 B7", "WLAN", "B2", "1", "6", "2 5M", "3 10M", "", "", "1 WLAN0", "", "", scell2band: "LTE_B41 B41")
            {
                IsChecked = true, NumRBs = "25", Voltage = "3.8", DevicePowerType = DevicePowerTypeEnum.Battery, FTMAPIType = FTMAPI.RFFTM
            };

            // Everything up to the first space goes; a label without one leaves the band empty.
            Assert.Equal(new[] { "B7", "LTE_B7 B7", "", "5M", "10M" },
                         new[] { source.AggBand, source.AggBandID, source.VicBand, source.Bandwidth, source.AggBandwidth });

            TestCase copy = source.Clone();
            // SCELL2Band comes out as "B41", stripped from the "LTE_B41 B41" ID by the same
            // first-space rule.
            Assert.Equal(new[] { "B7", "5M", "10M", "25", "3.8", "LTE_B41 B41", "B41" },
                         new[] { copy.AggBand, copy.Bandwidth, copy.AggBandwidth, copy.NumRBs, copy.Voltage, copy.SCELL2BandID, copy.SCELL2Band });
            // IsChecked was true on the source but is false on the copy, while the power type and
            // FTM API carry over.
            Assert.Equal(new object[] { DevicePowerTypeEnum.Battery, FTMAPI.RFFTM, false }, new object[] { copy.DevicePowerType, copy.FTMAPIType, copy.IsChecked });
            // Comparable still holds although IsChecked differs.
            Assert.True(copy.Comparable(source));
        }

        [Fact]
        public void SavedTestPlan_LoadsBackEqual()
        {
            TreeOptions.initializeOptionsFromXML();
            // Clones, so the edits below leave the catalogue's cases as they were.
            var plan = new ObservableCollection<TestCase>(TreeOptions.getCases().Take(5).Select(c => c.Clone()));
            // Non-default values, so the round trip shows that these fields are written and read
            // back.
            plan[0].SCELL2Band = "B41";
            plan[1].MeasAveragingType = MeasAveragingTypeEnum.Max;
            // The second save goes to a path where no file is yet, as a first save does.
            string first = Path.GetTempFileName(), second = first + ".xml";

            XMLHandler.SaveTestPlan(plan, first);
            ObservableCollection<TestCase> loaded = XMLHandler.LoadTestPlan(first);
            XMLHandler.SaveTestPlan(loaded, second);

            Assert.Equal(5, loaded.Count);
            Assert.Equal(new[] { "B41", "Max" }, new[] { loaded[0].SCELL2Band, loaded[1].MeasAveragingType.ToString() });
            // Identical text from both saves shows that loading keeps everything that saving
            // writes.
            Assert.Equal(File.ReadAllText(first), File.ReadAllText(second));
            // Loading a file that is not a test plan, here the test assembly, returns null instead
            // of throwing.
            Assert.Null(XMLHandler.LoadTestPlan(typeof(CatalogueTests).Assembly.Location));
        }
    }
}
