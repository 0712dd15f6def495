/*
 * Reads the technology list from XML and turns it into static collections that the rest of the
 * plugin reads through the get methods. initializeOptionsFromXML makes four passes. It fills
 * per-alias maps and the universal-victim list, then pairs each aggressor band with each
 * compatible victim band and expands both sides by slots, bandwidths, IDs or poll types. It then
 * builds victim-only cases, split into Rx-only and self-desense lists, and finally the Agg2 and
 * Agg3 aggressor-only lists. The getters hand out the live collections, so
 * initializeOptionsFromXML has to run before any of them.
 */
namespace TestPlanPlugin
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Linq;
    using System.Xml.Linq;

    //Builds, from the tech XML, the test case lists and the per-tech parameter and band maps.

    internal static class TreeOptions
    {
        /// <summary>
        /// Created once, when the class is first used, and never cleared by
        /// initializeOptionsFromXML, so entries survive a reload. Because entries are only added
        /// when the key is missing, the first value recorded for a victim alias is the one that
        /// stays.
        /// </summary>
        public static Dictionary<string, bool> isVictimTxAllowed = new Dictionary<string, bool>();//Victim name as key and CanTx as value
        /// <summary>
        /// Master list. It holds every aggressor–victim case and every victim-only case. The other
        /// TestCase lists below hold references to some of these same objects, not copies.
        /// </summary>
        public static ObservableCollection<TestCase> testCases;
        /// <summary>
        /// Victim-only cases whose victim tech has a TxSupportedOnGUI entry of TRUE. The Rx-only
        /// list below gets the rest, so every victim-only case lands in exactly one of the two.
        /// </summary>
        public static ObservableCollection<TestCase> testCases_SelfDesenseOnlyCases;
        public static ObservableCollection<TestCase> testCases_RxOnlyCases;
        /// <summary>
        /// Aggressor–victim cases with an LTE or 5G victim. The LTE list takes only those whose
        /// aggressor alias is exactly "LTE". The multi-tech list takes those plus the cases whose
        /// aggressor alias contains "5G", so it is always a superset of the LTE list.
        /// </summary>
        public static ObservableCollection<TestCase> testCases_LTECAOnlyCases;
        public static ObservableCollection<TestCase> testCases_MultiTechCAOnlyCases;


        /// <summary>
        /// Aggressor-only entries that are never paired with a victim. A tech is listed here when
        /// its MultiAggressorRoles contain "Agg2" or "Agg3". A tech with both roles appears in both
        /// lists.
        /// </summary>
        public static ObservableCollection<AggOnlyTestCase> Agg2testCases;
        public static ObservableCollection<AggOnlyTestCase> Agg3testCases;

        /// <summary>
        /// Short band names taken from the LTE, NR5GSUB6 and NR5GMMW bands. The short name is
        /// everything after the first space of the full band string. It is the key of both maps
        /// below. CA_band_bandID maps it back to the full band string, and CA_band_chan maps it to
        /// that band's channel string.
        /// </summary>
        public static ObservableCollection<string> CA_bands;
        public static Dictionary<string, string> CA_band_bandID;
        public static Dictionary<string, string> CA_band_chan;

        /// <summary>
        /// Keyed by tech alias. These maps are filled with Dictionary.Add, so two techs with the
        /// same alias make initializeOptionsFromXML throw ArgumentException.
        /// </summary>
        public static Dictionary<string, List<Parameter>> aggTechToParams;
        public static Dictionary<string, List<Parameter>> vicTechToParams;
        public static Dictionary<string, string> TechNameToNameOnNode;
        public static Dictionary<string, List<string>> aggAliasToAggressorRoles;
        /// <summary>
        /// Alias to a list of file paths. In the pairing pass, every path must exist on disk, or
        /// none of that tech's bands are used for CA or aggressor–victim cases.
        /// </summary>
        public static Dictionary<string, List<string>> aggDependencyFile;

        /// <summary>
        /// Aliases of the techs flagged as universal victims. Each of them is appended to every
        /// tech's compatible-victim list.
        /// </summary>
        public static List<string> UniversalVictims;

        /// <summary>
        /// Rebuilds every collection except isVictimTxAllowed from XMLHandler.ReadInXML. The passes
        /// depend on their order. The per-alias maps and UniversalVictims must be complete before
        /// the pairing loop, and the pairing loop fills the two temp lists that the victim-only
        /// pass reads.
        /// </summary>
        public static void initializeOptionsFromXML()
        {
            // Each call assigns new collections. A collection a caller got from a getter before
            // the call keeps the old contents and does not see the rebuild.
            testCases = new ObservableCollection<TestCase>();
            testCases_RxOnlyCases = new ObservableCollection<TestCase>();
            testCases_SelfDesenseOnlyCases = new ObservableCollection<TestCase>();
            testCases_LTECAOnlyCases = new ObservableCollection<TestCase>();
            testCases_MultiTechCAOnlyCases = new ObservableCollection<TestCase>();
            Agg2testCases = new ObservableCollection<AggOnlyTestCase>();
            Agg3testCases = new ObservableCollection<AggOnlyTestCase>();
            aggTechToParams = new Dictionary<string, List<Parameter>>();
            vicTechToParams = new Dictionary<string, List<Parameter>>();
            TechNameToNameOnNode = new Dictionary<string, string>();
            CA_bands = new ObservableCollection<string>();
            CA_band_chan = new Dictionary<string, string>();
            CA_band_bandID = new Dictionary<string, string>();
            aggAliasToAggressorRoles = new Dictionary<string, List<string>>();
            aggDependencyFile = new Dictionary<string, List<string>>();
            // Kept as parallel lists. Index i of the second list is the first aggressor tech that
            // named the victim at index i of the first list. The victim-only pass reads them
            // together by a shared index.
            List<TechInfo> VictimingTechsTemp = new List<TechInfo>();
            List<TechInfo> VictiminTechCompatibleTemp = new List<TechInfo>();

            UniversalVictims = new List<string>();
            List<TechInfo> techInfos = XMLHandler.ReadInXML();

            // With no XML data the method stops here. Every collection then exists but is empty,
            // so the getters return empty results rather than null.
            if (techInfos == null)
            {
                return;
            }
            foreach (TechInfo techinfo in techInfos)
            {
                // Dictionary.Add throws on a repeated alias, so aliases must be unique across the
                // XML.
                aggAliasToAggressorRoles.Add(techinfo.Alias, techinfo.MultiAggressorRoles);
            }

            foreach (TechInfo techinfo in techInfos)
            {
                aggDependencyFile.Add(techinfo.Alias, techinfo.AggDependencyFile);
            }
            foreach (TechInfo techinfo in techInfos)
            {
                // Only the first UniversalVictim entry is read. It must lowercase to exactly
                // "true", so "True" qualifies, while " true" with a space does not.
                if (techinfo.UniversalVictim != null && techinfo.UniversalVictim.Count > 0 &&
                    techinfo.UniversalVictim[0].ToLower() == "true")
                {
                    UniversalVictims.Add(techinfo.Alias);
                }
            }
            // Main pairing pass. For each tech it registers the alias maps, adds the universal
            // victims, and then handles each band. A band whose dependency files all exist feeds
            // the CA maps, when the tech is LTE or NR, and is then crossed with every band of
            // every compatible victim.
            foreach (TechInfo techinfo in techInfos)
            {
                aggTechToParams.Add(techinfo.Alias, techinfo.ParamsWhenAggressor);
                vicTechToParams.Add(techinfo.Alias, techinfo.ParamsWhenVictim);
                TechNameToNameOnNode.Add(techinfo.Alias, techinfo.NameOnNode);
                // This changes the TechInfo's own list. It runs before the victim loop below, so
                // universal victims are paired with every tech, including a universal tech with
                // itself. A victim that was already listed is then listed twice, and its pair
                // cases are generated twice.
                techinfo.CompatibleVictims.AddRange(UniversalVictims);
                foreach (BandToChans band in techinfo.BandAndChannels)
                {
                    // The result depends only on the tech, not on the band, so it is the same for
                    // every band of the tech. It is still recomputed for each band. A null list
                    // means there are no dependencies, and the band is kept. File.Exists resolves
                    // relative paths against the current working directory.
                    bool DependencyFile = true;
                    if (aggDependencyFile[techinfo.Alias] != null && (!aggDependencyFile[techinfo.Alias].Equals("")))
                    {
                        foreach (string files in aggDependencyFile[techinfo.Alias])
                        {
                            if (!System.IO.File.Exists(files))
                            {
                                DependencyFile = false;
                            }
                        }
                    }

                    if (DependencyFile)
                    {
                        // The band string loses everything up to and including its first space.
                        // For example, "X 12" becomes "12" and "A B C" becomes "B C", while a
                        // string with no space stays as it is. CA_band_chan and CA_band_bandID use
                        // Add, so two bands whose short names match throw ArgumentException.
                        if (techinfo.Alias.Equals("LTE"))
                        {
                            var ChannelBand = new Dictionary<string, string>();
                            var BandTempFormat = band.Band;
                            var band_2 = BandTempFormat;
                            if (band_2.Contains(' '))
                            {
                                while (!band_2[0].Equals(' '))
                                {
                                    band_2 = band_2.Remove(0, 1);
                                }
                                band_2 = band_2.Remove(0, 1);
                            }
                            ChannelBand.Add(band.Band, band.Chans);
                            CA_band_chan.Add(band_2, band.Chans);
                            CA_band_bandID.Add(band_2, BandTempFormat);
                            CA_bands.Add(band_2);
                        }
                        // This uses the same trimming as the LTE block, and it writes into the
                        // same three CA collections. An NR band whose short name matches an LTE
                        // band's short name therefore also throws.
                        if (techinfo.Alias.Equals("NR5GSUB6"))
                        {
                            var ChannelBand = new Dictionary<string, string>();
                            var BandTempFormat = band.Band;
                            var band_2 = BandTempFormat;
                            if (band_2.Contains(' '))
                            {
                                while (!band_2[0].Equals(' '))
                                {
                                    band_2 = band_2.Remove(0, 1);
                                }
                                band_2 = band_2.Remove(0, 1);
                            }
                            ChannelBand.Add(band.Band, band.Chans);
                            CA_band_chan.Add(band_2, band.Chans);
                            CA_band_bandID.Add(band_2, BandTempFormat);
                            CA_bands.Add(band_2);
                            
                        }
                        if (techinfo.Alias.Equals("NR5GMMW"))
                        {
                            var ChannelBand = new Dictionary<string, string>();
                            var BandTempFormat = band.Band;
                            var band_2 = BandTempFormat;
                            if (band_2.Contains(' '))
                            {
                                while (!band_2[0].Equals(' '))
                                {
                                    band_2 = band_2.Remove(0, 1);
                                }
                                band_2 = band_2.Remove(0, 1);
                            }
                            ChannelBand.Add(band.Band, band.Chans);
                            CA_band_chan.Add(band_2, band.Chans);
                            CA_band_bandID.Add(band_2, BandTempFormat);
                            CA_bands.Add(band_2);
                        }
                        // Each victim name, including the appended universal victims, is looked up
                        // by alias in techInfos. The first match is used.
                        foreach (string compatVicName in techinfo.CompatibleVictims)
                        {
                            TechInfo victimInfo = new TechInfo();

                            //Get VictimInfo
                            foreach (TechInfo vi in techInfos)
                            {
                                if (vi.Alias.Equals(compatVicName))
                                {
                                    victimInfo = vi;
                                    // Each victim tech is recorded once, together with the
                                    // aggressor tech that reached it first. Later aggressors that
                                    // name the same victim do not change the pairing used by the
                                    // victim-only pass.
                                    if (victimInfo != null && !VictimingTechsTemp.Contains(victimInfo))
                                    {
                                        VictimingTechsTemp.Add(victimInfo);
                                        VictiminTechCompatibleTemp.Add(techinfo);
                                    }
                                    break;
                                }
                            }
                            if (victimInfo == null)
                            {
                                throw new Exception(compatVicName + " is not defined in XML test case file");
                            }


                            // The Tx flag is set from the first aggressor that reaches this
                            // victim, and ContainsKey skips it after that. The test is a lowercase
                            // substring match, so any first entry that contains "true" in any case
                            // counts. A null or empty TxSupportedOnGUI adds no entry, and
                            // IsTxAllowedForVictim then returns false.
                            if (victimInfo.TxSupportedOnGUI != null && victimInfo.TxSupportedOnGUI.Count > 0 && !isVictimTxAllowed.ContainsKey(victimInfo.Alias))
                            {
                                bool CanTx = victimInfo.TxSupportedOnGUI[0].ToLower().Contains("true") ? true : false;
                                isVictimTxAllowed.Add(victimInfo.Alias, CanTx);

                            }


                            //Get VictimInfo's matching band chans
                            foreach (BandToChans vicBand in victimInfo.BandAndChannels)
                            {
                                // Aggressor-only cases for this aggressor band. They are rebuilt
                                // for each victim band even though they depend only on the
                                // aggressor side, and each one is then expanded by the victim's
                                // own values below.
                                List<TestCase> AggOnlyTestCases = new List<TestCase>();
                                //Create AggressorOnly Test Cases
                                string aggTechString = techinfo.Alias;
                                string aggBandString = band.Band;
                                string vicTechString = compatVicName;
                                string vicBandString = vicBand.Band;
                                string aggChans = band.Chans;
                                string vicChans = vicBand.Chans;

                                // A GSM aggressor gives one case per active slot, which is passed
                                // as the aggressor slot argument. If ActiveSlots is empty, this
                                // band pair gives no cases at all.
                                if (aggTechString.Equals("GSM"))
                                {
                                    foreach (string activeSlot in techinfo.ActiveSlots)
                                    {
                                        TestCase AggOnlyTestCase = new TestCase(aggTechString, aggBandString,
                                                                                vicTechString, vicBandString,
                                                                                aggChans, vicChans,
                                                                                "", "", "",
                                                                                activeSlot, "", "", "",
                                                                                false, "", "", "", "", "", "", "", "",
                                                                                "", "", "", "", "", "", "", "");

                                        AggOnlyTestCases.Add(AggOnlyTestCase);
                                    }
                                }
                                else if (aggTechString.Equals("LTE") || aggTechString.Contains("5G"))
                                {
                                    foreach (string bandwidth in band.Bandwidths)
                                    {
                                        TestCase AggOnlyTestCase = new TestCase(aggTechString, aggBandString, vicTechString,
                                                                                vicBandString, aggChans, vicChans, "", bandwidth,
                                                                                "", "", "", "", "",
                                                                                false, "", "", "", "", "", "", "", "",
                                                                                "", "", "", "", "", "", "", "");
                                        AggOnlyTestCases.Add(AggOnlyTestCase);
                                    }
                                }
                                else if (aggTechString.Contains("WLAN") || aggTechString.Equals("BT")
                                         || aggTechString.Equals("FM"))
                                {
                                    foreach (string id in techinfo.ConnectivityIDs)
                                    {
                                        TestCase AggOnlyTestCase = new TestCase(aggTechString, aggBandString, vicTechString,
                                                                                vicBandString, aggChans, vicChans, "", "", "",
                                                                                "", "", id, "",false, "", "", "", "", "", "", "", "",
                                                                                "", "", "", "", "", "", "", "");
                                        AggOnlyTestCases.Add(AggOnlyTestCase);
                                    }
                                }

                                else if (aggTechString.Equals("NFC"))
                                {
                                    // NFC gives one case per poll type. An empty PollTypes list
                                    // gives no cases for the pair.
                                    foreach (string pollType in techinfo.PollTypes)
                                    {
                                        TestCase AggOnlyTestCase = new TestCase(aggTechString, aggBandString, vicTechString,
                                                                                vicBandString, aggChans, vicChans, "", "",
                                                                                "", "", "", "",
                                                                                pollType, false, "", "", "", "", "", "", "", "",
                                                                                "", "", "", "", "", "", "", "");
                                        AggOnlyTestCases.Add(AggOnlyTestCase);
                                    }
                                }
                                else
                                {
                                    // Any other tech gives exactly one case for the band pair,
                                    // with no expansion.
                                    TestCase AggOnlyTestCase = new TestCase(aggTechString, aggBandString, vicTechString,
                                                                            vicBandString, aggChans, vicChans, "", "", "",
                                                                            "", "", "", "", false, "", "", "", "", "", "", "", "",
                                                                            "", "", "", "", "", "", "", "");
                                    AggOnlyTestCases.Add(AggOnlyTestCase);
                                }

                                //Create both AggressorVictim test cases

                                foreach (TestCase AggOnlyTestCase in AggOnlyTestCases)
                                {
                                    if (vicTechString.Equals("GSM"))
                                    {
                                        // GSM victim slots go into the victim slot argument. All
                                        // aggressor-side values are copied from the aggressor-only
                                        // case.
                                        foreach (string activeslot in victimInfo.ActiveSlots)
                                        {
                                            TestCase testCase = new TestCase(AggOnlyTestCase.AggTech,
                                                                             AggOnlyTestCase.AggBandID,
                                                                             AggOnlyTestCase.VicTech,
                                                                             AggOnlyTestCase.VicBandID,
                                                                             AggOnlyTestCase.AggChans,
                                                                             AggOnlyTestCase.VicChans,
                                                                             AggOnlyTestCase.Bandwidth,
                                                                             AggOnlyTestCase.AggBandwidthID,
                                                                             activeslot,
                                                                             AggOnlyTestCase.AggActiveSlot,
                                                                             AggOnlyTestCase.ID,
                                                                             AggOnlyTestCase.AggID,
                                                                             AggOnlyTestCase.PollType,
                                                                             false,
                                                                             "",
                                                                             "", "", "", "", "", "", "",
                                                                             "", "", "", "", "", "", "", "");
                                            testCases.Add(testCase);
                                        }
                                    }
                                    else if (vicTechString.Equals("LTE") || vicTechString.Contains("5G"))
                                    {
                                        // The victim bandwidth goes into the first bandwidth
                                        // argument. The aggressor's bandwidth is kept as
                                        // AggBandwidthID.
                                        foreach (string bandwidth in vicBand.Bandwidths)
                                        {
                                            TestCase testCase = new TestCase(AggOnlyTestCase.AggTech,
                                                                             AggOnlyTestCase.AggBandID,
                                                                             AggOnlyTestCase.VicTech,
                                                                             AggOnlyTestCase.VicBandID,
                                                                             AggOnlyTestCase.AggChans,
                                                                             AggOnlyTestCase.VicChans,
                                                                             bandwidth,
                                                                             AggOnlyTestCase.AggBandwidthID,
                                                                             AggOnlyTestCase.ActiveSlot,
                                                                             AggOnlyTestCase.AggActiveSlot,
                                                                             AggOnlyTestCase.ID,
                                                                             AggOnlyTestCase.AggID,
                                                                             AggOnlyTestCase.PollType,
                                                                             false,
                                                                             "",
                                                                             "",
                                                                             "", "", "", "", "", "",
                                                                             "", "", "", "", "", "", "", "");
                                            testCases.Add(testCase);

                                            // Membership in the CA lists is decided by the
                                            // aggressor alias, not the victim alias. The victim
                                            // only has to be LTE or contain "5G" to reach this
                                            // branch.
                                            if (techinfo.Alias.Equals("LTE"))
                                            {
                                                testCases_LTECAOnlyCases.Add(testCase);
                                                testCases_MultiTechCAOnlyCases.Add(testCase);
                                            }
                                            if (techinfo.Alias.Contains("5G"))
                                                testCases_MultiTechCAOnlyCases.Add(testCase);
                                                
                                        }
                                    }
                                    else if (vicTechString.Equals("WLAN") || vicTechString.Equals("BT") ||
                                             vicTechString.Equals("FM"))
                                    {
                                        // One case per victim connectivity ID. The ID replaces the
                                        // victim ID argument, and the aggressor's ID stays in
                                        // AggID.
                                        foreach (string id in victimInfo.ConnectivityIDs)
                                        {
                                            TestCase testCase = new TestCase(AggOnlyTestCase.AggTech,
                                                                             AggOnlyTestCase.AggBandID,
                                                                             AggOnlyTestCase.VicTech,
                                                                             AggOnlyTestCase.VicBandID,
                                                                             AggOnlyTestCase.AggChans,
                                                                             AggOnlyTestCase.VicChans,
                                                                             AggOnlyTestCase.BandwidthID,
                                                                             AggOnlyTestCase.AggBandwidthID,
                                                                             AggOnlyTestCase.ActiveSlot,
                                                                             AggOnlyTestCase.AggActiveSlot,
                                                                             id,
                                                                             AggOnlyTestCase.AggID,
                                                                             AggOnlyTestCase.PollType,
                                                                             false,
                                                                             "",
                                                                             "", "", "", "", "", "", "",
                                                                             "", "", "", "", "", "", "", "");
                                            testCases.Add(testCase);
                                        }
                                    }
                                    else if (aggTechString.Equals("NFC"))
                                    {
                                        testCases.Add(AggOnlyTestCase);
                                    }
                                    else
                                    {
                                        testCases.Add(AggOnlyTestCase);
                                    }
                                }
                            }
                        }
                    }
                }
            }


            //Create and List for victimInTest Only Test cases
            int j = 0;
            // Victim-only pass. j walks VictimingTechsTemp in step with
            // VictiminTechCompatibleTemp, so each victim tech gets the alias of the aggressor
            // recorded with it. One case is built per victim band and expansion value. Every case
            // goes into testCases and into either the self-desense list or the Rx-only list.
            foreach (TechInfo techinfo in VictimingTechsTemp)
            {
                TechInfo AggTechinfo = VictiminTechCompatibleTemp[j];
                foreach (BandToChans band in techinfo.BandAndChannels)
                {
                    string aggTechString = AggTechinfo.Alias;
                    // No aggressor band is used here. "-1" fills the aggressor band slot, and the
                    // aggressor channels are left empty.
                    string aggBandID = "-1";
                    string victimTechString = techinfo.Alias;
                    string victimBandString = band.Band;
                    string aggChans = "";
                    string chans = band.Chans;
                    bool TxAllowed = false;
                    // A null TxSupportedOnGUI counts as false. Only an entry that trims to exactly
                    // "TRUE", in any case, routes cases to the self-desense list. Everything else
                    // goes to the Rx-only list.
                    if (techinfo.TxSupportedOnGUI != null && techinfo.TxSupportedOnGUI.Count>0 && techinfo.TxSupportedOnGUI[0].ToUpper().Trim()=="TRUE")
                    {
                        TxAllowed = true;
                    }

                    // The expansion follows the victim alias. GSM has no branch here, so a GSM
                    // victim falls to the final else and gives one case per band, not one per
                    // active slot.
                    if (victimTechString.Equals("LTE") || victimTechString.Contains("5G"))
                    {
                        foreach (string bandwidth in band.Bandwidths)
                        {
                            TestCase testCase = new TestCase(aggTechString, aggBandID, victimTechString,
                                                             victimBandString, aggChans, chans, bandwidth, "",
                                                             "", "", "", "", "", true, "", "", "", "", "", "", "", "",
                                                             "", "", "", "", "", "", "", "");
                            testCases.Add(testCase);
                            if(TxAllowed)
                            { 
                                testCases_SelfDesenseOnlyCases.Add(testCase);
                            }
                            else
                            {
                                testCases_RxOnlyCases.Add(testCase);
                            }
                        }
                    }
                    else if (victimTechString.Equals("WLAN") || victimTechString.Equals("BT") || victimTechString.Equals("FM"))
                    {
                        // One case per victim connectivity ID. Only the exact aliases WLAN, BT and
                        // FM reach this branch.
                        foreach (string id in techinfo.ConnectivityIDs)
                        {
                            TestCase testCase = new TestCase(aggTechString, aggBandID, victimTechString,
                                                             victimBandString, aggChans, chans, "", "", "",
                                                             "", id, "", "", true, "", "", "", "", "", "", "", "",
                                                             "", "", "", "", "", "", "", "");
                            testCases.Add(testCase);
                            if (TxAllowed)
                            {
                                testCases_SelfDesenseOnlyCases.Add(testCase);
                            }
                            else
                            {
                                testCases_RxOnlyCases.Add(testCase);
                            }                        
                        }
                    }
                    else if (victimTechString.Equals("NFC"))
                    {
                        // NFC victims give one case per poll type. An empty PollTypes list gives
                        // none.
                        foreach (string pollType in techinfo.PollTypes)
                        {
                            TestCase testCase = new TestCase(aggTechString, aggBandID, victimTechString,
                                                             victimBandString, aggChans, chans, "", "", "",
                                                             "", "", "", pollType, true, "", "", "", "", "", "", "", "",
                                                             "", "", "", "", "", "", "", "");
                            testCases.Add(testCase);
                            if (TxAllowed)
                            {
                                testCases_SelfDesenseOnlyCases.Add(testCase);
                            }
                            else
                            {
                                testCases_RxOnlyCases.Add(testCase);
                            }
                        }
                    }
                    else
                    {
                        // Any other victim gives a single case per band. It is routed by TxAllowed
                        // like the other branches.
                        TestCase testCase = new TestCase(aggTechString, aggBandID, victimTechString,
                                                         victimBandString, aggChans, chans, "", "", "", "", "",
                                                         "", "", true, "", "", "", "", "", "", "", "",
                                                         "", "", "", "", "", "", "", "");
                        testCases.Add(testCase);
                        if (TxAllowed)
                        {
                            testCases_SelfDesenseOnlyCases.Add(testCase);
                        }
                        else
                        {
                            testCases_RxOnlyCases.Add(testCase);
                        }
                    }
                }
                // j moves on only after every band of the current victim is done, which keeps the
                // two temp lists aligned.
                j++;
            }
            // Aggressor-only pass for multi-aggressor roles. It does not check dependency files,
            // so a tech skipped by the pairing pass can still appear in Agg2 or Agg3. Every tech's
            // MultiAggressorRoles must be non-null, because Contains is called on the list
            // getAggressorRoles returns.
            foreach (TechInfo techinfo in techInfos)
            {
                List<string> AggressorRoles = getAggressorRoles(techinfo.Alias);
                if (AggressorRoles.Contains("Agg2"))
                {
                    foreach (BandToChans band in techinfo.BandAndChannels)
                    {
                        List<AggOnlyTestCase> tempAgg2Cases = new List<AggOnlyTestCase>();
                        //Create AggressorOnly Test Cases
                        string aggTechString = techinfo.Alias;
                        string aggBandString = band.Band;
                        string aggChans = band.Chans;

                        // The expansion follows the same rules as the pairing pass, except that
                        // WLAN must match exactly here. An alias that only contains WLAN falls to
                        // the final else and gives one entry.
                        if (aggTechString.Equals("GSM"))
                        {
                            foreach (string activeSlot in techinfo.ActiveSlots)
                            {
                                AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString,
                                                                                      aggChans, "",
                                                                                      activeSlot, "", "");
                                Agg2testCases.Add(AggOnlyTestCase);
                            }
                        }
                        else if (aggTechString.Equals("LTE") || aggTechString.Contains("5G"))
                        {
                            foreach (string bandwidth in band.Bandwidths)
                            {
                                AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString,
                                                                                      aggChans, bandwidth, "", "", "");
                                Agg2testCases.Add(AggOnlyTestCase);
                            }
                        }
                        else if (aggTechString.Equals("WLAN") || aggTechString.Equals("BT") || aggTechString.Equals("FM"))
                        {
                            foreach (string id in techinfo.ConnectivityIDs)
                            {
                                AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString,
                                                                                      aggChans, "", "", id, "");
                                Agg2testCases.Add(AggOnlyTestCase);
                            }
                        }
                        else if (aggTechString.Equals("NFC"))
                        {
                            foreach (string pollType in techinfo.PollTypes)
                            {
                                AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString,
                                                                                      aggChans, "", "", "",
                                                                                      pollType);
                                Agg2testCases.Add(AggOnlyTestCase);
                            }
                        }
                        else
                        {
                            AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString, aggChans,
                                                                                  "", "", "", "");
                            Agg2testCases.Add(AggOnlyTestCase);
                        }
                    }

                }

                // Agg3 entries are built independently of Agg2, with the same expansion rules. A
                // tech with both roles produces identical entries in both lists.
                if (AggressorRoles.Contains("Agg3"))
                {
                    foreach (BandToChans band in techinfo.BandAndChannels)
                    {
                        List<AggOnlyTestCase> tempAgg3Cases = new List<AggOnlyTestCase>();
                        //Create AggressorOnly Test Cases
                        string aggTechString = techinfo.Alias;
                        string aggBandString = band.Band;
                        string aggChans = band.Chans;

                        if (aggTechString.Equals("GSM"))
                        {
                            foreach (string activeSlot in techinfo.ActiveSlots)
                            {
                                AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString,aggChans, "",activeSlot, "", "");
                                Agg3testCases.Add(AggOnlyTestCase);
                            }
                        }
                        else if (aggTechString.Equals("LTE") || aggTechString.Contains("5G"))
                        {
                            foreach (string bandwidth in band.Bandwidths)
                            {
                                AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString,aggChans, bandwidth, "", "", "");
                                Agg3testCases.Add(AggOnlyTestCase);
                            }
                        }
                        else if (aggTechString.Equals("WLAN") || aggTechString.Equals("BT") || aggTechString.Equals("FM"))
                        {
                            foreach (string id in techinfo.ConnectivityIDs)
                            {
                                AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString, aggChans, "", "", id, "");
                                Agg3testCases.Add(AggOnlyTestCase);
                            }
                        }
                        else if (aggTechString.Equals("NFC"))
                        {
                            foreach (string pollType in techinfo.PollTypes)
                            {
                                AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString, aggChans, "", "", "", pollType);
                                Agg3testCases.Add(AggOnlyTestCase);
                            }
                        }
                        else
                        {
                            AggOnlyTestCase AggOnlyTestCase = new AggOnlyTestCase(aggTechString, aggBandString, aggChans, "", "", "", "");
                            Agg3testCases.Add(AggOnlyTestCase);
                        }


                    }

                }
            }
        }



        /// <summary>
        /// Like the other map lookups below, the indexer throws KeyNotFoundException for an alias
        /// that was not in the XML. Before initializeOptionsFromXML has run, the map is null.
        /// </summary>
        public static List<Parameter> getAggressorParams(string techName)
        {
            return aggTechToParams[techName];
        }

        /// <summary>
        /// initializeOptionsFromXML calls this itself in the Agg2 and Agg3 pass, where every alias
        /// is already a key.
        /// </summary>
        public static List<string> getAggressorRoles(string techName)
        {
            return aggAliasToAggressorRoles[techName];
        }

        public static List<Parameter> getVictimParams(string techName)
        {
            return vicTechToParams[techName];
        }

        /// <summary>
        /// Returns false, without throwing, when the victim has no recorded entry. That covers
        /// aliases never reached as a compatible victim and victims with an empty TxSupportedOnGUI.
        /// </summary>
        public static bool IsTxAllowedForVictim(string victimName)
        {
            return isVictimTxAllowed != null && isVictimTxAllowed.Count>0 && isVictimTxAllowed.ContainsKey(victimName)
                && isVictimTxAllowed[victimName];
        }

        /// <summary>
        /// Returns the NameOnNode value stored for the alias during the pairing pass.
        /// </summary>
        public static string getNameOnNode(string techName)
        {
            return TechNameToNameOnNode[techName];
        }

        /// <summary>
        /// Returns the live collection, so changes made by a caller are seen by every other caller,
        /// and ObservableCollection raises its change notifications to any bound view.
        /// </summary>
        public static ObservableCollection<string> getCABands()
        {
            return CA_bands;
        }

        /// <summary>
        /// The key is the short band name from getCABands, not the full band string.
        /// </summary>
        public static string getCABandIDfromBand(string band)
        {
            return CA_band_bandID[band];
        }

        /// <summary>
        /// Uses the same short-name key as getCABandIDfromBand.
        /// </summary>
        public static string getCAChanfromBand(string band)
        {
            return CA_band_chan[band];
        }


        /// <summary>
        /// Master list of all aggressor–victim and victim-only cases, in the order they were built.
        /// </summary>
        public static ObservableCollection<TestCase> getCases()
        {
            return testCases;
        }

        /// <summary>
        /// Victim-only cases whose victim's first TxSupportedOnGUI entry is not exactly TRUE.
        /// </summary>
        public static ObservableCollection<TestCase> getRxOnlyCases()
        {
            return testCases_RxOnlyCases;
        }

        /// <summary>
        /// Victim-only cases whose victim's first TxSupportedOnGUI entry trims to TRUE in any case.
        /// </summary>
        public static ObservableCollection<TestCase> getSelfDesenseOnlyCases()
        {
            return testCases_SelfDesenseOnlyCases;
        }

        /// <summary>
        /// Aggressor–victim cases with an LTE aggressor and an LTE or 5G victim.
        /// </summary>
        public static ObservableCollection<TestCase> getLTECAOnlyCases()
        {
            return testCases_LTECAOnlyCases;
        }

        /// <summary>
        /// The LTE cases above, plus those with a 5G aggressor and an LTE or 5G victim.
        /// </summary>
        public static ObservableCollection<TestCase> getMultiTechCAOnlyCases()
        {
            return testCases_MultiTechCAOnlyCases;
        }



        /// <summary>
        /// Entries for techs with the Agg2 role, one per band and expansion value.
        /// </summary>
        public static ObservableCollection<AggOnlyTestCase> getAgg2Cases()
        {
            return Agg2testCases;
        }
        /// <summary>
        /// Entries for techs with the Agg3 role, built the same way as Agg2.
        /// </summary>
        public static ObservableCollection<AggOnlyTestCase> getAgg3Cases()
        {
            return Agg3testCases;
        }
    }
}
