/*
 * Builds a test-tree document through the automation interface from a TestPlan. Each TestCase
 * becomes one folder of setup, aggressor-loop, measurement and cleanup test nodes, all placed
 * under a single main folder. The constructor does the whole job in one pass: it walks
 * SourceTestPlan.TestCases in order and reports success through its out flag, which turns true
 * only after every case has been built. Two helper methods fill in the parameters for the second
 * and third aggressors, and TreeOptions supplies the short technology names and the per-technology
 * parameter lists. Some TestCase fields are rewritten during the pass, so generation changes the
 * plan that was passed in.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using QC.QSPRAutomationInterface;
using System.Threading;
using System.Text.RegularExpressions;

namespace TestPlanPlugin
{
    /// <summary>
    /// Holds no state beyond the plan it was built from. All the work happens in the constructor,
    /// so creating an instance is what generates and writes the file. Callers read the outcome from
    /// the out parameter, not from the object.
    /// </summary>
    public class TestTreeGenerator
    {
        /// <summary>
        /// Kept so the per-case loop can read SourceTestPlan.TestCases.Count when deciding whether
        /// battery-powered devices get a phone reset around each case. It is the same list the loop
        /// iterates.
        /// </summary>
        private TestPlan SourceTestPlan;

        /// <summary>
        /// folderPath may be null, and then the user picks a folder; cancelling leaves result false
        /// with nothing created. fileName is joined to the folder for the output path, and with its
        /// last four characters removed it names the main folder. It must therefore be at least
        /// four characters long, or Remove throws. result is false on every early return, including
        /// the exit inside the loop when no script node can be created.
        /// </summary>
        public TestTreeGenerator(TestPlan sourceTestPlan, string folderPath, string fileName, bool run, out bool result)
        {
            // Set first so that each early return leaves the caller holding false.
            result = false;

            SourceTestPlan = sourceTestPlan;

            if (folderPath == null)
            {
                // SelectSaveFolder returns null when the dialog ends with anything other than OK.
                // That cancels the whole generation before the automation application is started,
                // so nothing is deleted or written.
                folderPath = SelectSaveFolder();

                if (folderPath == null)
                {
                    return;
                }
            }
            else
            {
                // Create the directory if it doesn't exist yet.
                Directory.CreateDirectory(folderPath);
            }

            // The file name is used exactly as given and no extension is added here, so the
            // caller's fileName alone decides what the path ends with.
            string fullPath = Path.Combine(folderPath, fileName);

            // Delete the tree if it already exists
            try
            {
                // File.Delete does nothing when the file is absent. Any other exception, such as a
                // locked file, is swallowed and the run continues, so the save below meets the
                // same file.
                File.Delete(fullPath);
            }
            catch { }

            // Alias for SourceTestPlan.TestCases. Entries are modified in place during the loop
            // (AggTech for self-desense cases, plus SubId_Victim and BandwidthID2 in the
            // MultiTechCA path), so the caller's plan shows those changes afterwards.
            List<TestCase> testCaseList = sourceTestPlan.TestCases;
            // A new automation Application is created for each generation. Exit() is called both
            // on the early return inside the loop and after the final save.
            QC.QSPRAutomationInterface.Application qsprApp = new QC.QSPRAutomationInterface.Application(true);
            XTTDocument xttDoc = qsprApp.NewXTT();
            // An empty path addresses the document root. The two properties set here apply at that
            // level, and the main folder for this plan is created beneath it.
            TestNode xttNode = xttDoc.GetTestNode("");
            xttNode.SetTestProperty("EnableDatabase", false);
            xttNode.SetTestProperty("TreeType", "DVT");
            // Removes any test named StartUp from the new document before the plan's folders are
            // added.
            xttDoc.DeleteTest("StartUp");

            // To avoid spurious "TestPlugin not registered" errors if SUITE plugin is added right away
            Thread.Sleep(100);

            // Dll Path
            string dllPath;
            // Uses the SUITE DLL from a fixed install location when it exists there, and otherwise
            // uses the copy beside the running application. BaseDirectory ends in a separator, so
            // the appended dot segment resolves to that same directory.
            if (File.Exists("C:\\HTE\\Tools\\SUITE-3G-EV\\Bin\\SubSysNPT_NET.dll"))
            {
                dllPath = "C:\\HTE\\Tools\\SUITE-3G-EV\\Bin\\SubSysNPT_NET.dll";
            }
            else
            {
                dllPath = AppDomain.CurrentDomain.BaseDirectory + ".\\SubSysNPT_NET.dll";
            }
            // The DLL is attached and the document saved to fullPath before any folders are built.
            // The parameterless Save() after the loop is the only other write, so if generation
            // stops midway the file holds only this early state.
            xttDoc.AddSUITEDll(dllPath);
          
            // Save the file
            xttDoc.SaveAsQSPRFormat(fullPath);

            // Removes the last four characters of fileName, so "Plan.abc" becomes "Plan". Every
            // per-case folder is created under this one folder, after the single NPT_GetUUTID test
            // added next.
            TestNode mainFolderNode = xttNode.CreateFolder(fileName.Remove(fileName.Length - 4, 4));

            // UUT
            mainFolderNode.AddTest("NPT_GetUUTID", "NPT_GetUUTID");

            // One Toggle delay shared by the power-on and the matching power-off
            // NPT_InitPowerSupply nodes of each case, so both ends of a case use the same value.
            long phoneOffWaitTime = 3000;

            // Create a node for each test case
            foreach (TestCase testCase in testCaseList)
            {
                // In a self-desense case the plan's aggressor technology is replaced. AggTech
                // becomes GSM when the victim technology contains TDSCDMA and LTE otherwise, so
                // the name lookups and parameter lists below follow that choice. The write goes
                // into the shared TestCase, so the plan keeps the replaced value after generation.
                if (testCase.SelfDesense)
                {
                    if (testCase.VicTech.Contains("TDSCDMA"))
                    {
                        testCase.AggTech = "GSM";
                    }
                    else
                    {
                        testCase.AggTech = "LTE";
                    }
                }

                // Almost every branch below compares these two short names rather than the raw
                // AggTech and VicTech strings. Values checked include "LTE", "GSM", "MM",
                // "NR5GSUB6", "NR5GMMW", "WLAN", "BT", "FM", "NFC" and "WiGig".
                string nameOnAggTechNode = TreeOptions.getNameOnNode(testCase.AggTech);
                string nameOnVicTechNode = TreeOptions.getNameOnNode(testCase.VicTech);

                // An extra aggressor is detected only by comparing AggTech2 and AggTech3 with
                // String.Empty. A null value also counts as present, because null is not equal to
                // the empty string.
                bool hasAggTech2 = false;
                bool hasAggTech3 = false;

                // Check if there are 2 aggs
                if (testCase.AggTech2 != String.Empty)
                {
                    hasAggTech2 = true;
                }

                if (testCase.AggTech3 != String.Empty)
                {
                    hasAggTech3 = true;
                }

                // Check if there are multiple SCCs
                bool isCASCC = false;
                // The four DLCA flags are cumulative, not exclusive: a case with SCELL2 to SCELL5
                // bands all set turns on all four, and each if/else chain below tests the widest
                // flag first. All four require LTE on both sides and no SUB6 or MMW marker in the
                // SCELL2 to SCELL5 band IDs. SCELL6 and SCELL7 are not consulted.
                bool isLTEvsLTE3DLCA = false;
                bool isLTEvsLTE4DLCA = false;
                bool isLTEvsLTE5DLCA = false;
                bool isCA6SCCDLCA = false;
              
                // isCASCC only checks that SCELL2Band is empty. Any LTE-versus-LTE case without a
                // second cell therefore gets the plain AggBand__vs__VicBand folder name, whatever
                // its band IDs contain.
                if (nameOnAggTechNode.Equals("LTE")
                    && nameOnVicTechNode.Equals("LTE")
                    && testCase.SCELL2Band.Equals(""))
                {
                    isCASCC = true;
                }

                // Example: LTE vs LTE with SCELL2Band "B3", SCELL3Band "B7" and no SUB6 or MMW IDs
                // sets this flag and the 4DLCA flag below. It does not set 5DLCA or CA6SCC,
                // because SCELL4Band is empty.
                if (nameOnAggTechNode.Equals("LTE")
                    && nameOnVicTechNode.Equals("LTE")
                    && !testCase.SCELL2Band.Equals("")
                    && !testCase.SCELL2BandID.Contains("SUB6")
                    && !testCase.SCELL3BandID.Contains("SUB6")
                    && !testCase.SCELL4BandID.Contains("SUB6")
                    && !testCase.SCELL5BandID.Contains("SUB6")
                    && !testCase.SCELL2BandID.Contains("MMW")
                    && !testCase.SCELL3BandID.Contains("MMW")
                    && !testCase.SCELL4BandID.Contains("MMW")
                    && !testCase.SCELL5BandID.Contains("MMW"))
                {
                    isLTEvsLTE3DLCA = true;
                }

                // Same test as the flag above with SCELL3Band also required, so every case that
                // sets this flag has also set isLTEvsLTE3DLCA.
                if (nameOnAggTechNode.Equals("LTE")
                    && nameOnVicTechNode.Equals("LTE")
                    && !testCase.SCELL2Band.Equals("")
                    && !testCase.SCELL3Band.Equals("")
                    && !testCase.SCELL2BandID.Contains("SUB6")
                    && !testCase.SCELL3BandID.Contains("SUB6")
                    && !testCase.SCELL4BandID.Contains("SUB6")
                    && !testCase.SCELL5BandID.Contains("SUB6")
                    && !testCase.SCELL2BandID.Contains("MMW")
                    && !testCase.SCELL3BandID.Contains("MMW")
                    && !testCase.SCELL4BandID.Contains("MMW")
                    && !testCase.SCELL5BandID.Contains("MMW"))
                {
                    isLTEvsLTE4DLCA = true;
                }

                // Adds the SCELL4Band requirement. A case reaching this flag carries three extra
                // cells beyond the victim band.
                if (nameOnAggTechNode.Equals("LTE")
                    && nameOnVicTechNode.Equals("LTE")
                    && !testCase.SCELL2Band.Equals("")
                    && !testCase.SCELL3Band.Equals("")
                    && !testCase.SCELL4Band.Equals("")
                    && !testCase.SCELL2BandID.Contains("SUB6")
                    && !testCase.SCELL3BandID.Contains("SUB6")
                    && !testCase.SCELL4BandID.Contains("SUB6")
                    && !testCase.SCELL5BandID.Contains("SUB6")
                    && !testCase.SCELL2BandID.Contains("MMW")
                    && !testCase.SCELL3BandID.Contains("MMW")
                    && !testCase.SCELL4BandID.Contains("MMW")
                    && !testCase.SCELL5BandID.Contains("MMW"))
                {
                    isLTEvsLTE5DLCA = true;
                }

                // Needs SCELL2 through SCELL5 bands all non-empty. It is the widest flag and is
                // tested first in each chain that uses these flags.
                if (nameOnAggTechNode.Equals("LTE")
                    && nameOnVicTechNode.Equals("LTE")
                    && !testCase.SCELL2Band.Equals("")
                    && !testCase.SCELL3Band.Equals("")
                    && !testCase.SCELL4Band.Equals("")
                    && !testCase.SCELL5Band.Equals("")
                    && !testCase.SCELL2BandID.Contains("SUB6")
                    && !testCase.SCELL3BandID.Contains("SUB6")
                    && !testCase.SCELL4BandID.Contains("SUB6")
                    && !testCase.SCELL5BandID.Contains("SUB6")
                    && !testCase.SCELL2BandID.Contains("MMW")
                    && !testCase.SCELL3BandID.Contains("MMW")
                    && !testCase.SCELL4BandID.Contains("MMW")
                    && !testCase.SCELL5BandID.Contains("MMW"))
                {
                    isCA6SCCDLCA = true;
                }

                // Folder Name
                string folderName;
                // Folder names are chosen in this order: self-desense first, then the DLCA flags
                // from widest to narrowest, then isCASCC, then the mixed-technology formats. Only
                // that final branch adds the extra aggressors as a prefix, so self-desense and LTE
                // CA folder names never mention AggTech2 or AggTech3.
                if (testCase.SelfDesense)
                {
                    // Name format for when we have a selfsense
                    folderName = testCase.VicBand + "__Standalone";
                }
                else if (isCA6SCCDLCA)
                {
                    // Example: AggBand "B1", VicBand "B3" and SCELL2 to SCELL5 bands "B7", "B20",
                    // "B28", "B40" give "B1__vs__B3_&_B7_&_B20_&_B28_&_B40". The narrower flags
                    // below drop trailing cells in the same pattern.
                    folderName = testCase.AggBand + "__vs__" + testCase.VicBand + "_&_" + testCase.SCELL2Band + "_&_" + testCase.SCELL3Band + "_&_" + testCase.SCELL4Band + "_&_" + testCase.SCELL5Band;
                }
                else if (isLTEvsLTE5DLCA)
                {
                    // Three extra cells: the SCELL5 band is left out even if set, which can happen
                    // only when it fails the other conditions of the widest flag.
                    folderName = testCase.AggBand + "__vs__" + testCase.VicBand + "_&_" + testCase.SCELL2Band + "_&_" + testCase.SCELL3Band + "_&_" + testCase.SCELL4Band;
                }
                else if (isLTEvsLTE4DLCA)
                {
                    folderName = testCase.AggBand + "__vs__" + testCase.VicBand + "_&_" + testCase.SCELL2Band + "_&_" + testCase.SCELL3Band;
                }
                else if (isLTEvsLTE3DLCA)
                {
                    // Only one extra cell is named here, e.g. "B1__vs__B3_&_B7".
                    folderName = testCase.AggBand + "__vs__" + testCase.VicBand + "_&_" + testCase.SCELL2Band;
                }
                else if (isCASCC)
                {
                    // No extra cells, so only the two band names appear, joined by "__vs__".
                    folderName = testCase.AggBand + "__vs__" + testCase.VicBand;
                }
                else
                {
                    // MM needs to have a special name format
                    if (TreeOptions.getNameOnNode(testCase.AggTech).Equals("MM"))
                    {
                        // An MM aggressor is named by its technology instead of a band, giving
                        // AggTech__vs__VicTech_VicBand.
                        folderName = testCase.AggTech + "__vs__" + testCase.VicTech + "_" + testCase.VicBand;
                    }
                    else if (nameOnAggTechNode.Contains("5G") || nameOnVicTechNode.Contains("5G") ||
                        testCase.SCELL2BandID.Contains("SUB6") || testCase.SCELL3BandID.Contains("SUB6") ||
                        testCase.SCELL4BandID.Contains("SUB6") || testCase.SCELL5BandID.Contains("SUB6") ||
                        testCase.SCELL2BandID.Contains("MMW") || testCase.SCELL3BandID.Contains("MMW") ||
                        testCase.SCELL4BandID.Contains("MMW") || testCase.SCELL5BandID.Contains("MMW"))
                    {

                        // Cases reach this branch when either short name contains 5G, or an SCELL2
                        // to SCELL5 ID carries SUB6 or MMW, and no earlier branch matched. Each
                        // non-empty band from SCELL2 to SCELL7 is appended in order, and empty
                        // ones are skipped. Example: AggBand "n78", VicBand "B3", SCELL2Band "n41"
                        // gives "n78__vs__B3_&_n41".
                        folderName = testCase.AggBand + "__vs__" + testCase.VicBand;
                        if (testCase.SCELL2Band.Length > 0)
                        {
                            folderName += "_&_" + testCase.SCELL2Band;
                        }
                        if (testCase.SCELL3Band.Length > 0)
                        {
                            folderName += "_&_" + testCase.SCELL3Band;
                        }
                        if (testCase.SCELL4Band.Length > 0)
                        {
                            folderName += "_&_" + testCase.SCELL4Band;
                        }
                        if (testCase.SCELL5Band.Length > 0)
                        {
                            folderName += "_&_" + testCase.SCELL5Band;
                        }
                        if (testCase.SCELL6Band.Length > 0)
                        {
                            folderName += "_&_" + testCase.SCELL6Band;
                        }
                        if (testCase.SCELL7Band.Length > 0)
                        {
                            folderName += "_&_" + testCase.SCELL7Band;
                        }

                    }

                    else
                    {
                        // Default format for the remaining technologies. For example, AggTech
                        // "GSM", AggBand "900", VicTech "WCDMA" and VicBand "B1" give
                        // "GSM_900__vs__WCDMA_B1".
                        folderName = testCase.AggTech + "_" + testCase.AggBand + "__vs__" + testCase.VicTech + "_" + testCase.VicBand;
                    }

                    // Adding the second agg to the name.
                    if (hasAggTech2)
                    {
                        // The second aggressor is prefixed before the third, so the third ends up
                        // outermost. With AggTech2 "WLAN", AggBand2 "2G", AggTech3 "BT" and
                        // AggBand3 "1", a name "X" becomes "BT1_WLAN2G_X". Technology and band are
                        // joined without a separator, and an MM aggressor contributes only its
                        // technology name.
                        if (TreeOptions.getNameOnNode(testCase.AggTech2).Equals("MM"))
                        {
                            folderName = testCase.AggTech2 + "_" + folderName;
                        }
                        else
                        {
                            folderName = testCase.AggTech2 + testCase.AggBand2 + "_" + folderName;
                        }
                    }

                    // Adding the third agg to the name.
                    if (hasAggTech3)
                    {
                        if (TreeOptions.getNameOnNode(testCase.AggTech3).Equals("MM"))
                        {
                            folderName = testCase.AggTech3 + "_" + folderName;
                        }
                        else
                        {
                            folderName = testCase.AggTech3 + testCase.AggBand3 + "_" + folderName;
                        }
                    }
                }

                // Each test case gets its own folder under the main folder, and nodes run in the
                // order they are added. That order is: logging init, power-up, Fusion phone setup,
                // phone check, multi-aggressor reset, aggressor loop folders holding the
                // measurement node, aggressor OFF nodes, a second multi-aggressor reset,
                // power-down or phone reset, and logging finalize. Nodes whose condition does not
                // hold for the case are skipped.
                TestNode testCaseFolderNode = mainFolderNode.CreateFolder(folderName);
                // Paired with one of two finalize nodes at the end of the case. The MultiTechCA
                // finalizer is chosen when the measurement script name contains MultiTechCA, and
                // the generic one otherwise.
                testCaseFolderNode.AddTest("RFCal_QDART_InitializeDataLogging", "InitializeDataLogging");

                // Power Supply
                if (testCase.DevicePowerType == DevicePowerTypeEnum.PowerSupply)
                {
                    // Powers the device from the supply before the case runs. The cleanup block at
                    // the end adds the same test with identical settings except Output state 0, so
                    // a change to the current limit, voltage or delay here has to be made there
                    // too.
                    TestNode powerSupplyTest = testCaseFolderNode.AddTest("NPT_InitPowerSupply", "NPT_InitPowerSupply");
                    powerSupplyTest.SetTestParameter("Phone Poweroff Method", 1);
                    powerSupplyTest.SetTestParameter("Current Limit", 4);
                    powerSupplyTest.SetTestParameter("Voltage Level", testCase.Voltage);
                    powerSupplyTest.SetTestParameter("Output state", 1);
                    powerSupplyTest.SetTestParameter("Toggle delay", phoneOffWaitTime);
                }

                // Fusion - Add Active Phone
                if (testCase.TargetDeviceType == TargetDeviceTypeEnum.Fusion)
                {
                    // Fusion targets register indices "0,1" with the hardware ID from
                    // DiagPortHWId, using fixed values for the other settings. Every parameter
                    // name is passed exactly as written, including the leading or trailing spaces
                    // some of them carry.
                    TestNode addActPhone = testCaseFolderNode.AddTest("NPT_AddActivePhone", "NPT_AddActivePhone");
                    addActPhone.SetTestParameter("Add Active Phone Index", "0,1");
                    addActPhone.SetTestParameter("Add Active Phone Method", "1");
                    addActPhone.SetTestParameter("Add Active Phone HWID", testCase.DiagPortHWId);
                    addActPhone.SetTestParameter("Add Active Phone Future Phone Access Method", "1");
                    addActPhone.SetTestParameter("Add Active Phone Technology", "LTE,NR5G");
                    addActPhone.SetTestParameter("Add Active Phone Name", "SDM855, SDX50");
                    addActPhone.SetTestParameter("Add Active Phone Max Num Reset On Retry", "3");
                    addActPhone.SetTestParameter("Register Callback ", "No");
                    addActPhone.SetTestParameter("Callback Event", "-1 ForgetAllCallbacks");
                    addActPhone.SetTestParameter("Callback Priority", "16");
                    addActPhone.SetTestParameter("Keep Previous Instances? ", "No");
                    addActPhone.SetTestParameter("Watch for Messages ? ", "No");
                    addActPhone.SetTestParameter("Marker Args", " ");
                    addActPhone.SetTestParameter(" Use Config Lookup For Marker Args", "No");
                    addActPhone.SetTestParameter("Enable DLF Logging ", "No ");
                    addActPhone.SetTestParameter("File Name Marker", "TEST");
                    addActPhone.SetTestParameter("List of Log Packets for DLF Logging", "0x5082,0x5260");
                    addActPhone.SetTestParameter("Ignore minor revision", "Yes");

                    // Chooses index 0 from the "0,1" list registered just above.
                    TestNode selectActPhone = testCaseFolderNode.AddTest("NPT_SelectActivePhone", "NPT_SelectActivePhone");
                    selectActPhone.SetTestParameter("Select Active Phone Index", "0");

                }

                //Check Phone Mode
                TestNode CheckPhoneModeTest = testCaseFolderNode.AddTest("NPT_CheckPhoneCommAndPhoneMode", "NPT_CheckPhoneCommAndPhoneMode");
                // Added to every case, whatever the device and power type. Only the reset method
                // set below varies between cases.
                CheckPhoneModeTest.SetTestParameter("Check All Expected Active Phones", "0");

                // In a battery-powered plan with more than one case, each case gets reset method
                // "1" here and an NPT_ResetPhone node at its end. A single-case plan gets neither.
                if (testCase.DevicePowerType == DevicePowerTypeEnum.Battery && SourceTestPlan.TestCases.Count > 1)
                {
                    CheckPhoneModeTest.SetTestParameter("Phone Reset Method", "1");
                }

                // NPT_ResetMultiAggInfo brackets the multi-aggressor part of the case. It is added
                // here, before the loop folders, and again after the OFF nodes, and only when a
                // second or third aggressor exists.
                if (hasAggTech2 || hasAggTech3)
                {
                    testCaseFolderNode.AddTest("NPT_ResetMultiAggInfo", "NPT_ResetMultiAggInfo");
                }

                // Placeholders, so that every variable is assigned on all paths. Only those on the
                // branch actually taken are replaced by nodes returned from CreateFolder or
                // AddTest; agg2ChanFolder, for example, keeps its placeholder when the second
                // aggressor is MM.
                TestNode agg2LoopNode = new TestNode();
                TestNode agg3LoopNode = new TestNode();
                TestNode agg2OnOffFolder = new TestNode();
                TestNode agg3ChanFolder = new TestNode();
                TestNode agg3OnOffFolder = new TestNode();
                TestNode agg2ChanFolder = new TestNode();

                // Short names of the extra aggressors. agg3TestName is read when deciding where
                // the second aggressor's folder goes, so the third aggressor's block has to run
                // first.
                string agg3TestName = "";
                string agg2TestName = "";

                // The third aggressor forms the outermost loop: case folder, then
                // AggTech3_Loop_OFF_ON, then (for non-MM) AggTech3_Loop_Chan holding the agg3
                // node. The second aggressor's folders and the measurement node nest inside the
                // innermost of these folders.
                if (hasAggTech3)
                {
                    agg3TestName = TreeOptions.getNameOnNode(testCase.AggTech3); // Aggressor

                    // The node added inside has test name "NPT_<short name>Agg" and ID
                    // "NPT_<AggTech3>Agg". That same ID is passed to the SetParamLoop calls below
                    // as the node whose parameter is looped.
                    agg3OnOffFolder = testCaseFolderNode.CreateFolder(testCase.AggTech3 + "_Loop_OFF_ON");

                    //Add NPT_Agg node

                    if (agg3TestName == "MM")
                    {
                        //Add NPT_MMAgg node in Main Agg Folder for MM Aggressor
                        agg3LoopNode = agg3OnOffFolder.AddTest("NPT_" + agg3TestName + "Agg", "NPT_" + testCase.AggTech3 + "Agg");
                    }

                    else
                    {
                        //Set Up Agg Test Folder for ON and OFF testing
                        agg3ChanFolder = agg3OnOffFolder.CreateFolder(testCase.AggTech3 + "_Loop_Chan");

                        //Add NPT_Agg node
                        agg3LoopNode = agg3ChanFolder.AddTest("NPT_" + agg3TestName + "Agg", "NPT_" + testCase.AggTech3 + "Agg");

                        //Change test ID if Agg cannot be placed within a Looping Channel folder
                        if (agg3TestName.Equals("LTE")
                          || agg3TestName.Equals("GSM")
                          || agg3TestName.Equals("WCDMA")
                          || agg3TestName.Equals("CDMA")
                          || agg3TestName.Equals("TDSCDMA"))
                        {
                            // Loop test IDs strip underscores, spaces and hyphens from the
                            // technology string, so "Tech_A-1 x" gives "TechA1xLoopChan". Cellular
                            // aggressors loop AggChans3 through "Aggressor1 Channel List".
                            string Cur_Test_Chan_SubFolder = testCase.AggTech3.Replace("_", "").Replace(" ", "").Replace("-", "") + "LoopChan";
                            agg3ChanFolder.SetParamLoop("Aggressor1 Channel List", testCase.AggChans3, "NPT_" + testCase.AggTech3 + "Agg", Cur_Test_Chan_SubFolder);

                        }
                        else if (agg3TestName.Equals("WLAN")
                              || agg3TestName.Equals("BT")
                              || agg3TestName.Equals("FM")
                              || agg3TestName.Equals("WiGig"))
                        {
                            // Connectivity aggressors use the parameter name without the 1. Any
                            // other short name, such as a 5G one or NFC, gets no channel loop; its
                            // channel list comes only from SetParams_StandaloneAggNode3.
                            string Cur_Test_Chan_SubFolder = testCase.AggTech3.Replace("_", "").Replace(" ", "").Replace("-", "") + "LoopChan";
                            agg3ChanFolder.SetParamLoop("Aggressor Channel List", testCase.AggChans3, "NPT_" + testCase.AggTech3 + "Agg", Cur_Test_Chan_SubFolder);
                        }
                    }

                    // Parameters are set after the node exists and before the Action loop is
                    // attached. The helper writes this aggressor's values under the slot-1
                    // parameter names and marks the node with Aggressor Index 3.
                    SetParams_StandaloneAggNode3(testCase, agg3LoopNode);
                    string ScriptAgg3_Test_ID = testCase.AggTech3.Replace("_", "").Replace(" ", "").Replace("-", "") + "LoopAction";
                    // The OFF_ON folder loops the node's Action parameter through "2,1", and
                    // everything later nested in this folder sits inside that loop. The Agg_OFF
                    // node added during cleanup sets Action 0 outside all loops.
                    agg3OnOffFolder.SetParamLoop("Action", "2,1", "NPT_" + testCase.AggTech3 + "Agg", ScriptAgg3_Test_ID);
                }

                if (hasAggTech2)
                {
                    // Short name for the second aggressor. It decides both whether a channel
                    // folder is created and which channel-list parameter the loop drives.
                    agg2TestName = TreeOptions.getNameOnNode(testCase.AggTech2); // Aggressor

                    // Where this folder goes depends on the third aggressor. It goes inside
                    // agg3OnOffFolder when agg3 is MM, since MM has no channel folder; inside
                    // agg3ChanFolder otherwise; and directly in the case folder when there is no
                    // third aggressor.
                    if (hasAggTech3)
                    {
                        if (agg3TestName == "MM")
                        {
                            agg2OnOffFolder = agg3OnOffFolder.CreateFolder(testCase.AggTech2 + "_Loop_OFF_ON");
                        }
                        else
                        {
                            agg2OnOffFolder = agg3ChanFolder.CreateFolder(testCase.AggTech2 + "_Loop_OFF_ON");
                        }
                    }
                    else
                    {
                        agg2OnOffFolder = testCaseFolderNode.CreateFolder(testCase.AggTech2 + "_Loop_OFF_ON");
                    }


                    // An MM second aggressor gets no channel folder. Its node, and later the
                    // measurement node, sit directly in agg2OnOffFolder.
                    if (agg2TestName == "MM")
                    {
                        //Add NPT_MMAgg node in Main Agg Folder for MM Aggressor
                        agg2LoopNode = agg2OnOffFolder.AddTest("NPT_" + agg2TestName + "Agg", "NPT_" + testCase.AggTech2 + "Agg");
                    }

                    else
                    {

                        //Set Up Agg Test Folder for ON and OFF testing
                        agg2ChanFolder = agg2OnOffFolder.CreateFolder(testCase.AggTech2 + "_Loop_Chan");

                        //Add NPT_Agg node
                        agg2LoopNode = agg2ChanFolder.AddTest("NPT_" + agg2TestName + "Agg", "NPT_" + testCase.AggTech2 + "Agg");

                        //Check if Aggressor cannot have chan sweeps can be place within the Loop_Chan folder
                        if (agg2TestName.Equals("LTE")
                          || agg2TestName.Equals("GSM")
                          || agg2TestName.Equals("WCDMA")
                          || agg2TestName.Equals("CDMA")
                          || agg2TestName.Equals("TDSCDMA"))
                        {
                            // Same ID scheme and same cellular parameter name as for the third
                            // aggressor, looping AggChans2 over the node whose ID is
                            // "NPT_<AggTech2>Agg".
                            string Cur_Test_Chan_SubFolder = testCase.AggTech2.Replace("_", "").Replace(" ", "").Replace("-", "") + "LoopChan";
                            agg2ChanFolder.SetParamLoop("Aggressor1 Channel List", testCase.AggChans2, "NPT_" + testCase.AggTech2 + "Agg", Cur_Test_Chan_SubFolder);
                        }
                        else if (agg2TestName.Equals("WLAN")
                              || agg2TestName.Equals("BT")
                              || agg2TestName.Equals("FM")
                              || agg2TestName.Equals("WiGig"))
                        {
                            // Connectivity case: the loop drives "Aggressor Channel List" with
                            // AggChans2.
                            string Cur_Test_Chan_SubFolder = testCase.AggTech2.Replace("_", "").Replace(" ", "").Replace("-", "") + "LoopChan";
                            agg2ChanFolder.SetParamLoop("Aggressor Channel List", testCase.AggChans2, "NPT_" + testCase.AggTech2 + "Agg", Cur_Test_Chan_SubFolder);
                        }
                        //Do not include any other Agg techs since Loop_Channel is an invalid folder since at least an LTE standalone agg will be on Per On/Off
                    }
                    // Writes agg 2's values under the slot-1 names with Aggressor Index 2. The
                    // same helper later configures the OFF node for this aggressor.
                    SetParams_StandaloneAggNode2(testCase, agg2LoopNode);

                    string ScriptAgg2_Test_ID = testCase.AggTech2.Replace("_", "").Replace(" ", "").Replace("-", "") + "LoopAction";

                    // Same Action loop as for the third aggressor. With both present, the
                    // measurement node ends up inside two nested Action loops and, for non-MM
                    // aggressors, two channel loops.
                    agg2OnOffFolder.SetParamLoop("Action", "2,1", "NPT_" + testCase.AggTech2 + "Agg", ScriptAgg2_Test_ID);
                }

                // Test
                string testCaseName = "NPT_" + nameOnAggTechNode + "_vs_" + nameOnVicTechNode;
                // Default script name and ID. Short names "GSM" and "LTE" with bands "900" and
                // "B1" give name "NPT_GSM_vs_LTE" and ID "NPT_900_vs_B1". The name picks the
                // script from the DLL, and the ID labels the node.
                string testCaseID = "NPT_" + testCase.AggBand + "_vs_" + testCase.VicBand;

                // Left null so the first AddTest below always runs. A null return from AddTest is
                // treated as a script the DLL does not provide.
                TestNode testScriptTestNode = null;
                // Only the RFFTM API switches to the MultiTechCA scripts, and only when both sides
                // are LTE, NR5GSUB6 or NR5GMMW. MMW anywhere (either side or any SCELL2 to SCELL7
                // ID) takes precedence over SUB6, which takes precedence over plain LTE. For
                // example, LTE vs LTE with SCELL3BandID containing SUB6 gives
                // NPT_NR5GSUB6MultiTechCA.
                if (testCase.FTMAPIType == FTMAPI.RFFTM)
                {
                    if (nameOnAggTechNode == "NR5GMMW" || nameOnAggTechNode == "NR5GSUB6" || nameOnAggTechNode == "LTE")
                    {
                        if (nameOnVicTechNode == "LTE" || nameOnVicTechNode == "NR5GSUB6" || nameOnVicTechNode == "NR5GMMW")
                        {

                            if (nameOnVicTechNode == "NR5GMMW" || nameOnAggTechNode == "NR5GMMW" || testCase.SCELL2BandID.Contains("MMW") || testCase.SCELL3BandID.Contains("MMW")
                                || testCase.SCELL4BandID.Contains("MMW") || testCase.SCELL5BandID.Contains("MMW") || testCase.SCELL6BandID.Contains("MMW") || testCase.SCELL7BandID.Contains("MMW"))
                            {
                                //MULTICA-CASE
                                testCaseName = "NPT_NR5GMMWMultiTechCA";
                            }
                            else if (nameOnVicTechNode == "NR5GSUB6" || nameOnAggTechNode == "NR5GSUB6" || testCase.SCELL2BandID.Contains("SUB6") || testCase.SCELL3BandID.Contains("SUB6")
                                || testCase.SCELL4BandID.Contains("SUB6") || testCase.SCELL5BandID.Contains("SUB6") || testCase.SCELL6BandID.Contains("SUB6") || testCase.SCELL7BandID.Contains("SUB6"))
                           {
                                testCaseName = "NPT_NR5GSUB6MultiTechCA";
                            }
                            else
                            {
                                testCaseName = "NPT_MultiTechCA";
                            }


                            // The ID grows only for pure-LTE DLCA cases, because the flags exclude
                            // SUB6 and MMW. For example, ID "NPT_B1_vs_B3" with SCELL2Band "B7"
                            // and only isLTEvsLTE3DLCA set becomes "NPT_B1_vs_B3_&_B7".
                            if (isCA6SCCDLCA)
                            {
                                testCaseID = testCaseID + "_&_" + testCase.SCELL2Band + "_&_" + testCase.SCELL3Band + "_&_" + testCase.SCELL4Band + "_&_" + testCase.SCELL5Band;
                            }
                            else if (isLTEvsLTE5DLCA)
                            {
                                testCaseID = testCaseID + "_&_" + testCase.SCELL2Band + "_&_" + testCase.SCELL3Band + "_&_" + testCase.SCELL4Band;
                            }
                            else if (isLTEvsLTE4DLCA)
                            {
                                testCaseID = testCaseID + "_&_" + testCase.SCELL2Band + "_&_" + testCase.SCELL3Band;
                            }
                            else if (isLTEvsLTE3DLCA)
                            {
                                testCaseID = testCaseID + "_&_" + testCase.SCELL2Band;
                            }
                        }
                    }
                }

                // When a second aggressor exists, this top-level node is still added.
                // testScriptTestNode is then replaced further down by the node added inside that
                // aggressor's loop folder, and only the replacement receives the parameters below.
                if (testScriptTestNode == null)
                {
                    // add test...
                    testScriptTestNode = testCaseFolderNode.AddTest(testCaseName, testCaseID);
                }

                // Retry names used when the first name is not found. "_vs_" shrinks to "vs", and
                // every DLCA case, whatever its width, uses NPT_LTEvsLTE_3DLCA while its ID still
                // lists all its cells. Example: LTE vs LTE with SCELL2 "B7" and SCELL3 "B20" gives
                // ID "NPT_B1vsB3_&_B7_&_B20".
                if (testScriptTestNode == null)
                {
                    testCaseName = "NPT_" + nameOnAggTechNode + "vs" + nameOnVicTechNode;
                    testCaseID = "NPT_" + testCase.AggBand + "vs" + testCase.VicBand;
                    if (isCA6SCCDLCA)
                    {
                        testCaseName = "NPT_LTEvsLTE_3DLCA";
                        testCaseID = testCaseID + "_&_" + testCase.SCELL2Band + "_&_" + testCase.SCELL3Band + "_&_" + testCase.SCELL4Band + "_&_" + testCase.SCELL5Band;
                    }
                    else if (isLTEvsLTE5DLCA)
                    {
                        testCaseName = "NPT_LTEvsLTE_3DLCA";
                        testCaseID = testCaseID + "_&_" + testCase.SCELL2Band + "_&_" + testCase.SCELL3Band + "_&_" + testCase.SCELL4Band;
                    }
                    else if (isLTEvsLTE4DLCA)
                    {
                        testCaseName = "NPT_LTEvsLTE_3DLCA";
                        testCaseID = testCaseID + "_&_" + testCase.SCELL2Band + "_&_" + testCase.SCELL3Band;
                    }
                    else if (isLTEvsLTE3DLCA)
                    {
                        testCaseName = "NPT_LTEvsLTE_3DLCA";
                        testCaseID = testCaseID + "_&_" + testCase.SCELL2Band;
                    }
                }

                // With a second aggressor, the measurement node goes into the innermost agg-2
                // folder under whichever name is current at this point. That is the channel
                // folder, or the OFF_ON folder when that aggressor is MM.
                if (hasAggTech2)
                {
                    if (TreeOptions.getNameOnNode(testCase.AggTech2) != "MM")
                    {
                        testScriptTestNode = agg2ChanFolder.AddTest(testCaseName, testCaseID);
                    }
                    else
                    {
                        testScriptTestNode = agg2OnOffFolder.AddTest(testCaseName, testCaseID);
                    }
                   
                }
                else if (testScriptTestNode == null)
                {
                    // add test...
                    testScriptTestNode = testCaseFolderNode.AddTest(testCaseName, testCaseID);
                }

                // Every name tried produced no node. The user is told, the application exits and
                // the constructor returns with result false. The file keeps only what the early
                // save wrote, and any remaining test cases are not processed.
                if (testScriptTestNode == null)
                {
                    // still didnt find it. Error, report and exit.
                    System.Windows.Forms.MessageBox.Show("Test Node for " + testCaseName + " not found in dll. Tree creation failed.");
                    result = false;
                    qsprApp.Exit();
                    return;
                }

                // Set parameters on test node

                // Except for MultiTechCA, 5G aggressors and MMW/SUB6 SCELL2 bands, the 3/4/5/6-DLCA
                // flags choose which DLCA parameters (power, RFM config, victim SCELLs) are set.
                if (!testCaseName.Contains("MultiTechCA") && !nameOnAggTechNode.Contains("5G")
                    && !testCase.SCELL2BandID.Contains("MMW") && !testCase.SCELL2BandID.Contains("SUB6"))
                {
                    // Under RFFTM, LTE vs LTE always receives a MultiTechCA name above, so this
                    // DLCA block only acts for other FTM API types. Power, RFM config and the
                    // SCELL1/SCELL2 victim settings are written for every DLCA width. Optional
                    // limits and RB values are skipped when their strings are empty.
                    if (isLTEvsLTE3DLCA || isLTEvsLTE4DLCA || isLTEvsLTE5DLCA || isCA6SCCDLCA)
                    {
                        testScriptTestNode.SetTestParameter("Tx Power", testCase.TxPower);
                        testScriptTestNode.SetTestParameter("Victim Tx Power", testCase.VictimTxPower);

                        testScriptTestNode.SetTestParameter("Excute Commands", testCase.ExcuteCommands);

                        testScriptTestNode.SetTestParameter("RFM Config", testCase.RFMConfigStr);
                        if (testCase.MaxTry != "")
                        {
                            testScriptTestNode.SetTestParameter("Max Recovery Attempts", testCase.MaxTry);
                        }
                        if (testCase.RxAGCLimit != "")
                        {
                            testScriptTestNode.SetTestParameter("Reference Scan Rx Power Max Limit ", testCase.RxAGCLimit);
                        }

                        if (testCase.RxDeltaLimit != "")
                        {
                            testScriptTestNode.SetTestParameter("Rx Delta Max Limit", testCase.RxDeltaLimit);
                        }

                        // The victim's own band and channels are written as SCELL1, and the plan's
                        // SCELL2 fields go to SCELL2, so SCELL numbers in these names line up with
                        // the plan's field numbers.
                        testScriptTestNode.SetTestParameter("Victim1 SCELL1 RF Mode", testCase.VicBandID);
                        testScriptTestNode.SetTestParameter("Victim1 SCELL1 Channel List", testCase.VicChans);
                        testScriptTestNode.SetTestParameter("Victim1 SCELL1 LTE Rx Bandwidth", testCase.BandwidthID);

                        testScriptTestNode.SetTestParameter("Victim1 SCELL2 RF Mode", testCase.SCELL2BandID);

                        if (testCase.SCELL2Chans != "")
                        {
                            testScriptTestNode.SetTestParameter("Victim1 SCELL2 Channel List", testCase.SCELL2Chans);
                        }

                        if (testCase.BandwidthID2 != "")
                        {
                            testScriptTestNode.SetTestParameter("Victim1 SCELL2 LTE Rx Bandwidth", testCase.BandwidthID2);
                        }

                        if (testCase.BandwidthID != "")
                        {
                            testScriptTestNode.SetTestParameter("Victim1 SCELL1 LTE Tx Bandwidth", testCase.BandwidthID);
                        }

                        if (testCase.StartRBs != "")
                        {
                            testScriptTestNode.SetTestParameter("Victim1 SCELL1 LTE Start RB", testCase.StartRBs);
                        }

                        if (testCase.NumRBs != "")
                        {
                            testScriptTestNode.SetTestParameter("Victim1 SCELL1 LTE Number of RBs", testCase.NumRBs);
                        }

                        if (testCase.BandwidthID2 != "")
                        {
                            testScriptTestNode.SetTestParameter("Victim1 SCELL2 LTE Tx Bandwidth", testCase.BandwidthID2);
                        }

                        if (testCase.NumRBsSCC2 != "")
                        {
                            testScriptTestNode.SetTestParameter("Victim1 SCELL2 LTE Number of RBs", testCase.NumRBsSCC2);
                        }
                    }

                    // Wider cases add SCELL3, then SCELL4, then SCELL5. Each reuses the victim's
                    // BandwidthID as its Rx bandwidth instead of a value of its own.
                    if (isLTEvsLTE4DLCA || isLTEvsLTE5DLCA || isCA6SCCDLCA)
                    {
                        testScriptTestNode.SetTestParameter("Victim1 SCELL3 RF Mode", testCase.SCELL3BandID);
                        testScriptTestNode.SetTestParameter("Victim1 SCELL3 Channel List", testCase.SCELL3Chans);
                        testScriptTestNode.SetTestParameter("Victim1 SCELL3 LTE Rx Bandwidth", testCase.BandwidthID);
                    }

                    if (isLTEvsLTE5DLCA || isCA6SCCDLCA)
                    {
                        testScriptTestNode.SetTestParameter("Victim1 SCELL4 RF Mode", testCase.SCELL4BandID);
                        testScriptTestNode.SetTestParameter("Victim1 SCELL4 Channel List", testCase.SCELL4Chans);
                        testScriptTestNode.SetTestParameter("Victim1 SCELL4 LTE Rx Bandwidth", testCase.BandwidthID);
                    }

                    if (isCA6SCCDLCA)
                    {
                        testScriptTestNode.SetTestParameter("Victim1 SCELL5 RF Mode", testCase.SCELL5BandID);
                        testScriptTestNode.SetTestParameter("Victim1 SCELL5 Channel List", testCase.SCELL5Chans);
                        testScriptTestNode.SetTestParameter("Victim1 SCELL5 LTE Rx Bandwidth", testCase.BandwidthID);
                    }
                }

                // Every case gets these flags, each converted from bool to 1 or 0.
                testScriptTestNode.SetTestParameter("Self Desense", testCase.SelfDesense?1:0);

                if (!testCase.SelfDesense)
                {
                    // Victim Tx Transmit and the aggressor index are only written when the case
                    // has a separate aggressor. Victim Tx Transmit can still be forced to 1 later
                    // by the LTE UL carrier setting.
                    testScriptTestNode.SetTestParameter("Victim Tx Transmit", testCase.VictimTx?1:0);
                    // Index 1 marks the main aggressor. The standalone nodes for the second and
                    // third aggressors use 2 and 3.
                    testScriptTestNode.SetTestParameter("Aggressor Index", "1");
                }

                testScriptTestNode.SetTestParameter("Perform Reference Scan Only", testCase.RefScanOnly?1:0);

                testScriptTestNode.SetTestParameter("Calibration Scan", testCase.JammerScan?1:0);

                // MSM/MDM and Fusion devices both map to target type 0. All other device types map to
                // 1.
                if (testCase.TargetDeviceType == TargetDeviceTypeEnum.MSM_MDM || testCase.TargetDeviceType == TargetDeviceTypeEnum.Fusion)
                {
                    // The same device-type mapping is repeated in both standalone helpers, so
                    // adding a device type means updating all three places.
                    testScriptTestNode.SetTestParameter("Target Device Type", 0);
                }
                else
                {
                    testScriptTestNode.SetTestParameter("Target Device Type", 1);
                }
                // Averaging types other than Mean, Percentile_95th and Max leave Meas Averaging
                // Mode unset on the node.
                if (testCase.MeasAveragingType == MeasAveragingTypeEnum.Mean)
                {
                    testScriptTestNode.SetTestParameter("Meas Averaging Mode", 0);
                }
                else if (testCase.MeasAveragingType == MeasAveragingTypeEnum.Percentile_95th)
                {
                    testScriptTestNode.SetTestParameter("Meas Averaging Mode", 1);
                }
                else if (testCase.MeasAveragingType == MeasAveragingTypeEnum.Max)
                {
                    testScriptTestNode.SetTestParameter("Meas Averaging Mode", 2);
                }

                // FTM API types other than Legacy and RFFTM leave this parameter unset. The
                // helpers for the second and third aggressors use the same mapping.
                if (testCase.FTMAPIType == FTMAPI.Legacy)
                {
                    testScriptTestNode.SetTestParameter("FTM API Type", 0);
                }
                else if (testCase.FTMAPIType == FTMAPI.RFFTM)
                {
                    testScriptTestNode.SetTestParameter("FTM API Type", 1);
                }

                // Aggressor Parameters
                testScriptTestNode.SetTestParameter("Aggressor1 RF Mode", testCase.AggBandID);
                // The main aggressor's and victim's band IDs and channel lists are always written
                // under these names. Later branches add technology-specific names, some of which
                // carry the same values again.
                testScriptTestNode.SetTestParameter("Victim1 RF Mode", testCase.VicBandID);// victim band id
                testScriptTestNode.SetTestParameter("Aggressor1 Channel List", testCase.AggChans);
                testScriptTestNode.SetTestParameter("Victim1 Channel List", testCase.VicChans);

                // Set Tx Power if non Self Desense and MCTA or 5G
                if ((testCaseName.Contains("MultiTechCA") || nameOnAggTechNode.Contains("5G")) & !testCase.SelfDesense)
                {
                    // This block runs only for MultiTechCA or 5G-aggressor cases that are not
                    // self-desense. The LTE DLCA block above sets several of the same names for
                    // its own cases.
                    testScriptTestNode.SetTestParameter("Tx Power", testCase.TxPower);

                    if (testCase.VictimTx)
                    {
                        // Victim Tx Power is written only when the victim transmits, whereas the
                        // DLCA block writes it unconditionally.
                        testScriptTestNode.SetTestParameter("Victim Tx Power", testCase.VictimTxPower);
                    }

                    testScriptTestNode.SetTestParameter("Excute Commands", testCase.ExcuteCommands);

                    // For MultiTechCA cases this value is later overwritten with "NA" once the
                    // carrier parameters have been written.
                    testScriptTestNode.SetTestParameter("RFM Config",testCase.RFMConfigStr);
                    if (testCase.MaxTry != "")
                    {
                        testScriptTestNode.SetTestParameter("Max Recovery Attempts", testCase.MaxTry);
                    }
                    if (testCase.RxAGCLimit != "")
                    {
                        testScriptTestNode.SetTestParameter("Reference Scan Rx Power Max Limit ", testCase.RxAGCLimit);
                    }

                    if (testCase.RxDeltaLimit != "")
                    {
                        testScriptTestNode.SetTestParameter("Rx Delta Max Limit", testCase.RxDeltaLimit);
                    }

                    // Permute_channel true maps to "0 Enable" and false to "1 Disable".
                    if (testCase.Permute_channel)
                    {
                        testScriptTestNode.SetTestParameter("Permute Channel Lists", "0 Enable");
                    }
                    else
                    {
                        testScriptTestNode.SetTestParameter("Permute Channel Lists", "1 Disable");
                    }

                    // Band number extraction: take the text after the last underscore, split it on
                    // runs of non-digits, and keep element 1. "LTE_B41" gives "B41", which splits
                    // into "" and "41", so "41" is written. The kept text must begin with a
                    // non-digit, or element 1 may not exist.
                    String temp = testCase.AggBandID;
                    if (testCase.AggBandID.Contains("_"))
                    {
                        temp = testCase.AggBandID.Split('_').Last();
                    }

                    String[] array = Regex.Split(temp, "\\D+");
                    testScriptTestNode.SetTestParameter("Aggressor Band", array[1]);
                    // Int32.Parse throws on a non-numeric element, such as the empty one produced
                    // when the text has no digits. That ends tree generation with an exception
                    // after the early save.
                    int convertForCheck = Int32.Parse(array[1]);

                    // Only the two NR5G short names get their own codes. Every other aggressor on
                    // this path, including an LTE aggressor in a MultiTechCA case, is written as
                    // "10 LTE".
                    if (nameOnAggTechNode.Equals("NR5GSUB6"))
                    {
                        testScriptTestNode.SetTestParameter("Aggressor Technology", "18 NR5G Sub6");
                    }
                    else if (nameOnAggTechNode.Equals("NR5GMMW"))
                    {
                        testScriptTestNode.SetTestParameter("Aggressor Technology", "17 NR5G MMW");
                    }
                    else
                    {
                        testScriptTestNode.SetTestParameter("Aggressor Technology", "10 LTE");
                    }

                    // The subscription string repeats the ID, so SubId_Agg "1" gives "1 Sub1".
                    testScriptTestNode.SetTestParameter("Aggressor Subscription", testCase.SubId_Agg + " Sub" + testCase.SubId_Agg);
                    testScriptTestNode.SetTestParameter("Aggressor Channel List", testCase.AggChans);
                    // Beam ID, bandwidth and RB values here use the general StartRBs and NumRBs
                    // lists, not the StartRBs1 and NumRBs1 used by the branches below.
                    testScriptTestNode.SetTestParameter("Aggressor Beam ID", testCase.BeamID_Agg);
                    testScriptTestNode.SetTestParameter("Aggressor Rx Bandwidth", testCase.AggBandwidthID);
                    testScriptTestNode.SetTestParameter("Aggressor Tx Bandwidth", testCase.AggBandwidthID); ;
                    testScriptTestNode.SetTestParameter("Aggressor Start RB List", testCase.StartRBs);
                    testScriptTestNode.SetTestParameter("Aggressor Number of RBs List", testCase.NumRBs);

                    // DL MIMO is always written, as 1 or 0, while UL MIMO is written only when it
                    // is enabled.
                    if (testCase.dl_mimo_agg)
                    {
                        testScriptTestNode.SetTestParameter("Aggressor DL MIMO", 1);
                    }
                    else
                    {
                        testScriptTestNode.SetTestParameter("Aggressor DL MIMO", 0);
                    }

                    if (testCase.ul_mimo_agg)
                    {
                        testScriptTestNode.SetTestParameter("Aggressor UL MIMO", 1);
                    }

                }

                //Set Aggressor Bandwidth (5G)
                else if (nameOnAggTechNode.Contains("5G"))
                {
                    // Reached only for self-desense cases, because a 5G aggressor in any other
                    // case takes the branch above. It uses the StartRBs1 and NumRBs1 lists.
                    testScriptTestNode.SetTestParameter("Aggressor1 Tx Bandwidth", testCase.AggBandwidthID);
                    testScriptTestNode.SetTestParameter("Aggressor1 Rx Bandwidth", testCase.AggBandwidthID);
                    testScriptTestNode.SetTestParameter("Aggressor1 Start RB List", testCase.StartRBs1);
                    testScriptTestNode.SetTestParameter("Aggressor1 Number of RBs List", testCase.NumRBs1);
                }
                else if (nameOnAggTechNode.Equals("LTE"))
                {
                    // LTE aggressors outside the block above get both the LTE-prefixed and the
                    // generic bandwidth and RB names, filled with the same values.
                    testScriptTestNode.SetTestParameter("Aggressor1 LTE Tx Bandwidth", testCase.AggBandwidthID);
                    testScriptTestNode.SetTestParameter("Aggressor1 LTE Rx Bandwidth", testCase.AggBandwidthID);
                    testScriptTestNode.SetTestParameter("Aggressor1 LTE Start RB List", testCase.StartRBs1);
                    testScriptTestNode.SetTestParameter("Aggressor1 LTE Number of RBs List", testCase.NumRBs1);
                    testScriptTestNode.SetTestParameter("Aggressor1 Tx Bandwidth", testCase.AggBandwidthID);
                    testScriptTestNode.SetTestParameter("Aggressor1 Rx Bandwidth", testCase.AggBandwidthID);
                    testScriptTestNode.SetTestParameter("Aggressor1 Start RB List", testCase.StartRBs1);
                    testScriptTestNode.SetTestParameter("Aggressor1 Number of RBs List", testCase.NumRBs1);
                    // A ULCACarriers value of "2" or "3" forces Victim Tx Transmit to 1, replacing
                    // the VictimTx value written earlier. Any other value leaves both settings
                    // unchanged.
                    if (testCase.ULCACarriers == "2")
                    {
                        testScriptTestNode.SetTestParameter("Victim Tx Transmit", 1);
                        testScriptTestNode.SetTestParameter("Victim1 Number of UL Carriers", 2);
                    }
                    else if (testCase.ULCACarriers == "3")
                    {
                        testScriptTestNode.SetTestParameter("Victim Tx Transmit", 1);
                        testScriptTestNode.SetTestParameter("Victim1 Number of UL Carriers", 3);
                    }
                }
                else if (nameOnAggTechNode.Equals("GSM"))
                {
                    // GSM takes its active slot from AggActiveSlot, whereas the victim branch
                    // further down uses ActiveSlot.
                    testScriptTestNode.SetTestParameter("Aggressor1 Tx Active Slot", testCase.AggActiveSlot);
                }
                else if (nameOnAggTechNode.Equals("WCDMA") || nameOnAggTechNode.Equals("CDMA") || nameOnAggTechNode.Equals("TDSCDMA"))
                {
                    // Do nothing. No extra WCDMA params here
                }
                else if (nameOnAggTechNode.Equals("WLAN"))
                {
                    // Connectivity aggressors take their ID from AggID and their mode and channels
                    // from AggBandID and AggChans. BT writes the band under its own Tx Band name.
                    testScriptTestNode.SetTestParameter("WLAN ID", testCase.AggID);
                    testScriptTestNode.SetTestParameter("Aggressor RF Mode", testCase.AggBandID);
                    testScriptTestNode.SetTestParameter("Aggressor Channel List", testCase.AggChans);
                }
                else if (nameOnAggTechNode.Equals("BT"))
                {
                    testScriptTestNode.SetTestParameter("BT ID", testCase.AggID);
                    testScriptTestNode.SetTestParameter("Aggressor Channel List", testCase.AggChans);
                    testScriptTestNode.SetTestParameter("Aggressor BT Tx Band", testCase.AggBandID);
                }
                else if (nameOnAggTechNode.Equals("FM"))
                {
                    testScriptTestNode.SetTestParameter("FM ID", testCase.AggID);
                    testScriptTestNode.SetTestParameter("Aggressor Channel List", testCase.AggChans);
                    testScriptTestNode.SetTestParameter("Aggressor RF Mode", testCase.AggBandID);
                }
                else if (nameOnAggTechNode.Equals("NFC"))
                {
                    // The same PollType field is used whether NFC is the aggressor or the victim.
                    testScriptTestNode.SetTestParameter("NFC POLL Type", testCase.PollType);
                }
                else if (nameOnAggTechNode.Equals("MM"))
                {
                    // An MM aggressor is identified by its full AggTech string.
                    testScriptTestNode.SetTestParameter("Aggressor ID", testCase.AggTech);
                }
                else if (nameOnAggTechNode.Equals("WiGig"))
                {
                    testScriptTestNode.SetTestParameter("WiGiG ID", testCase.AggID);
                    testScriptTestNode.SetTestParameter("Aggressor Channel List", testCase.AggChans);
                }

                // Victim Parameters MTCA
                if (testCaseName.Contains("MultiTechCA"))
                {
                    // MultiTechCA numbers victim carriers in two series, each with its own
                    // counter. A carrier flagged as an aggressor is written as "SCC n", and any
                    // other as "Carrier n". Example: C1 not an aggressor, C2 an aggressor, C3 not
                    // gives Carrier 1, SCC 1, Carrier 2, and the totals written at the end are 2
                    // carriers and 1 SCC.
                    String crrType = testCase.C1_isAgg ? "SCC " : "Carrier ";
                    int carrierCount = 0, sccCount = 0;

                    // Same band extraction as for the aggressor: VicBandID "NR5G_n78" gives last
                    // segment "n78" and then "78". Split('_').Last() runs unconditionally here and
                    // yields the whole ID when there is no underscore.
                    String[] array = Regex.Split(testCase.VicBandID.Split('_').Last(), "\\D+");
                    testScriptTestNode.SetTestParameter(crrType + "1 Band", array[1]);
                    int convertForCheck = Int32.Parse(array[1]);

                    // An NR5G victim gets its own technology code and anything else is written as
                    // LTE. The CV2X flag just below overrides either.
                    if (nameOnVicTechNode.Equals("NR5GSUB6"))
                    {
                        testScriptTestNode.SetTestParameter(crrType + "1 Technology", "18 NR5G Sub6"); 
                    }
                    else if (nameOnVicTechNode.Equals("NR5GMMW"))
                    {
                        testScriptTestNode.SetTestParameter(crrType + "1 Technology", "17 NR5G MMW");
                    }
                    else
                    {
                        testScriptTestNode.SetTestParameter(crrType + "1 Technology", "10 LTE");
                    }

                    if (testCase.Is_CV2X_Vic_C1)
                    {
                        testScriptTestNode.SetTestParameter(crrType + "1 Technology", "21 LTE CV2X");
                    }

                    if (testCase.CV2X_Vic)
                    {
                        testScriptTestNode.SetTestParameter("CV2X Victim", 1);
                    }

                    // Counts the victim band itself, so each later SCELL block starts numbering
                    // after it within the same series.
                    if (testCase.C1_isAgg)
                    {
                        ++sccCount;
                    }
                    else
                    {
                        ++carrierCount;
                    }

                    // Written first from SubId_Victim. When that is null the concatenation yields
                    // " Sub", so the value is rewritten as "2 Sub2" and "2" is stored back into
                    // the test case.
                    testScriptTestNode.SetTestParameter("Victim Subscription", testCase.SubId_Victim + " Sub" + testCase.SubId_Victim);
                    if (testCase.SubId_Victim == null)
                    {
                        testCase.SubId_Victim = "2";
                        testScriptTestNode.SetTestParameter("Victim Subscription", testCase.SubId_Victim + " Sub" + testCase.SubId_Victim);
                    }

                    testScriptTestNode.SetTestParameter(crrType + "1 Channel List", testCase.VicChans);
                    testScriptTestNode.SetTestParameter(crrType + "1 Beam ID", testCase.BeamID_c1);
                    testScriptTestNode.SetTestParameter(crrType + "1 Rx Bandwidth", testCase.BandwidthID);
                    // Tx Bandwidth is written whatever VictimTx_c1 is, and written again with the
                    // same value when it is set. Tx On is written only when enabled.
                    testScriptTestNode.SetTestParameter(crrType + "1 Tx Bandwidth", testCase.BandwidthID);

                    if (testCase.VictimTx_c1)
                    {
                        testScriptTestNode.SetTestParameter(crrType + "1 Tx Bandwidth", testCase.BandwidthID);
                        testScriptTestNode.SetTestParameter(crrType + "1 Tx On", 1);
                    }

                    // Empty RB strings are skipped rather than written. The NR5G and LTE victim
                    // branches further down write their RB lists unconditionally.
                    if (testCase.StartRBs1 != "")
                    {
                        testScriptTestNode.SetTestParameter(crrType + "1 Start RB", testCase.StartRBs1);
                    }

                    if (testCase.NumRBs1 != "")
                    {
                        testScriptTestNode.SetTestParameter(crrType + "1 Number of RBs", testCase.NumRBs1);
                    }

                    // MIMO flags are written only when true, so a disabled flag leaves the
                    // parameter untouched.
                    if (testCase.dl_mimo_c1)
                    {
                        testScriptTestNode.SetTestParameter(crrType + "1 DL MIMO", 1);
                    }

                    if (testCase.ul_mimo_c1)
                    {
                        testScriptTestNode.SetTestParameter(crrType + "1 UL MIMO", 1);
                    }

                    // If SCELL2
                    if (testCase.SCELL2Band.Length > 0)
                    {
                        // Each SCELL block picks its series and index before counting itself, so
                        // its index is one more than the carriers or SCCs already placed in that
                        // series.
                        crrType = testCase.C2_isAgg ? "SCC " : "Carrier ";
                        int carrierIndex = (testCase.C2_isAgg ? sccCount : carrierCount) + 1;

                        String[] array2 = Regex.Split(testCase.SCELL2BandID.Split('_').Last(), "\\D+");
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Band", array2[1]);
                        int convertForCheck2 = Int32.Parse(array2[1]);

                        // The technology checks are not exclusive: an ID containing several
                        // markers ends with the last one matched (MMW after SUB6 after LTE), and
                        // Is_CV2X_Vic_C2 overrides all of them. An ID with none of the markers
                        // gets no Technology parameter.
                        if (testCase.SCELL2BandID.Contains("LTE"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "10 LTE");
                        }
                        if(testCase.SCELL2BandID.Contains("SUB6"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "18 NR5G Sub6");
                        }
                        if (testCase.SCELL2BandID.Contains("MMW"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "17 NR5G MMW");
                        }

                        if (testCase.Is_CV2X_Vic_C2)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "21 LTE CV2X");
                        }

                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Channel List", testCase.SCELL2Chans);
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Beam ID", testCase.BeamID_c2);
                        // An empty BandwidthID2 falls back to the victim's BandwidthID, and the
                        // copied value is stored into the test case.
                        if (testCase.BandwidthID2.Length == 0)
                        {
                            testCase.BandwidthID2 = testCase.BandwidthID;
                        }
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Rx Bandwidth", testCase.BandwidthID2);
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Tx Bandwidth", testCase.BandwidthID2);
                        if (testCase.StartRBs_C2 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Start RB", testCase.StartRBs_C2);
                        }

                        if (testCase.NumRBs_C2 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Number of RBs", testCase.NumRBs_C2);
                        }

                        if (testCase.dl_mimo_c2)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " DL MIMO", 1);
                        }

                        if (testCase.ul_mimo_c2)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " UL MIMO", 1);
                        }

                        if (testCase.VictimTx_c2)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Tx On", 1);
                        }

                        // Counted after all of SCELL2's parameters are written, which matches the
                        // index computed at the top of the block.
                        if (testCase.C2_isAgg)
                        {
                            ++sccCount;
                        }
                        else
                        {
                            ++carrierCount;
                        }
                    }

                    // If SCELL3
                    if (testCase.SCELL3Band.Length > 0)
                    {
                        // Same scheme as SCELL2. This block increments its counter before writing
                        // the channel settings, which does not change the index already computed.
                        int carrierIndex = (testCase.C3_isAgg ? sccCount : carrierCount) + 1;
                        crrType = testCase.C3_isAgg ? "SCC " : "Carrier ";

                        String[] array3 = Regex.Split(testCase.SCELL3BandID.Split('_').Last(), "\\D+");
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Band", array3[1]);
                        int convertForCheck3 = Int32.Parse(array3[1]);

                        if (testCase.SCELL3BandID.Contains("LTE"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "10 LTE");
                        }
                        if (testCase.SCELL3BandID.Contains("SUB6"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "18 NR5G Sub6");
                        }
                        if (testCase.SCELL3BandID.Contains("MMW"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "17 NR5G MMW");
                        }

                        if (testCase.Is_CV2X_Vic_C3)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "21 LTE CV2X");
                        }

                        if (testCase.C3_isAgg)
                        {
                            ++sccCount;
                        }
                        else
                        {
                            ++carrierCount;
                        }

                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Channel List", testCase.SCELL3Chans);
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Beam ID", testCase.BeamID_c3);
                        if (testCase.StartRBs3 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Start RB", testCase.StartRBs3);
                        }

                        if (testCase.NumRBs3 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Number of RBs", testCase.NumRBs3);
                        }

                        // SCELL3 uses its own BandwidthIDSCC3 with no fallback when it is empty,
                        // unlike SCELL2. SCELL4 to SCELL7 write no bandwidth at all.
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Rx Bandwidth", testCase.BandwidthIDSCC3);
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Tx Bandwidth", testCase.BandwidthIDSCC3);

                        if (testCase.VictimTx_c3)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Tx On", 1);
                        }

                        if (testCase.dl_mimo_c3)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " DL MIMO", 1);
                        }

                        if (testCase.ul_mimo_c3)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " UL MIMO", 1);
                        }
                    }

                    // If SCELL4
                    if (testCase.SCELL4Band.Length > 0)
                    {
                        // SCELL4 follows the SCELL2 pattern, with RB values from StartRBs_C4 and
                        // NumRBs_C4 and no bandwidth parameters.
                        crrType = testCase.C4_isAgg ? "SCC " : "Carrier ";
                        int carrierIndex = (testCase.C4_isAgg ? sccCount : carrierCount) + 1;

                        // As in every SCELL block, the last underscore-separated segment of the ID
                        // has to start with a non-digit and contain digits, or the indexing or
                        // Int32.Parse throws.
                        String[] array4 = Regex.Split(testCase.SCELL4BandID.Split('_').Last(), "\\D+");
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Band", array4[1]);
                        int convertForCheck4 = Int32.Parse(array4[1]);

                        if (testCase.SCELL4BandID.Contains("LTE"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "10 LTE");
                        }
                        if (testCase.SCELL4BandID.Contains("SUB6"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "18 NR5G Sub6");
                        }
                        if (testCase.SCELL4BandID.Contains("MMW"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "17 NR5G MMW");
                        }

                        if (testCase.Is_CV2X_Vic_C4)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "21 LTE CV2X");
                        }

                        if (testCase.C4_isAgg)
                        {
                            ++sccCount;
                        }
                        else
                        {
                            ++carrierCount;
                        }

                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Channel List", testCase.SCELL4Chans);
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Beam ID", testCase.BeamID_c4);
                        if (testCase.StartRBs_C4 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType+ carrierIndex + " Start RB", testCase.StartRBs_C4);
                        }

                        if (testCase.NumRBs_C4 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Number of RBs", testCase.NumRBs_C4);
                        }

                        if (testCase.VictimTx_c4)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Tx On", 1);
                        }

                        if (testCase.dl_mimo_c4)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " DL MIMO", 1);
                        }

                        if (testCase.ul_mimo_c4)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " UL MIMO", 1);
                        }
                    }

                    // If SCELL5
                    if (testCase.SCELL5Band.Length > 0)
                    {
                        // SCELL5 repeats the SCELL4 pattern with its own *_C5 and c5 fields.
                        crrType = testCase.C5_isAgg ? "SCC " : "Carrier ";
                        int carrierIndex = (testCase.C5_isAgg ? sccCount : carrierCount) + 1;

                        String[] array5 = Regex.Split(testCase.SCELL5BandID.Split('_').Last(), "\\D+");
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Band", array5[1]);
                        int convertForCheck5 = Int32.Parse(array5[1]);

                        if (testCase.SCELL5BandID.Contains("LTE"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "10 LTE");

                        }
                        if (testCase.SCELL5BandID.Contains("SUB6"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "18 NR5G Sub6");
                        }
                        if (testCase.SCELL5BandID.Contains("MMW"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "17 NR5G MMW");
                        }

                        if (testCase.Is_CV2X_Vic_C5)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "21 LTE CV2X");
                        }

                        if (testCase.C5_isAgg)
                        {
                            ++sccCount;
                        }
                        else
                        {
                            ++carrierCount;
                        }

                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Channel List", testCase.SCELL5Chans);
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Beam ID", testCase.BeamID_c5);
                        if (testCase.StartRBs_C5 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Start RB", testCase.StartRBs_C5);
                        }

                        if (testCase.NumRBs_C5 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Number of RBs", testCase.NumRBs_C5);
                        }

                        if (testCase.VictimTx_c5)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Tx On", 1);
                        }

                        if (testCase.dl_mimo_c5)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " DL MIMO", 1);
                        }

                        if (testCase.ul_mimo_c5)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " UL MIMO", 1);
                        }
                    }
                    // If SCELL6
                    if (testCase.SCELL6Band.Length > 0)
                    {
                        // SCELL6 repeats the same pattern with its own fields.
                        crrType = testCase.C6_isAgg ? "SCC " : "Carrier ";
                        int carrierIndex = (testCase.C6_isAgg ? sccCount : carrierCount) + 1;

                        String[] array6 = Regex.Split(testCase.SCELL6BandID.Split('_').Last(), "\\D+");
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Band", array6[1]);
                        int convertForCheck6 = Int32.Parse(array6[1]);

                        // Unlike the other SCELL blocks, these checks are exclusive, so an ID
                        // containing LTE is marked LTE even if it also contains SUB6 or MMW.
                        if (testCase.SCELL6BandID.Contains("LTE"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "10 LTE");
                        }
                        else if (testCase.SCELL6BandID.Contains("SUB6"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "18 NR5G Sub6");
                        }
                        else if (testCase.SCELL6BandID.Contains("MMW"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "17 NR5G MMW");
                        }

                        if (testCase.Is_CV2X_Vic_C6)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "21 LTE CV2X");
                        }

                        if (testCase.C6_isAgg)
                        {
                            ++sccCount;
                        }
                        else
                        {
                            ++carrierCount;
                        }

                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Channel List", testCase.SCELL6Chans);
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Beam ID", testCase.BeamID_c6);
                        if (testCase.StartRBs_C6 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Start RB", testCase.StartRBs_C6);
                        }

                        if (testCase.NumRBs_C6 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Number of RBs", testCase.NumRBs_C6);
                        }

                        if (testCase.VictimTx_c6)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Tx On", 1);
                        }

                        if (testCase.dl_mimo_c6)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " DL MIMO", 1);
                        }

                        if (testCase.ul_mimo_c6)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " UL MIMO", 1);
                        }
                    }

                    // If SCELL7
                    if (testCase.SCELL7Band.Length > 0)
                    {
                        // SCELL7 is the last carrier handled. Its Tx On flag is written after the
                        // MIMO flags, which only changes the order of calls.
                        crrType = testCase.C7_isAgg ? "SCC " : "Carrier ";
                        int carrierIndex = (testCase.C7_isAgg ? sccCount : carrierCount) + 1;
                            
                        String[] array7 = Regex.Split(testCase.SCELL7BandID.Split('_').Last(), "\\D+");
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Band", array7[1]);
                        int convertForCheck7 = Int32.Parse(array7[1]);

                        if (testCase.SCELL7BandID.Contains("LTE"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "10 LTE");
                        }
                        if (testCase.SCELL7BandID.Contains("SUB6"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "18 NR5G Sub6" );
                        }
                        if (testCase.SCELL7BandID.Contains("MMW"))
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "17 NR5G MMW");
                        }

                        if (testCase.Is_CV2X_Vic_C7)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Technology", "21 LTE CV2X");
                        }

                        if (testCase.C7_isAgg)
                        {
                            ++sccCount;
                        }
                        else
                        {
                            ++carrierCount;
                        }

                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Channel List", testCase.SCELL7Chans);
                        testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Beam ID", testCase.BeamID_c7);
                        if (testCase.StartRBs_C7 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Start RB", testCase.StartRBs_C7);
                        }

                        if (testCase.NumRBs_C7 != "")
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Number of RBs", testCase.NumRBs_C7);
                        }

                        if (testCase.dl_mimo_c7)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " DL MIMO", 1);
                        }

                        if (testCase.ul_mimo_c7)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " UL MIMO", 1);
                        }

                        if (testCase.VictimTx_c7)
                        {
                            testScriptTestNode.SetTestParameter(crrType + carrierIndex + " Tx On", 1);
                        }
                      
                    }

                    // carrierCount plus sccCount always equals one for the victim band plus the
                    // number of non-empty SCELL2 to SCELL7 bands.
                    testScriptTestNode.SetTestParameter("Number of carriers", carrierCount);
                    testScriptTestNode.SetTestParameter("Number of SCCs", sccCount);
                    // Overwrites the RFMConfigStr value written earlier in the MultiTechCA path,
                    // so MultiTechCA nodes end with "NA".
                    testScriptTestNode.SetTestParameter("RFM Config", "NA");
                }

                // Victim Parameters NR5G
                else if (nameOnVicTechNode.Contains("5G"))
                {
                    // A 5G victim without a MultiTechCA name writes carrier 1 only. Its band is
                    // the digit run after the first non-digit run of the whole VicBandID, not of
                    // the last underscore segment; for "n78" that is "78".
                    if (nameOnVicTechNode.Equals("NR5GSUB6"))
                    {
                        testScriptTestNode.SetTestParameter("Carrier 1 Technology", "18 NR5G Sub6");
                        String[] array = Regex.Split(testCase.VicBandID, "\\D+");
                        testScriptTestNode.SetTestParameter("Carrier 1 Band", array[1]);
                    }
                    else if (nameOnVicTechNode.Equals("NR5GMMW"))
                    {
                        testScriptTestNode.SetTestParameter("Carrier 1 Technology", "17 NR5G MMW");
                        String[] array = Regex.Split(testCase.VicBandID, "\\D+");
                        testScriptTestNode.SetTestParameter("Carrier 1 Band", array[1]);
                    }
                    else
                    {
                        // Reached when the victim short name contains 5G but is neither NR5GSUB6
                        // nor NR5GMMW.
                        testScriptTestNode.SetTestParameter("Carrier 1 Technology", "10 LTE");
                        String[] array = Regex.Split(testCase.VicBandID, "\\D+");
                        testScriptTestNode.SetTestParameter("Carrier 1 Band", array[1]);
                    }

                    testScriptTestNode.SetTestParameter("Carrier 1 Channel List", testCase.VicChans);
                    testScriptTestNode.SetTestParameter("Carrier 1 Beam ID", testCase.BeamID_c1);
                    testScriptTestNode.SetTestParameter("Carrier 1 Rx Bandwidth", testCase.BandwidthID);

                    testScriptTestNode.SetTestParameter("Carrier 1 Tx Bandwidth", testCase.BandwidthID);
                    // Tx On is written when either the per-carrier flag or the general VictimTx
                    // flag is set.
                    if (testCase.VictimTx_c1 || testCase.VictimTx)
                    {
                        testScriptTestNode.SetTestParameter("Carrier 1 Tx On", 1);
                    }
                    testScriptTestNode.SetTestParameter("Carrier 1 Start RB", testCase.StartRBs);
                    testScriptTestNode.SetTestParameter("Carrier 1 Number of RBs", testCase.NumRBs);
                    // Only the NR5G and LTE victim branches write Text Marker "%d" together with
                    // TestID as its argument.
                    testScriptTestNode.SetTestParameter("Text Marker", "%d");
                    testScriptTestNode.SetTestParameter("Marker Args", testCase.TestID);
                }

                // Victim Parameters LTE
                else if (nameOnVicTechNode.Equals("LTE"))
                {
                    // An LTE victim gets both the LTE-prefixed and the generic bandwidth and RB
                    // names, all filled from BandwidthID, StartRBs and NumRBs.
                    testScriptTestNode.SetTestParameter("Victim1 LTE Tx Bandwidth", testCase.BandwidthID);
                    testScriptTestNode.SetTestParameter("Victim1 LTE Rx Bandwidth", testCase.BandwidthID);
                    testScriptTestNode.SetTestParameter("Victim1 LTE Start RB List", testCase.StartRBs);
                    testScriptTestNode.SetTestParameter("Victim1 LTE Number of RBs List", testCase.NumRBs);
                    testScriptTestNode.SetTestParameter("Victim1 Tx Bandwidth", testCase.BandwidthID);
                    testScriptTestNode.SetTestParameter("Victim1 Rx Bandwidth", testCase.BandwidthID);
                    testScriptTestNode.SetTestParameter("Victim1 Start RB List", testCase.StartRBs);
                    testScriptTestNode.SetTestParameter("Victim1 Number of RBs List", testCase.NumRBs);
                    testScriptTestNode.SetTestParameter("Text Marker", "%d");
                    testScriptTestNode.SetTestParameter("Marker Args", testCase.TestID);
                }
                else if (nameOnVicTechNode.Equals("GSM"))
                {
                    // GSM victims use ActiveSlot, while a GSM aggressor uses AggActiveSlot.
                    testScriptTestNode.SetTestParameter("Victim1 Tx Active Slot", testCase.ActiveSlot);
                }
                else if (nameOnVicTechNode.Equals("WCDMA") || nameOnVicTechNode.Equals("CDMA") || nameOnVicTechNode.Equals("TDSCDMA"))
                {
                    // Do nothing. No WCDMA script params here
                }
               
                else if (nameOnVicTechNode.Equals("WLAN"))
                {
                    // Connectivity victims take their ID from testCase.ID, while aggressors use
                    // AggID, ID2 or ID3.
                    testScriptTestNode.SetTestParameter("WLAN ID", testCase.ID);
                }
                else if (nameOnVicTechNode.Equals("BT"))
                {
                    testScriptTestNode.SetTestParameter("BT ID", testCase.ID);
                }

                else if (nameOnVicTechNode.Equals("FM"))
                {
                    testScriptTestNode.SetTestParameter("FM ID", testCase.ID);
                }
                else if (nameOnVicTechNode.Equals("NFC"))
                {
                    testScriptTestNode.SetTestParameter("NFC POLL Type", testCase.PollType);
                }
                else if (nameOnVicTechNode.Equals("WiGig"))
                {
                    testScriptTestNode.SetTestParameter("WiGig ID", testCase.ID);
                }

                // Get the params for the aggressors and victims from the TreeOptions class which has info derived from the param xml file
                List<Parameter> aggressorParams = TreeOptions.getAggressorParams(testCase.AggTech);
                // The lists are looked up by the raw technology strings and applied after all the
                // fixed settings above. A list entry with a name already written therefore sets
                // that parameter again.
                List<Parameter> victimParams = TreeOptions.getVictimParams(testCase.VicTech);

                // Loop through aggressor parameters and set values
                foreach (Parameter param in aggressorParams)
                {

                    //param 'compatp' is not null, indicating its a parameter we only apply in certain circumstances (e.g. depending on the connection selected)
                    if (param.CompatibleConnID == null && param.CompatibleAndroidVersion == null && param.CompatiblePlatformID == null) 
                    {
                        // param not marked as compatible and so we should just apply it
                        testScriptTestNode.SetTestParameter(param.Name, param.Value);
                    }
                    else
                    {
                        // if we get here, see if the 'compatp' value matches to see if we should include the param.
                        bool include = true;
                        // now check what we need to...
                        if (param.CompatibleConnID != null)
                        {
                            // A parameter with a CompatibleConnID is applied only when it equals
                            // the second space-separated token of AggID, trimmed; AggID "2 Alpha"
                            // matches "Alpha". AggID needs at least one space or the index throws.
                            // Entries limited only by Android version or platform are always
                            // applied, since only the connection ID is checked.
                            include = include && (testCase.AggID.Split(' ')[1].Trim() == param.CompatibleConnID);
                        }

                        if (include)
                        {
                            // Add to test node
                            testScriptTestNode.SetTestParameter(param.Name, param.Value);
                        }
                    }
                }


                // Victim Tech Params
                // Loop through victim parameters and set values
                foreach (Parameter param in victimParams)
                {

                    //param 'compatp' is not null, indicating its a parameter we only apply in certain circumstances (e.g. depending on the connection selected)
                    if (param.CompatibleConnID == null && param.CompatibleAndroidVersion == null && param.CompatiblePlatformID == null)
                    {
                        // param not marked as compatible and so we should just apply it
                        testScriptTestNode.SetTestParameter(param.Name, param.Value);
                    }
                    else
                    {
                        // if we get here, see if the 'compatp' value matches to see if we should include the param.
                        bool include = true;
                        // now check what we need to...
                        if (param.CompatibleConnID != null)
                        {
                            // Same rule for victim parameters, matched against the second
                            // space-separated token of testCase.ID.
                            include = include && (testCase.ID.Split(' ')[1].Trim() == param.CompatibleConnID);
                        }

                        if (include)
                        {
                            // Add to test node
                            testScriptTestNode.SetTestParameter(param.Name, param.Value);
                        }
                    }
                }

                // Common Params
                testScriptTestNode.SetTestParameter("FTM TX Measure", testCase.EnableTxSelfTest);

                // Placeholders, replaced only when the matching aggressor exists.
                TestNode agg2OffNode = new TestNode();
                TestNode agg3OffNode = new TestNode();

                // Cleanup nodes
                if (hasAggTech2)
                {
                    // Add the standalone test case for the second agg to the top-level folder

                    agg2OffNode = testCaseFolderNode.AddTest("NPT_" + TreeOptions.getNameOnNode(testCase.AggTech2) + "Agg", "NPT_" + testCase.AggTech2 + "Agg_OFF");
                    // The OFF node is another copy of the aggressor test, placed at case-folder
                    // level outside every loop. It carries the same helper parameters with Action
                    // 0 and an ID ending in _OFF.
                    SetParams_StandaloneAggNode2(testCase, agg2OffNode);
                    agg2OffNode.SetTestParameter("Action", 0);
                }

                if (hasAggTech3)
                {
                    // Add the standalone test case for the third agg to the top-level folder

                    agg3OffNode = testCaseFolderNode.AddTest("NPT_" + TreeOptions.getNameOnNode(testCase.AggTech3) + "Agg", "NPT_" + testCase.AggTech3 + "Agg_OFF");
                    // The third aggressor's OFF node follows the second's, the reverse of the
                    // order in which their loop folders were nested.
                    SetParams_StandaloneAggNode3(testCase, agg3OffNode);
                    agg3OffNode.SetTestParameter("Action", 0);
                }

                if (hasAggTech2 || hasAggTech3)
                {
                    // Second multi-aggressor reset, closing the section opened before the loop
                    // folders.
                    testCaseFolderNode.AddTest("NPT_ResetMultiAggInfo", "NPT_ResetMultiAggInfo");
                }

                // Power Supply Cleanup
                if (testCase.DevicePowerType == DevicePowerTypeEnum.PowerSupply)
                {
                    // Mirrors the power-up node from the start of the case, except that Output
                    // state is 0.
                    TestNode powerOffTest = testCaseFolderNode.AddTest("NPT_InitPowerSupply", "NPT_InitPowerSupply");
                    powerOffTest.SetTestParameter("Phone Poweroff Method", 1);
                    powerOffTest.SetTestParameter("Current Limit", 4);
                    powerOffTest.SetTestParameter("Voltage Level", testCase.Voltage);
                    powerOffTest.SetTestParameter("Output state", 0);
                    powerOffTest.SetTestParameter("Toggle delay", phoneOffWaitTime);
                }
                else
                {
                    // Phone offline, But battery-powered. Power-on and reset phone.
                    if (testCase.DevicePowerType == DevicePowerTypeEnum.Battery && SourceTestPlan.TestCases.Count > 1)
                    {
                        // Same condition as the reset method set on the phone check, so the two
                        // are added together or not at all.
                        TestNode phoneResetTest = testCaseFolderNode.AddTest("NPT_ResetPhone", "NPT_ResetPhone_Diag");
                        phoneResetTest.SetTestParameter("Reset Timeout", 60);
                    }
                }

                // The check on the script name matches the one that chose the MultiTechCA
                // parameter path. The MultiTechCA finalizer also receives the case's TestID.
                if (testCaseName.Contains("MultiTechCA"))
                {
                    TestNode finalizeDataLogging = testCaseFolderNode.AddTest("NPT_MultiTechCA_FinalizeDataLogging", "NPT_MultiTechCA_FinalizeDataLogging");
                    finalizeDataLogging.SetTestParameter("Test ID", testCase.TestID);
                }
                else
                {
                    testCaseFolderNode.AddTest("RFCal_QDART_FinalizeDataLogging", "FinalizeDataLogging");
                }
            }

            // Reached only after every test case was added without an early return. result is set
            // before the save and exit below run.
            result = true;
            // Writes the whole tree using the target set by the earlier save, then closes the
            // automation application started above.
            xttDoc.Save();
            qsprApp.Exit();
        }

        /// <summary>
        /// True for a null node, or for one whose TestName property, read through GetNodeName,
        /// differs from value.
        /// </summary>
        private bool IsNodeNullOrDifferent(TestNode node, string value)
        {
            return node == null || GetNodeName(node) != value;
        }

        private string GetNodeName(TestNode node)
        {
            // Reads the TestName property with argument 1 and converts it with ToString.
            return node.GetTestPropertyValue("TestName", 1).ToString();
        }

        /// <summary>
        /// Static, so a folder can be picked without a generator instance. Returns the chosen path,
        /// or null for Cancel or any other non-OK result, which the constructor treats as stopping
        /// generation.
        /// </summary>
        public static string SelectSaveFolder()
        {
            FolderBrowserDialog folderBrowserDialogObj = new FolderBrowserDialog();
            folderBrowserDialogObj.Description = "Choose Test Tree Save Destination";
            folderBrowserDialogObj.ShowNewFolderButton = true;
            // The path is read only after OK, so a cancelled dialog never returns a stale or empty
            // selection.
            if (folderBrowserDialogObj.ShowDialog() != System.Windows.Forms.DialogResult.OK)
            {
                return null;
            }

            return folderBrowserDialogObj.SelectedPath;
        }

        /// <summary>
        /// Configures a node for the second aggressor and is used for both its looped node and its
        /// _OFF cleanup node. Agg 2's band, channels and technology are written under the slot-1
        /// parameter names, and Aggressor Index 2 tells the nodes apart. The device-type and FTM
        /// API mappings repeat those of the main node.
        /// </summary>
        private void SetParams_StandaloneAggNode2(TestCase testCase, TestNode testNode)
        {
            // hard-code to agg 2
            string aggTech1 = TreeOptions.getNameOnNode(testCase.AggTech);
            string aggTech2 = TreeOptions.getNameOnNode(testCase.AggTech2);
            // Second-aggressor fields drive every value below; ID2 supplies both the connectivity
            // IDs and the compatibility match.
            string aggBand2 = testCase.AggBandID2;
            string aggChans2 = testCase.AggChans2;
            string aggTechID2 = testCase.AggTech2;
            string aggConnID2 = testCase.ID2;

            testNode.SetTestParameter("Aggressor Index", "2");

            testNode.SetTestParameter("Aggressor1 RF Mode", aggBand2);
            testNode.SetTestParameter("Aggressor1 Channel List", aggChans2);
            // The full AggTech2 string is written as the aggressor ID, whatever the technology.
            testNode.SetTestParameter("Aggressor ID", aggTechID2);

            if (testCase.TargetDeviceType == TargetDeviceTypeEnum.MSM_MDM || testCase.TargetDeviceType == TargetDeviceTypeEnum.Fusion)
            {
                testNode.SetTestParameter("Target Device Type", 0);
            }
            else
            {
                testNode.SetTestParameter("Target Device Type", 1);
            }

            if (testCase.FTMAPIType == FTMAPI.Legacy)
            {
                testNode.SetTestParameter("FTM API Type", 0);
            }
            else if (testCase.FTMAPIType == FTMAPI.RFFTM)
            {
                testNode.SetTestParameter("FTM API Type", 1);
            }

            // LTE and every 5G short name share both the LTE-prefixed and the generic bandwidth
            // and RB names, filled from BandwidthID2, StartRBs2 and NumRBs2.
            if (aggTech2.Equals("LTE") || aggTech2.Contains("5G"))
            {
                testNode.SetTestParameter("Aggressor1 LTE Tx Bandwidth", testCase.BandwidthID2);
                testNode.SetTestParameter("Aggressor1 LTE Rx Bandwidth", testCase.BandwidthID2);
                testNode.SetTestParameter("Aggressor1 LTE Start RB List", testCase.StartRBs2);
                testNode.SetTestParameter("Aggressor1 LTE Number of RBs List", testCase.NumRBs2);
                testNode.SetTestParameter("Aggressor1 Tx Bandwidth", testCase.BandwidthID2);
                testNode.SetTestParameter("Aggressor1 Rx Bandwidth", testCase.BandwidthID2);
                testNode.SetTestParameter("Aggressor1 Start RB List", testCase.StartRBs2);
                testNode.SetTestParameter("Aggressor1 Number of RBs List", testCase.NumRBs2);

            }
            else if (aggTech2.Equals("GSM"))
            {
                // GSM uses ActiveSlot2, and WCDMA, CDMA and TDSCDMA add nothing beyond the common
                // settings.
                testNode.SetTestParameter("Aggressor1 Tx Active Slot", testCase.ActiveSlot2);
            }
            else if (aggTech2.Equals("WCDMA") || aggTech2.Equals("CDMA") || aggTech2.Equals("TDSCDMA"))
            {
                // Do nothing. No WCDMA script params here
            }
            else if (aggTech2.Equals("WLAN"))
            {
                // Connectivity aggressors take their ID from ID2 and their mode and channels from
                // AggBandID2 and AggChans2.
                testNode.SetTestParameter("WLAN ID", aggConnID2);
                testNode.SetTestParameter("Aggressor RF Mode", aggBand2);
                testNode.SetTestParameter("Aggressor Channel List", aggChans2);
            }
            else if (aggTech2.Equals("BT"))
            {
                testNode.SetTestParameter("BT ID", aggConnID2);
                testNode.SetTestParameter("Aggressor Channel List", aggChans2);
                testNode.SetTestParameter("Aggressor BT Tx Band", aggBand2);
            }
            else if (aggTech2.Equals("FM"))
            {
                testNode.SetTestParameter("FM ID", aggConnID2);
                testNode.SetTestParameter("Aggressor Channel List", aggChans2);
                testNode.SetTestParameter("Aggressor RF Mode", aggBand2);
            }
            else if (aggTech2.Equals("NFC"))
            {
                // NFC uses the second aggressor's own poll type field.
                testNode.SetTestParameter("NFC POLL Type", testCase.PollType2);
            }
            else if (aggTech2.Equals("WiGig"))
            {
                testNode.SetTestParameter("WiGig ID", aggConnID2);
                testNode.SetTestParameter("Aggressor Channel List", aggChans2);
            }

            // Get the params for the aggressor from the TreeOptions class which has info derived from the param xml file
            List<Parameter> aggressorParams = TreeOptions.getAggressorParams(testCase.AggTech2);

            // Loop through aggressor parameters and set values
            foreach (Parameter param in aggressorParams)
            {
                //param 'compatp' is not null, indicating its a parameter we only apply in certain circumstances (e.g. depending on the connection selected)
                if (param.CompatibleConnID == null && param.CompatibleAndroidVersion == null && param.CompatiblePlatformID == null)
                {
                    // param not marked as compatible and so we should just apply it
                    testNode.SetTestParameter(param.Name, param.Value);
                }
                else
                {
                    // if we get here, see if the 'compatp' value matches to see if we should include the param.
                    bool include = true;
                    // now check what we need to...
                    if (param.CompatibleConnID != null)
                    {
                        // The compatibility rule matches the second space-separated token of ID2,
                        // trimmed, so ID2 needs at least one space when such a parameter exists.
                        include = include && (aggConnID2.Split(' ')[1].Trim() == param.CompatibleConnID);
                    }
                   
                    if (include)
                    {
                        // Add to test node
                        testNode.SetTestParameter(param.Name, param.Value);
                    }
                }
            }

            
        }

        /// <summary>
        /// Third-aggressor counterpart of SetParams_StandaloneAggNode2. It runs the same steps with
        /// the *3 fields and Aggressor Index 3, for both the looped node and the _OFF node.
        /// </summary>
        private void SetParams_StandaloneAggNode3(TestCase testCase, TestNode testNode)
        {
            // hard-code to agg 3
            string aggTech1 = TreeOptions.getNameOnNode(testCase.AggTech);
            string aggTech3 = TreeOptions.getNameOnNode(testCase.AggTech3);
            string aggBand3 = testCase.AggBandID3;
            string aggChans3 = testCase.AggChans3;
            string aggTechID3 = testCase.AggTech3;
            string aggConnID3 = testCase.ID3;

            // Index 3 is the only marker of which aggressor this node is, since the band and
            // channel values go under the same slot-1 names as for agg 2.
            testNode.SetTestParameter("Aggressor Index", "3");


            testNode.SetTestParameter("Aggressor1 RF Mode", aggBand3);
            testNode.SetTestParameter("Aggressor1 Channel List", aggChans3);
            testNode.SetTestParameter("Aggressor ID", aggTechID3);

            if (testCase.TargetDeviceType == TargetDeviceTypeEnum.MSM_MDM || testCase.TargetDeviceType == TargetDeviceTypeEnum.Fusion)
            {
                testNode.SetTestParameter("Target Device Type", 0);
            }
            else
            {
                testNode.SetTestParameter("Target Device Type", 1);
            }

            if (testCase.FTMAPIType == FTMAPI.Legacy)
            {
                testNode.SetTestParameter("FTM API Type", 0);
            }
            else if (testCase.FTMAPIType == FTMAPI.RFFTM)
            {
                testNode.SetTestParameter("FTM API Type", 1);
            }

            if (aggTech3.Equals("LTE") || aggTech3.Contains("5G"))
            {
                //Parameter for main node
                testNode.SetTestParameter("Aggressor1 LTE Tx Bandwidth", testCase.BandwidthID3);
                // StartRBs3 and NumRBs3 are the same fields the MultiTechCA victim code writes for
                // SCELL3, so one value serves both uses.
                testNode.SetTestParameter("Aggressor1 LTE Rx Bandwidth", testCase.BandwidthID3);
                testNode.SetTestParameter("Aggressor1 LTE Start RB List", testCase.StartRBs3);
                testNode.SetTestParameter("Aggressor1 LTE Number of RBs List", testCase.NumRBs3);

                testNode.SetTestParameter("Aggressor1 Tx Bandwidth", testCase.BandwidthID3);
                testNode.SetTestParameter("Aggressor1 Rx Bandwidth", testCase.BandwidthID3);
                testNode.SetTestParameter("Aggressor1 Start RB List", testCase.StartRBs3);
                testNode.SetTestParameter("Aggressor1 Number of RBs List", testCase.NumRBs3);


            }
            else if (aggTech3.Equals("GSM"))
            {
                // GSM uses ActiveSlot3, and the other cellular technologies add nothing here.
                testNode.SetTestParameter("Aggressor1 Tx Active Slot", testCase.ActiveSlot3);
            }
            else if (aggTech3.Equals("WCDMA") || aggTech3.Equals("CDMA") || aggTech3.Equals("TDSCDMA"))
            {
                // Do nothing. No WCDMA script params here
            }
            else if (aggTech3.Equals("WLAN"))
            {
                // Connectivity IDs come from ID3, and modes and channels from AggBandID3 and
                // AggChans3.
                testNode.SetTestParameter("WLAN ID", aggConnID3);
                testNode.SetTestParameter("Aggressor RF Mode", aggBand3);
                testNode.SetTestParameter("Aggressor Channel List", aggChans3);
            }
            else if (aggTech3.Equals("BT"))
            {
                testNode.SetTestParameter("BT ID", aggConnID3);
                testNode.SetTestParameter("Aggressor Channel List", aggChans3);
                testNode.SetTestParameter("Aggressor BT Tx Band", aggBand3);
            }
            else if (aggTech3.Equals("FM"))
            {
                testNode.SetTestParameter("FM ID", aggConnID3);
                testNode.SetTestParameter("Aggressor Channel List", aggChans3);
                testNode.SetTestParameter("Aggressor RF Mode", aggBand3);
            }
            else if (aggTech3.Equals("NFC"))
            {
                // NFC uses PollType3.
                testNode.SetTestParameter("NFC POLL Type", testCase.PollType3);
            }
            else if (aggTech3.Equals("WiGig"))
            {
                testNode.SetTestParameter("WiGig ID", aggConnID3);
                testNode.SetTestParameter("Aggressor Channel List", aggChans3);
            }

            // Get the params for the aggressor from the TreeOptions class which has info derived from the param xml file
            List<Parameter> aggressorParams = TreeOptions.getAggressorParams(testCase.AggTech3);

            // Loop through aggressor parameters and set values
            foreach (Parameter param in aggressorParams)
            {

                //param 'compatp' is not null, indicating its a parameter we only apply in certain circumstances (e.g. depending on the connection selected)
                if (param.CompatibleConnID == null && param.CompatibleAndroidVersion == null && param.CompatiblePlatformID == null)
                {
                    // param not marked as compatible and so we should just apply it
                    testNode.SetTestParameter(param.Name, param.Value);
                    
                }
                else
                {
                    // if we get here, see if the 'compatp' value matches to see if we should include the param.
                    bool include = true;
                    // now check what we need to...
                    if (param.CompatibleConnID != null)
                    {
                        // Same compatibility rule as for the other aggressors, using the second
                        // space-separated token of ID3, trimmed.
                        include = include && (aggConnID3.Split(' ')[1].Trim() == param.CompatibleConnID);
                    }
                    
                    if (include)
                    {
                        // Add to test node
                        testNode.SetTestParameter(param.Name, param.Value);
                    }
                }
            }


        }


    }
}
