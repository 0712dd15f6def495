/*
 * Reads an XTT test tree, turns each matching hive test into a TestCase with aggressor, victim and
 * common parameter lists, and serializes the cases to XML. ConvertXttToXML walks from the root to
 * one child folder, then to its subfolders and the hive tests inside them. It filters each test's
 * parameters through two ignore lists and a header check, and sorts the rest by their parent block
 * name. Carrier and SCC counts read during the scan decide which later blocks are kept. The
 * collected cases live in the public testCases list, which is cleared at the start of each call,
 * and are passed to OnDeviceXMLHelper to build the returned document.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using OnDeviceTestCaseNs;
using System.Linq;
using System.Xml.Linq;
using System.IO;

namespace XTTConverter
{
    public class XttConverter_NPT:XttConverter
    {
        /// <summary>
        /// Holds the cases from the latest ConvertXttToXML call; it is reset at the start of every
        /// call, so callers reading it afterwards see only that file's cases.
        /// </summary>
        public List<TestCase> testCases = new List<TestCase>();

        /// <summary>
        /// Returns the XML document and, as a side effect, refills testCases.
        /// </summary>
        public XDocument ConvertXttToXML(string xttfile)
        {
            // The tree root must be a FolderTest; the casts here and below throw
            // InvalidCastException otherwise.
            var TP = QC.QSPRTreeSchemaLibrary.QSPRTreeSchema.LoadTree(xttfile);
            var pluginName = TP.theRootTest.RealName;
            var testCount = ((QC.QSPRTreeSchemaLibrary.FolderTest)TP.theRootTest).TestList.Count;

            ArrayList l0 = new ArrayList();
            ArrayList l1 = new ArrayList();
            ArrayList l2 = new ArrayList();

            l0 = ((QC.QSPRTreeSchemaLibrary.FolderTest)TP.theRootTest).TestList;

            // Names are matched exactly but without regard to case, so entries with a trailing
            // space, such as "RF Gain ", only match names that carry that space.
            var parameters_to_ignore_from_templates =
                new List<string>
                {
                    "Victim1 HDET Channel",
                    "Filter Output File",
                    "IQ Capture",
                    "Perform Calibration Scan Only",
                    "Take HDET Readings",
                    "Debug Logging",
                    "Calibration Scan",
                    "Watch for Messages ?",
                    "Victim1 Chain",
                    "Execute Commands",
                    "Excute Commands",
                    "MM pre Ref Command Sequence",
                    "MM pre NPT Command Sequence",
                    "MM post NPT Command Sequence",
                    "Destination",

                    "Create Config file",
                    "Config file path",
                    "Config file text",
                    "Config file name",

                    "Wait for UI Boot Complete",
                    "Aggressor UI Boot Complete Timeout",
                    "Aggressor Command prefix",
                    "Command prefix",
                    "Aggressor ADB FTM Daemon Check Command Sequence",

                    "eepFName",

                    "Aggressor WLAN mode",
                    "Aggressor WLAN preamble",
                    "Aggressor WLAN shortb_nGuard",
                    "Aggressor Set PHY Id",
                    "Aggressor WLAN Tx Bandwidth",
                    "Aggressor WLAN rate",
                    "Aggressor payloadsize",
                    "WLAN PowerMode",
                    "WLAN txChainMask",
                    "Aggressor WLAN gain",
                    "Aggressor WLAN digital gain",
                    "Aggressor WLAN PA setting",
                    "WLAN ldpcRate",
                    "Aggregation",
                    "dpdMode",
                    "ifs",
                    "nPattern",
                    "pattern",

                    "Aggressor WLAN mode TX2",
                    "Aggressor WLAN preamble TX2",
                    "Aggressor WLAN shortb_nGuard TX2",
                    "Aggressor RF Mode TX2",
                    "Aggressor Set PHY Id TX2",
                    "Aggressor WLAN Tx Bandwidth TX2",
                    "Aggressor WLAN rate TX2",
                    "Aggressor WLAN Tx Power TX2",
                    "Aggressor payloadsize TX2",
                    "WLAN PowerMode TX2",
                    "WLAN txChainMask TX2",
                    "Aggressor WLAN gain TX2",
                    "Aggressor WLAN digital gain TX2",
                    "Aggressor WLAN PA setting TX2",
                    "WLAN ldpcRate TX2",
                    "Aggregation TX2",
                    "dpdMode TX2",
                    "ifs TX2",
                    "nPattern TX2",
                    "pattern TX2",

                    "RFM Config",
                    "Aggressor ADB pre Ref Command Sequence",

                    "Generate DLF file",
                    "Plotting Method",
                    "Generate Spectral Plots",
                    "Generate FFT bin files",
                    "Generate IQ text files",
                    "GPS Cal Config Name",

                    "Test Equipment Automation type",

                    "Victim Command prefix",
                    "Victim ADB FTM Daemon Check Command Sequence",
                    "Victim ADB pre Ref Command Sequence",

                    "Perform Multitone Jammer Processing",
                    "NBIQ Aggressor Toggle?",
                    "Disable Auto OTFSA?",

                    "ADC clip voltage",
                    "Number of ADC bits ",
                    "RF Gain ",
                    "Disable Vic TX in Ref Scan",
                    "Enable DLF Logging",
                    "Text Marker"
                 };


            // Whole blocks are dropped by parent name; this match is exact and case-sensitive,
            // unlike the name list above.
            var template_parameter_sets_to_ignore =
            new List<string>
            {
                 "IQ Capture",   //type: IQCapture
                 "Calibration Scan", //the default parameters in Calibration Scan are wrong and can result in a failed test case
                "Text Marker",
                 
            };

            // Declared outside the test loop, so parent names gathered from earlier tests stay in
            // the list and also count as block headers for later tests.
            var parent_names = new List<string>();

            testCases.Clear();

            // Only a tree whose root holds exactly one child is read; with any other count no
            // cases are built and the document carries just FileName and TestType.
            if (l0.Count == 1)
            {
                l1 = ((QC.QSPRTreeSchemaLibrary.FolderTest)l0[0]).TestList;

                foreach (QC.QSPRTreeSchemaLibrary.BaseTest t1 in l1)
                {
                    // Only direct children of type Folder are examined; other nodes at this level
                    // are skipped.
                    if (t1.NodeType == "Folder")
                    {
                        l2 = ((QC.QSPRTreeSchemaLibrary.FolderTest)t1).TestList;

                        // Folders nested in a test case (the aggressor loop folders) are left out.
                        foreach (QC.QSPRTreeSchemaLibrary.HiveTest t2 in l2.OfType<QC.QSPRTreeSchemaLibrary.HiveTest>())
                        {
                            // Both checks are substring tests on TestName, so "NPT_" and "vs" may
                            // appear anywhere in it.
                            if (t2.HiveProperties.TestName.Contains("NPT_") && t2.HiveProperties.TestName.Contains("vs"))
                            {
                                var aggressors = new ParameterGroup();
                                var victim = new ParameterGroup();

                                /* create new test case and aggressor/victim object
                                remove 'NPT_' prefix */
                                var testName = t2.HiveProperties.RealName;
                                // Drops the first four characters of RealName, the length of
                                // "NPT_"; a RealName shorter than four characters throws
                                // ArgumentOutOfRangeException. Example: "NPT_LTE_B7vsWLAN" becomes
                                // "LTE_B7vsWLAN", which the split below turns into "LTE_B7" and
                                // "WLAN"; the "AGG_vs_VIC" form yields "AGG_" and "_VIC", with the
                                // underscores kept.
                                testName = testName.Substring(4, testName.Length - 4);

                                //if split test name "vs" , new style hive test name is "AGGName_vs_VIC"

                                var testNameComponents = testName.Split(new string[] { "vs" }, StringSplitOptions.RemoveEmptyEntries);

                                // A new TestCase is made per matching hive test; groups and common
                                // parameters are attached only after the parameter scan.
                                var tc = new TestCase();

                                var commonParameters = new List<Parameter>();

                                var testParams = new QC.QSPRTreeSchemaLibrary.ParameterCollection();
                                testParams = t2.HiveProperties.Parameters;

                                // Set when a common parameter "Self Desense" has the exact value
                                // "1"; it decides below whether the aggressor group gets a name
                                // and index.
                                bool self_desense = false;

                                // First pass: records every parent block name of this test before
                                // any parameter is sorted, so the header check in the second pass
                                // sees all of them.
                                foreach (QC.QSPRTreeSchemaLibrary.TestParameter p in testParams.ParameterCls)
                                {
                                    if (!parent_names.Contains(p.ParentName))
                                    {
                                        parent_names.Add(p.ParentName);
                                    }
                                }

                                // Carrier 2-3 and SCC blocks are only kept when their count
                                // parameter comes earlier in the list. A block that appears before
                                // its count is dropped because the count is still 0.
                                int carrierCount = 0;
                                int aggcarrierCount = 0;

                                // Second pass: a parameter is kept only if its name is not in the
                                // ignore list, its block is not ignored, and it is not an
                                // empty-valued header. It then goes to the first matching branch
                                // in this order: no parent, aggressor or tx2_dbs, scc 1, scc 2,
                                // victim, carrier 1 to 3, placeholder. A block matching none of
                                // these is dropped.
                                foreach (QC.QSPRTreeSchemaLibrary.TestParameter p in testParams.ParameterCls)
                                {

                                    /* if this parameter does not belong to the ignore list, add it */
                                    if (!parameters_to_ignore_from_templates.Any(m =>
                                        String.Equals(p.Name, m, StringComparison.OrdinalIgnoreCase)))
                                    {
                                        if (!template_parameter_sets_to_ignore.Contains(p.ParentName))
                                        {
                                            /* skip block headers that carry no value */
                                            if (!parent_names.Contains(p.Name) || p.Value != "")
                                            {
                                                /* add common parameters that are not within a block */
                                                if (p.ParentName == "")
                                                {
                                                    // Parameters with an empty parent name are test-wide
                                                    // and go to the common list unchanged.
                                                    var parameter1 = new Parameter("", "");
                                                    parameter1.Name = p.Name;
                                                    parameter1.Value = p.Value;
                                                    commonParameters.Add(parameter1);

                                                    if (parameter1.Name == "Self Desense" && parameter1.Value == "1")
                                                    {
                                                        self_desense = true;
                                                    }
                                                }
                                                /* add aggressor parameters */
                                                else if (p.ParentName.ToLower().Contains("aggressor") || p.ParentName.ToLower().Contains("tx2_dbs"))
                                                {
                                                    var parameter2 = new Parameter("", "");
                                                    parameter2.Name = p.Name;

                                                    // remove the 'Aggressor1 '/'Aggressor ' prefix from
                                                    // the name
                                                    parameter2.Name = parameter2.Name.Replace("Aggressor1 ", "");
                                                    // Replace is case-sensitive and removes the text
                                                    // anywhere in the name, hence both capitalisations.
                                                    // Example: "Aggressor1 Tx Power" becomes "Tx Power",
                                                    // while "AGGRESSOR Tx Power" keeps its prefix.
                                                    parameter2.Name = parameter2.Name.Replace("aggressor1 ", "");
                                                    parameter2.Name = parameter2.Name.Replace("Aggressor ", "");
                                                    parameter2.Name = parameter2.Name.Replace("aggressor ", "");

                                                    parameter2.Value = p.Value;
                                                    aggressors.parameters.Add(parameter2);


                                                    /*xml load unable to load aggcarrierCount when load aggcarriercount <=1, however taken out from below else if will cause exception */
                                                    if (p.Name.ToLower().Contains("number of sccs"))
                                                    {
                                                        // int.Parse throws FormatException on empty or
                                                        // non-numeric text, which aborts the whole
                                                        // conversion. The value gates the scc 1 and scc 2
                                                        // branches only for parameters that come after it.
                                                        aggcarrierCount = int.Parse(p.Value);
                                                    }

                                                }
                                                else if (aggcarrierCount > 0 && p.ParentName.ToLower().Contains("scc 1"))
                                                {
                                                    // Kept when at least one SCC was declared; scc 2
                                                    // needs two. Example: a count of 1 keeps scc 1
                                                    // parameters and drops scc 2 ones.
                                                    var parameter2 = new Parameter("", "");
                                                    parameter2.Name = p.Name;
                                                    parameter2.Value = p.Value;
                                                    aggressors.parameters.Add(parameter2);
                                                }
                                                else if (aggcarrierCount > 1 && p.ParentName.ToLower().Contains("scc 2"))
                                                {
                                                    var parameter2 = new Parameter("", "");
                                                    parameter2.Name = p.Name;
                                                    parameter2.Value = p.Value;
                                                    aggressors.parameters.Add(parameter2);
                                                }

                                                /* add optional victim parameters to testcase parameter list */
                                                else if (p.ParentName.ToLower().Contains("victim"))
                                                {
                                                    var parameter2 = new Parameter("", "");
                                                    parameter2.Name = p.Name;

                                                    /*only used when victim and aggressor parameter are identical*/
                                                    parameter2.Name = parameter2.Name.Replace("Victim1 ", "");
                                                    // The same case-sensitive stripping as for the
                                                    // aggressor names, so victim and aggressor groups
                                                    // can carry matching names.
                                                    parameter2.Name = parameter2.Name.Replace("victim1 ", "");
                                                    parameter2.Name = parameter2.Name.Replace("Victim ", "");
                                                    parameter2.Name = parameter2.Name.Replace("victim ", "");

                                                    parameter2.Value = p.Value;
                                                    victim.parameters.Add(parameter2);


                                                    if (p.Name.ToLower().Contains("number of carriers"))
                                                    {
                                                        // Parsed like the SCC count; it gates carrier 2
                                                        // (count above 1) and carrier 3 (count above 2).
                                                        // Example: "2" keeps the carrier 1 and carrier 2
                                                        // blocks and drops carrier 3. Carrier 1 is kept
                                                        // whatever the count.
                                                        carrierCount = int.Parse(p.Value);
                                                    }


                                                }
                                                // number of carriers should be added before carrier blocks

                                                else if (p.ParentName.ToLower().Contains("carrier 1"))
                                                {
                                                    var param = new Parameter("", "");
                                                    param.Name = p.Name;
                                                    param.Value = p.Value;

                                                    /* add victim carrier parameters */
                                                    victim.parameters.Add(param);
                                                }
                                                else if (carrierCount > 1 && p.ParentName.ToLower().Contains("carrier 2"))
                                                {
                                                    var param = new Parameter("", "");
                                                    param.Name = p.Name;
                                                    param.Value = p.Value;

                                                    /* add victim carrier parameters */
                                                    victim.parameters.Add(param);
                                                }

                                                else if (carrierCount > 2 && p.ParentName.ToLower().Contains("carrier 3"))
                                                {
                                                    var param = new Parameter("", "");
                                                    param.Name = p.Name;
                                                    param.Value = p.Value;

                                                    /* add victim carrier parameters */
                                                    victim.parameters.Add(param);
                                                }


                                                /* OnDeviceNPTparameterplaceholder parameter has become common parameters */
                                                /* add OnDeviceNPT common parameterplaceholder */
                                                /* add common parameters generic to NPT */
                                                else if (p.ParentName.Contains("OnDeviceNPT parameter placeholder") || p.ParentName.Contains("Victim Tx Transmit"))
                                                {
                                                    // Placeholder blocks join the common list next to
                                                    // the parent-less parameters, keeping their names
                                                    // unchanged.
                                                    var parameterCommon = new Parameter("", "");
                                                    parameterCommon.Name = p.Name;
                                                    parameterCommon.Value = p.Value;
                                                    commonParameters.Add(parameterCommon);
                                                }
                                            }
                                        }
                                    }

                                }
                                // Without self desense the test-name parts name both groups and
                                // both get Index 1; with it, only the victim is named and indexed
                                // here.
                                if (!self_desense)
                                {

                                    aggressors.Name = testNameComponents[0];
                                    aggressors.Index = 1;
                                    aggressors.group = "Aggressor";

                                    // With a single name part the victim takes the same name as
                                    // the aggressor.
                                    victim.Name = ((testNameComponents.Length > 1) ? testNameComponents[1] : testNameComponents[0]);
                                    victim.Index = 1;
                                    victim.group = "Victim";
                                }
                                else if (self_desense == true)
                                {

                                    victim.Name = ((testNameComponents.Length > 1) ? testNameComponents[1] : testNameComponents[0]);
                                    victim.Index = 1;
                                    victim.group = "Victim";
                                }
                                else throw new Exception("error hive test name format not recognized : " + t2.HiveProperties.RealName);

                                // The aggressor group is added only for coexistence tests; the
                                // victim group always.

                                if (aggressors.Index != 0)
                                {
                                    // In the self-desense case this code leaves aggressors.Index
                                    // unassigned, so whether the group is added depends on the
                                    // value ParameterGroup starts with.
                                    tc.ParameterGroups.Add(aggressors);
                                }

                                if (victim.Index != 0)
                                {
                                    tc.ParameterGroups.Add(victim);
                                }

                                if (commonParameters.Count > 0)
                                {
                                    // Left unassigned when empty, so the TestCase keeps whatever
                                    // CommonParameters value it was built with.
                                    tc.CommonParameters = commonParameters;
                                }

                                // The case takes the enclosing folder's TestName, not the hive
                                // test's, so several matching hive tests in one folder yield cases
                                // with the same name.
                                tc.Name = t1.Properties.TestName;

                                testCases.Add(tc);
                            }
                        }
                    }
                }
            }


            // Each TestCase is serialized as a child of a "source" root, in discovery order.
            XDocument xDoc = OnDeviceXMLHelper.CreateXmlFromObjects(
                "source",
                this.testCases.ToArray());

            // FileName and TestType are appended after the serialized cases; FileName is the input
            // path's file name without directory or extension.
            xDoc.Root.Add(new System.Xml.Linq.XElement("FileName",  System.IO.Path.GetFileNameWithoutExtension(xttfile)));
            xDoc.Root.Add(new System.Xml.Linq.XElement("TestType", "NPT"));
            
            return xDoc;
        }

    }
}
