/*
 * Holds one test plan row: technology, band, channel, bandwidth, slot and ID settings for a victim
 * and up to three aggressors, plus many per-carrier flags, RB values and script details, all
 * exposed as bindable properties. The parameterized constructor stores the raw band and bandwidth
 * text in the ID properties and derives display values by cutting everything up to the first
 * space. RemoveNulls then turns chosen unset strings into empty ones. Clone rebuilds a row through
 * that constructor and copies a further set afterwards. IsChecked, IsVisible and Duplicate notify
 * listeners through a hand-written PropertyChanged event.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;

namespace TestPlanPlugin
{
    /// <summary>
    /// Only IsChecked, IsVisible and Duplicate (with its derived RowColor) raise PropertyChanged.
    /// Every auto-property below changes silently, so a bound view does not refresh when one of
    /// them is set after binding.
    /// </summary>
    public class TestCase : INotifyPropertyChanged
    {
        //create any inner variables
        bool isChecked;
        /// <summary>
        /// Backing fields for the two notifying properties. Both start false under the
        /// parameterless constructor; the parameterized constructor sets isVisible to true.
        /// </summary>
        bool isVisible;

        //public fields for data binding
        public TestCase Self
        {
            // Returns the instance itself, so a binding path can reach the whole row object rather
            // than a single property.
            get { return this; }
        }
        public bool IsChecked
        {
            get { return this.isChecked; }
            set
            {
                // Returns early when the value is unchanged, so listeners are notified only on a
                // real change and a two-way binding writing back the same value raises nothing.
                if (this.isChecked == value)
                    return;
                this.isChecked = value;
                this.OnPropertyChanged("IsChecked");
            }
        }
        public bool IsVisible
        {
            get { return this.isVisible; }
            set
            {
                if (this.isVisible == value)
                    return;
                this.isVisible = value;
                this.OnPropertyChanged("IsVisible");
            }
        }
         /// <summary>
         /// These per-carrier flags and the beam IDs below carry no logic in this class. Neither
         /// constructor nor Clone sets them, so new and cloned rows hold false or 0 until a caller
         /// assigns them.
         /// </summary>
         public bool dl_mimo_agg { get; set; }
        public bool dl_mimo_c1 { get; set; }
        public bool dl_mimo_c2 { get; set; }
        public bool dl_mimo_c3 { get; set; }
        public bool dl_mimo_c4 { get; set; }
        public bool dl_mimo_c5 { get; set; }
        public bool dl_mimo_c6 { get; set; }
        public bool dl_mimo_c7 { get; set; }
        public bool dl_mimo_c8 { get; set; }
        //---
        public bool ul_mimo_agg { get; set; }
        public bool ul_mimo_c1 { get; set; }
        public bool ul_mimo_c2 { get; set; }
        public bool ul_mimo_c3 { get; set; }
        public bool ul_mimo_c4 { get; set; }
        public bool ul_mimo_c5 { get; set; }
        public bool ul_mimo_c6 { get; set; }
        public bool ul_mimo_c7 { get; set; }
       //---------------------
        public int BeamID_c1 { get; set; }
        public int BeamID_c2 { get; set; }
        public int BeamID_c3 { get; set; }
        public int BeamID_c4 { get; set; }
        public int BeamID_c5 { get; set; }
        public int BeamID_c6 { get; set; }
        public int BeamID_c7 { get; set; }
        public int BeamID_c8 { get; set; }
        public int BeamID_Agg { get; set; }

        public bool VictimTx_c1 { get; set; }
        public bool VictimTx_c2 { get; set; }
        public bool VictimTx_c3 { get; set; }
        public bool VictimTx_c4 { get; set; }
        public bool VictimTx_c5 { get; set; }
        public bool VictimTx_c6 { get; set; }
        public bool VictimTx_c7 { get; set; }


        public bool CV2X_Vic { get; set; }
        public bool Is_CV2X_Vic_C1 { get; set; }
        public bool Is_CV2X_Vic_C2 { get; set; }
        public bool Is_CV2X_Vic_C3 { get; set; }
        public bool Is_CV2X_Vic_C4 { get; set; }
        public bool Is_CV2X_Vic_C5 { get; set; }
        public bool Is_CV2X_Vic_C6 { get; set; }
        public bool Is_CV2X_Vic_C7 { get; set; }
        public bool Is_CV2X_Vic_C8 { get; set; }

        /// <summary>
        /// RemoveNulls turns RxAGCLimit and RxDeltaLimit into empty strings in a constructed row,
        /// but MaxTry stays null unless assigned.
        /// </summary>
        public string RxAGCLimit { get; set; }
        public string RxDeltaLimit { get; set; }
        public string MaxTry { get; set; }

        /// <summary>
        /// AggBandID keeps the text passed to the constructor, while AggBand gets only the part
        /// after its first space; when that text has no space, AggBand ends up empty.
        /// </summary>
        public string AggTech { get; set; }
        public string AggBand { get; set; }
        public string AggBandID { get; set; }

        public string VicTech { get; set; }
        public string VicBand { get; set; }
        public string VicBandID { get; set; }

        public string AggChans { get; set; }
        public string VicChans { get; set; }

        /// <summary>
        /// Unlike AggBand, Bandwidth keeps the whole constructor text when that text contains no
        /// space, because it is assigned before the cutting step.
        /// </summary>
        public string Bandwidth { get; set; }
        public string BandwidthID { get; set; }

        public string TestID { get; set; }
        public string ID { get; set; }
        public string PollType { get; set; }

        public string NumRBs { get; set; }
        public string StartRBs { get; set; }
        public bool SelfDesense { get; set; }
        public bool VictimTx { get; set; }
        public string ULCACarriers { get; set; }

        public bool JammerScan { get; set; }
        public bool RefScanOnly { get; set; }
        public string ActiveSlot { get; set; }
        public string Voltage { get; set; }
        public bool IsActiveMIMO { get; set; }
        /// <summary>
        /// The constructor fills SCELL2 through SCELL5 from the scell2 arguments; SCELL6 through
        /// SCELL9 are never set here and stay null.
        /// </summary>
        public string SCELL2BandID { get; set; }
        public string SCELL2Band { get; set; }
        public string SCELL2Chans { get; set; }

        #region SCELL3 - 9
        public string SCELL3BandID { get; set; }
        public string SCELL3Band { get; set; }
        public string SCELL3Chans { get; set; }

        public string SCELL4BandID { get; set; }
        public string SCELL4Band { get; set; }
        public string SCELL4Chans { get; set; }

        public string SCELL5BandID { get; set; }
        public string SCELL5Band { get; set; }
        public string SCELL5Chans { get; set; }

        public string SCELL6BandID { get; set; }
        public string SCELL6Band { get; set; }
        public string SCELL6Chans { get; set; }

        public string SCELL7BandID { get; set; }
        public string SCELL7Band { get; set; }
        public string SCELL7Chans { get; set; }

        public string SCELL8BandID { get; set; }
        public string SCELL8Band { get; set; }
        public string SCELL8Chans { get; set; }

        public string SCELL9BandID { get; set; }
        public string SCELL9Band { get; set; }
        public string SCELL9Chans { get; set; }
        #endregion
        /// <summary>
        /// The parameterized constructor always sets this to true, so a clone ends up true even
        /// when the source row was false.
        /// </summary>
        public bool Permute_channel { get; set; }

        public string StartRBs_C2 { get; set; }
        public string StartRBs_C3 { get; set; }
        public string StartRBs_C4 { get; set; }
        public string StartRBs_C5 { get; set; }
        public string StartRBs_C6 { get; set; }
        public string StartRBs_C7 { get; set; }
        public string StartRBs_C8 { get; set; }

        public string NumRBs_C2 { get; set; }
        public string NumRBs_C3 { get; set; }
        public string NumRBs_C4 { get; set; }
        public string NumRBs_C5 { get; set; }
        public string NumRBs_C6 { get; set; }
        public string NumRBs_C7 { get; set; }
        public string NumRBs_C8 { get; set; }
        public string TxPower { get; set; }
        public string VictimTxPower { get; set; }
        public FTMAPI FTMAPIType { get; set; }

        //
        //---------Agg-----------
        //
        public string AggActiveSlot { get; set; }
        public string AggID { get; set; }
        public string AggBandwidthID { get; set; }
        public string AggBandwidth { get; set; }
        public string NumRBs1 { get; set; }
        public string StartRBs1 { get; set; }


        /// <summary>
        /// Clone does not copy ScriptFullPath or ScriptName, so a clone has them as empty strings
        /// after RemoveNulls. Comparable therefore reports a clone as different from a source row
        /// that has either value set.
        /// </summary>
        public string ScriptFullPath { get; set; }
        public string ScriptName { get; set; }
        public int TestCaseRID { get; set; }
        public int ScriptOptionsRID { get; set; }
        public string DescriptionFile { get; set; }

          //-------SCC3 - c1 -----
        public string BandwidthSCC3 { get; set; }
        public string BandwidthIDSCC3 { get; set; }
        //-------SCC4 - c3 -----
        public string BandwidthSCC4 { get; set; }
        public string BandwidthIDSCC4 { get; set; }
        //-------SCC5 - c4 -----
        public string BandwidthSCC5 { get; set; }
        public string BandwidthIDSCC5 { get; set; }
        //-------SCC6 - c5 -----
        public string BandwidthSCC6 { get; set; }
        public string BandwidthIDSCC6 { get; set; }
        //-------SCC7 - c6 -----
        public string BandwidthSCC7 { get; set; }
        public string BandwidthIDSCC7 { get; set; }
        //---------------- ULCA --------
        public string NumRBsSCC2 { get; set; }
        public string StartRBSCC2 { get; set; }
        //
        //----Aggressor 2-------------
        //
        public string AggTech2 { get; set; }
        public string AggBand2 { get; set; }
        public string AggBandID2 { get; set; }
        public string AggChans2 { get; set; }

        public string Bandwidth2 { get; set; }
        public string BandwidthID2 { get; set; }

        public string ID2 { get; set; }
        public string PollType2 { get; set; }

        public string NumRBs2 { get; set; }
        public string StartRBs2 { get; set; }

        public string ActiveSlot2 { get; set; }

        //
        //----Aggressor 3-------------
        //
        public string AggTech3 { get; set; }
        public string AggBand3 { get; set; }
        public string AggBandID3 { get; set; }
        public string AggChans3 { get; set; }

        public string Bandwidth3 { get; set; }
        public string BandwidthID3 { get; set; }

        public string ID3 { get; set; }
        public string PollType3 { get; set; }

        public string NumRBs3 { get; set; }
        public string StartRBs3 { get; set; }

        public string ActiveSlot3 { get; set; }







        public string ExcuteCommands { get; set; }
        public string RFMConfigStr { get; set; }
        public int EnableTxSelfTest { get; set; }
        /// <summary>
        /// Both start as "0" under the parameterized constructor and as null under the
        /// parameterless one.
        /// </summary>
        public string SubId_Victim { get; set; }
        public string SubId_Agg { get; set; }

        public bool C0_isAgg { get; set; }
        public bool C1_isAgg { get; set; }
        public bool C2_isAgg { get; set; }
        public bool C3_isAgg { get; set; }
        public bool C4_isAgg { get; set; }
        public bool C5_isAgg { get; set; }
        public bool C6_isAgg { get; set; }
        public bool C7_isAgg { get; set; }
        public bool C8_isAgg { get; set; }

        /// <summary>
        /// These three enum settings are among the values Clone copies after construction.
        /// </summary>
        public DevicePowerTypeEnum DevicePowerType { get; set; }
        public TargetDeviceTypeEnum TargetDeviceType { get; set; }
        public MeasAveragingTypeEnum MeasAveragingType { get; set; }
        public string DiagPortHWId { get; set; }
        public string BeamId { get; set; }
        public bool IsMIMO { get; set; }
        public string AggrBeamId { get; set; }
        bool _duplicate;
        /// <summary>
        /// Raises RowColor as well as Duplicate because RowColor is computed from this flag and has
        /// no setter that could notify on its own.
        /// </summary>
        public bool Duplicate { get { return _duplicate; } set { if(_duplicate != value) { _duplicate = value; OnPropertyChanged("Duplicate"); OnPropertyChanged("RowColor"); } } }
        /// <summary>
        /// Gives a color name as a string for binding: "Red" for a duplicate row, otherwise
        /// "Black".
        /// </summary>
        public string RowColor { get { return Duplicate ? "Red" : "Black"; } }

        /// <summary>
        /// Leaves every field at its language default: strings null, isVisible false,
        /// Permute_channel false and the SubId values null. RemoveNulls is not run, so callers must
        /// fill in the fields themselves.
        /// </summary>
        public TestCase() { }

        /// <summary>
        /// this one is a constructor if there is active MIMo cell that has an SCELL assigned
        /// </summary>
        /// <param name="aggtech"></param>
        /// <param name="aggband"></param>
        /// <param name="victech"></param>
        /// <param name="vicband"></param>
        /// <param name="aggchans"></param>
        /// <param name="vicchans"></param>
        /// <param name="bandwidth"></param>
        /// <param name="activeslot"></param>
        /// <param name="scell2band"></param>
        /// <param name="scell2chans"></param>
        public TestCase(string aggtech, string aggband,
                        string victech, string vicband,
                        string aggchans, string vicchans,
                        string bandwidth,string aggbandwidth,                        
                        string activeslot, string aggactiveslot,
                        string connectivity_id, string aggconnectivity_id, string polltype,
                        bool selfdesense = false,
                        String scell2band = "", String scell2chans = "",
                        string aggtech2 = "", string aggband2 = "",
                        string aggchans2 = "", string bandwidth2 = "", string activeslot2 = "",
                        string connectivity_id2 = "", string polltype2 = "",
                        string aggtech3 = "", string aggband3 = "",
                        string aggchans3 = "", string bandwidth3 = "", string activeslot3 = "",
                        string connectivity_id3 = "", string polltype3 = ""
            )
        
        {
            // New rows from this constructor start unchecked and visible.
            this.isChecked = false;
            this.isVisible = true;

            this.EnableTxSelfTest = 0;
            this.AggTech = aggtech;
            this.VicTech = victech;
            // The raw band and bandwidth arguments go into the ID properties first; the display
            // properties are cut from them further down.
            this.AggBandID = aggband;
            this.VicBandID = vicband;
            this.BandwidthID = bandwidth;
            this.AggBandwidthID = aggbandwidth;
            
            // Assigned before the cutting region because the checks there test SCELLnBandID.
            // SCELL3 through SCELL5 take the same scell2 arguments as SCELL2, so all four start
            // identical. The arguments default to "", so Contains has a string to test.
            this.SCELL2BandID = scell2band;
            this.SCELL2Band = scell2band;
            this.SCELL2Chans = scell2chans;
            this.SCELL3BandID = scell2band;
            this.SCELL3Band = scell2band;
            this.SCELL3Chans = scell2chans;
            this.SCELL4BandID = scell2band;
            this.SCELL4Band = scell2band;
            this.SCELL4Chans = scell2chans;
            this.SCELL5BandID = scell2band;
            this.SCELL5Band = scell2band;
            this.SCELL5Chans = scell2chans;

            #region Removing text up to the first space
            // Removes characters from the front until a space leads, then removes that space. For
            // example "ab cd ef" becomes " cd ef" after two passes, then "cd ef". Without a space
            // AggBand is never assigned here, so it stays null until RemoveNulls makes it empty.
            if (AggBandID.Contains(' '))
            {
                this.AggBand = aggband;
                while (!this.AggBand[0].Equals(' '))
                    this.AggBand = this.AggBand.Remove(0, 1);
                this.AggBand = AggBand.Remove(0, 1);
            }
            // Same cutting as AggBand. When the victim band text has no space, VicBand stays null
            // here and becomes empty in RemoveNulls.
            if (VicBandID.Contains(' '))
            {
                this.VicBand = vicband;
                while (!this.VicBand[0].Equals(' '))
                    this.VicBand = this.VicBand.Remove(0, 1);
                this.VicBand = VicBand.Remove(0, 1);
            }
            this.Bandwidth= bandwidth;
            // Bandwidth already holds the full text, so with no space or with "" it keeps that
            // value unchanged. For example "x 20" becomes "20".
            if (!this.Bandwidth.Equals("")&&Bandwidth.Contains(' '))
            {
                while (!this.Bandwidth[0].Equals(' '))
                    this.Bandwidth = this.Bandwidth.Remove(0, 1);
                this.Bandwidth = Bandwidth.Remove(0, 1);
            }
            // Same rule for the aggressor bandwidth: "p q" becomes "q", and text without a space
            // is kept as given.
            this.AggBandwidth = aggbandwidth;
            if (!this.AggBandwidth.Equals("") && this.AggBandwidth.Contains(' '))
            {
                while (!this.AggBandwidth[0].Equals(' '))
                    this.AggBandwidth = this.AggBandwidth.Remove(0, 1);
                this.AggBandwidth = AggBandwidth.Remove(0, 1);
            }
            //SCELL
            if (SCELL2BandID.Contains(' '))
            {
                // Restarts from the raw scell2band text before cutting. When there is no space,
                // the copy made before the region stands, so SCELL2Band keeps the full text rather
                // than becoming empty.
                this.SCELL2Band = scell2band;
                while (!this.SCELL2Band[0].Equals(' '))
                    this.SCELL2Band = this.SCELL2Band.Remove(0, 1);
                this.SCELL2Band = this.SCELL2Band.Remove(0, 1);
            }
            if (SCELL3BandID.Contains(' '))
            {
                // SCELL3 through SCELL5 cut the same scell2band text, so after this region all
                // four band values are equal to SCELL2Band.
                this.SCELL3Band = scell2band;
                while (!this.SCELL3Band[0].Equals(' '))
                    this.SCELL3Band = this.SCELL3Band.Remove(0, 1);
                this.SCELL3Band = this.SCELL3Band.Remove(0, 1);
            }
            if (SCELL4BandID.Contains(' '))
            {
                this.SCELL4Band = scell2band;
                while (!this.SCELL4Band[0].Equals(' '))
                    this.SCELL4Band = this.SCELL4Band.Remove(0, 1);
                this.SCELL4Band = this.SCELL4Band.Remove(0, 1);
            }
            if (SCELL5BandID.Contains(' '))
            {
                this.SCELL5Band = scell2band;
                while (!this.SCELL5Band[0].Equals(' '))
                    this.SCELL5Band = this.SCELL5Band.Remove(0, 1);
                this.SCELL5Band = this.SCELL5Band.Remove(0, 1);
            }
            #endregion

            // Channels, slots, connectivity IDs and poll type are stored unchanged; no cutting
            // applies to them.
            this.AggChans = aggchans;
            this.VicChans = vicchans;
            this.ActiveSlot = activeslot;
            this.AggActiveSlot = aggactiveslot;
            this.ID = connectivity_id;
            this.AggID = aggconnectivity_id;
            this.PollType = polltype;

            this.AggTech2 = aggtech2;
            this.AggBandID2 = aggband2;
            this.BandwidthID2 = bandwidth2;
            // Aggressor 2 arguments default to "", which has no space, so AggBand2 is left null
            // here and RemoveNulls turns it into an empty string.
            if (AggBandID2.Contains(' '))
            {
                this.AggBand2 = aggband2;
                while (!this.AggBand2[0].Equals(' '))
                    this.AggBand2 = this.AggBand2.Remove(0, 1);
                this.AggBand2 = AggBand2.Remove(0, 1);
            }

            this.Bandwidth2 = bandwidth2;
            // Kept as given when empty or when it has no space; otherwise trimmed to the text
            // after the first space.
            if (!this.Bandwidth2.Equals("") && Bandwidth2.Contains(' '))
            {
                while (!this.Bandwidth2[0].Equals(' '))
                    this.Bandwidth2 = this.Bandwidth2.Remove(0, 1);
                this.Bandwidth2 = Bandwidth2.Remove(0, 1);
            }

            this.AggChans2 = aggchans2;
            this.ActiveSlot2 = activeslot2;
            this.ID2 = connectivity_id2;
            this.PollType2 = polltype2;
            //
           //---- Aggressor 3
            //
            this.AggTech3 = aggtech3;
            // Aggressor 3 repeats the aggressor 2 steps on its own arguments.
            this.AggBandID3 = aggband3;
            this.BandwidthID3 = bandwidth3;
            if (AggBandID3.Contains(' '))
            {
                this.AggBand3 = aggband3;
                while (!this.AggBand3[0].Equals(' '))
                    this.AggBand3 = this.AggBand3.Remove(0, 1);
                this.AggBand3 = AggBand3.Remove(0, 1);
            }

            this.Bandwidth3 = bandwidth3;
            if (!this.Bandwidth3.Equals("") && Bandwidth3.Contains(' '))
            {
                while (!this.Bandwidth3[0].Equals(' '))
                    this.Bandwidth3 = this.Bandwidth3.Remove(0, 1);
                this.Bandwidth3 = Bandwidth3.Remove(0, 1);
            }

            this.AggChans3 = aggchans3;
            this.ActiveSlot3 = activeslot3;
            this.ID3 = connectivity_id3;
            this.PollType3 = polltype3;


            //
            this.SelfDesense = selfdesense;
            #region extra
            //default values
            SubId_Victim = "0";
            // SubId_Victim and SubId_Agg get "0" as defaults instead of null.
            SubId_Agg = "0";
            #endregion
            this.Permute_channel = true;

            // Runs last because the cutting branches above can leave display fields null. Running
            // it earlier would let those nulls reach comparisons and bindings.
            RemoveNulls();
        }

        /// <summary>
        /// Clone dopy constructor
        /// </summary>
        /// <returns></returns>
        public TestCase Clone()
        {
            //Local Variables
            //Objects
            TestCase objTestCase;
            // Passes the raw ID properties rather than the cut display values, so the copy derives
            // AggBand, VicBand, Bandwidth and the others again. A display value set directly on
            // the source is lost. Only SCELL2BandID and SCELL2Chans are passed, so the clone's
            // SCELL3 to SCELL5 copy SCELL2 whatever the source held.
            objTestCase = new TestCase(this.AggTech, this.AggBandID, this.VicTech, this.VicBandID, this.AggChans,
                this.VicChans, this.BandwidthID, this.AggBandwidthID, this.ActiveSlot, this.AggActiveSlot, this.ID,
                this.AggID, this.PollType, this.SelfDesense, this.SCELL2BandID, this.SCELL2Chans,
                this.AggTech2, this.AggBandID2, this.AggChans2, this.BandwidthID2, this.ActiveSlot2, this.ID2, this.PollType2,
                this.AggTech3, this.AggBandID3, this.AggChans3, this.BandwidthID3, this.ActiveSlot3, this.ID3, this.PollType3);
            
            //
            //!>This region test case clone with new attributes.
            //
            objTestCase.NumRBs = this.NumRBs;
            // Only the properties listed here are copied after construction. All others take the
            // constructor defaults: IsChecked false, IsVisible true, Duplicate false, script
            // fields empty, flags and beam IDs false or 0, and TxPower null.
            objTestCase.StartRBs = this.StartRBs;
            objTestCase.Voltage = this.Voltage;

            objTestCase.JammerScan = this.JammerScan;
            objTestCase.VictimTx = this.VictimTx;
            objTestCase.ULCACarriers = this.ULCACarriers;

            objTestCase.NumRBs1 = this.NumRBs1;
            objTestCase.StartRBs1 = this.StartRBs1;
            objTestCase.NumRBs2 = this.NumRBs2;
            objTestCase.StartRBs2 = this.StartRBs2;
            objTestCase.NumRBs3 = this.NumRBs3;
            objTestCase.StartRBs3 = this.StartRBs3;
            objTestCase.DevicePowerType = this.DevicePowerType;
            objTestCase.TargetDeviceType = this.TargetDeviceType;
            objTestCase.MeasAveragingType = this.MeasAveragingType;
            objTestCase.RefScanOnly = this.RefScanOnly;
            objTestCase.FTMAPIType = this.FTMAPIType;


            return objTestCase;
        }
        /// <summary>
        /// ToString override
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Joins six values with tabs. String concatenation treats a null value as empty, so a
            // row built with the parameterless constructor still prints its tabs.
            return AggTech + "\t" + AggBand + "\t" + AggChans + "\t" + Voltage + "\t" + ScriptName + "\t" + ScriptFullPath;
        }
        /// <summary>
        /// Compares the parameters that were used in the Filters
        /// </summary>
        /// <param name="tempCase">Compared with this one</param>
        /// <returns>If 1 of the parameters aren't equal returrns false</returns>
        public bool AttributesEqual(TestCase tempCase)
        {
            // Uses ordinal, case-sensitive string equality on five fields only: aggressor tech,
            // band and channels, bandwidth and victim tech. Rows that differ in voltage, script or
            // slot still count as equal here.
            if (this.AggTech == tempCase.AggTech &&
                this.AggBand == tempCase.AggBand &&
                this.AggChans == tempCase.AggChans &&
                this.Bandwidth == tempCase.Bandwidth &&
                this.VicTech == tempCase.VicTech)
                return true;
            else
                return false;
        }
        /// <summary>
        /// Compares this ( user input values ) with the instance that was read in from  the TestPlan and
        /// returns false if one of the parameters isn't equal
        /// </summary>
        /// <param name="tempCase">Std. TestPlan instance</param>
        /// <returns></returns>
        public bool Comparable(TestCase tempCase)
        {
            // Compares ten fields and records a labelled mismatch for each. VicTech is labelled
            // "Carrier", VicBand "Description" and ActiveSlot "Station". The result depends only
            // on whether any entry was added.
            List<string> results = new List<string>();
            if (this.AggTech != tempCase.AggTech)
                results.Add("Tech: " + this.AggTech + "--" + tempCase.AggTech);
            if (this.AggBand != tempCase.AggBand)
                results.Add("Band: " + this.AggBand + "---" + tempCase.AggBand);
            if (this.AggChans != tempCase.AggChans)
                results.Add("Chan: " + this.AggChans + "---" + tempCase.AggChans);
            if (this.Bandwidth != tempCase.Bandwidth)
                results.Add("Bandwidth: " + this.Bandwidth + "---" + tempCase.Bandwidth);
            if (this.VicTech != tempCase.VicTech)
                results.Add("Carrier: " + this.VicTech + "---" + tempCase.VicTech);
            if (this.Voltage != tempCase.Voltage)
                results.Add("Voltage: " + this.Voltage + "---" + tempCase.Voltage);
            if (this.ScriptFullPath != tempCase.ScriptFullPath)
                results.Add("FullPath: " + this.ScriptFullPath + "---" + tempCase.ScriptFullPath);
            if (this.ScriptName != tempCase.ScriptName)
                results.Add("ScriptName: " + this.ScriptName + "---" + tempCase.ScriptName);
            if (this.VicBand != tempCase.VicBand)
                results.Add("Description: " + this.VicBand + "---" + tempCase.VicBand);
            if (this.ActiveSlot != tempCase.ActiveSlot)
                results.Add("Station: " + this.ActiveSlot + "---" + tempCase.ActiveSlot);
            // True only when all ten comparisons matched; for example, rows that differ only in
            // Voltage return false.
            if (results.Count == 0)
                return true;
            else
                return false;
        }
        /// <summary>
        /// Removes null instance vars and changes it to an empty string
        /// </summary>
        private void RemoveNulls()
        {
            // Covers the display, slot, ID, poll type and script fields of the primary and both
            // extra aggressors. ID-style properties such as AggBandID, BandwidthID and the SCELL
            // values are not touched.
            if (AggTech == null)
                AggTech = string.Empty;
            if (AggBand == null)
                AggBand = string.Empty;
            if (AggChans == null)
                AggChans = string.Empty;
            if (Bandwidth == null)
                Bandwidth = string.Empty;
            if (AggBandwidth == null)
                AggBandwidth = string.Empty;
            if (VicTech == null)
                VicTech = string.Empty;
            // The constructor never sets Voltage, RxAGCLimit, RxDeltaLimit or the script fields,
            // so in a newly constructed row these always end up empty rather than null.
            if (Voltage == null)
                Voltage = string.Empty;
            if (RxAGCLimit == null)
                RxAGCLimit = string.Empty;
            if (RxDeltaLimit == null)
                RxDeltaLimit = string.Empty;
            if (ScriptFullPath == null)
                ScriptFullPath = string.Empty;
            if (ScriptName == null)
                ScriptName = string.Empty;
            if (VicBand == null)
                VicBand = string.Empty;
            if (ActiveSlot == null)
                ActiveSlot = string.Empty;
            if (AggActiveSlot == null)
                AggActiveSlot = string.Empty;
            if (ID == null)
                ID = string.Empty;
            if (AggID == null)
                AggID = string.Empty;
            if (PollType == null)
                PollType = string.Empty;

            // The aggressor 2 and 3 fields are normalized the same way, which matters because
            // their arguments are optional and their band fields are often never assigned.
            if (AggTech2 == null)
                AggTech2 = string.Empty;
            if (AggBand2 == null)
                AggBand2 = string.Empty;
            if (AggChans2 == null)
                AggChans2 = string.Empty;
            if (Bandwidth2 == null)
                Bandwidth2 = string.Empty;
            if (ActiveSlot2 == null)
                ActiveSlot2 = string.Empty;
            if (ID2 == null)
                ID2 = string.Empty;
            if (PollType2 == null)
                PollType2 = string.Empty;
            //aggressor 3
            if (AggTech3 == null)
                AggTech3 = string.Empty;
            if (AggBand3 == null)
                AggBand3 = string.Empty;
            if (AggChans3 == null)
                AggChans3 = string.Empty;
            if (Bandwidth3 == null)
                Bandwidth3 = string.Empty;
            if (ActiveSlot3 == null)
                ActiveSlot3 = string.Empty;
            if (ID3 == null)
                ID3 = string.Empty;
            if (PollType3 == null)
                PollType3 = string.Empty;


        }

        //
        //Event Handling for custom properties
        //
        #region
        event PropertyChangedEventHandler propertyChangedHandler;
        /// <summary>
        /// Adds a handler without a lock. It reads the current delegate, builds a combined one, and
        /// swaps it in only if the field still holds what was read; otherwise it retries with the
        /// newer value. Delegates are immutable, so concurrent adds do not lose each other's
        /// handlers.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                PropertyChangedEventHandler handler = this.propertyChangedHandler;
                PropertyChangedEventHandler handler2;
                do
                {
                    handler2 = handler;
                    PropertyChangedEventHandler value2 = (PropertyChangedEventHandler)Delegate.Combine(handler2, value);
                    handler = System.Threading.Interlocked.CompareExchange<PropertyChangedEventHandler>(ref this.propertyChangedHandler, value2, handler2);
                }
                while (handler != handler2);
            }
            // Uses the same compare-and-retry loop with Delegate.Remove, which removes the last
            // matching entry. Removing a handler that was never added leaves the list as it was.
            remove
            {
                PropertyChangedEventHandler handler = this.propertyChangedHandler;
                PropertyChangedEventHandler handler2;
                do
                {
                    handler2 = handler;
                    PropertyChangedEventHandler value2 = (PropertyChangedEventHandler)Delegate.Remove(handler2, value);
                    handler = System.Threading.Interlocked.CompareExchange<PropertyChangedEventHandler>(ref this.propertyChangedHandler, value2, handler2);
                }
                while (handler != handler2);
            }
        }
        /// <summary>
        ///  Used to Invoke the data Binding for each field
        /// </summary>
        /// <param name="propertyName"></param>
        public void OnPropertyChanged(string propertyName)
        {
            // invoking propertychange for the binding for propertyName
            if (null != propertyChangedHandler)
            {
                // Passes this row as the sender and the given property name, so a listener can
                // tell which property of which row changed.
                propertyChangedHandler(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion

        
    }

}
