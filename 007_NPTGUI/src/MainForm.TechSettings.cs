/*
 * Loads technology definitions from XML into the main form, turns the chosen mode and band into
 * the band, bandwidth, chip, chain and channel-range controls, and builds channel-list strings,
 * log file paths and raw RSSI CSV files from those settings. Choosing a mode fills the band list
 * and selects its first entry, which runs the band handler. The band handler stores the band's
 * leading token in SelectedRFModeEnumValue, which getChannelListString later passes to
 * GetULChannelWrapper. Band, chip id and bandwidth entries use a "token, then name words" layout
 * that several methods split the same way, comparing the joined name with the combo text.
 * InitializeFilePath must set filePath before LogRawDataToCSV writes its "_raw.csv" file. On
 * closing, the form flags the worker thread to stop, waits a bounded time for it and shuts down.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using System.Resources;
using System.Threading;
using System.Text;
using System.Runtime.ExceptionServices;
using System.Windows.Forms.DataVisualization.Charting;

namespace NPTGUI
{
    /// <summary>
    /// Description of MainForm.
    /// </summary>
    public partial class MainForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Writes one CSV row per result and receiver chain from ResList to filePath + "_raw.csv",
        /// with one header row taken from the first row written. The columns depend on the
        /// controls' state when this runs, not when the data was captured. Rows are collected first
        /// and written in a single call, so an exception part way through leaves no file. Nothing
        /// is written when no row was produced, and a blank filePath shows an error instead.
        /// </summary>
        private void LogRawDataToCSV()
        {
            // An empty folder box falls back to the default folder, and that folder is written
            // back into the box. InitializeFilePath uses the same fallback.
            if (tbLogFileFolder.Text == "")
            {
                tbLogFileFolder.Text = "C:\\Temp\\NPT5";                
            }

            //check if there is any wrong directory
            if (!Directory.Exists(tbLogFileFolder.Text))
            {
                DirectoryInfo newdir = Directory.CreateDirectory(tbLogFileFolder.Text);
                if (newdir == null)
                {
                    ShowMessageBoxWrapper("Directory creation failed. Check Log File folder name and permissions", "");
                    return;
                }
            }

            StringBuilder writeContent = new StringBuilder();
            string modeString = cbMode.SelectedItem.ToString();
            string bandString = cbBand.SelectedItem.ToString();
            string itemRow1 = "";
            // Stays true until the first row is written. The header in itemRow1 goes out only with
            // that first row, so every later row must have the same column layout to line up under
            // it.
            bool writeItemOnce = true;
            string data_rawdata = "";
            
            foreach (Result r in ResList) 
            {
                // chainIndex is the highest receiver index to log for this result. It is 0 for a
                // single chain and 1 when diversity is on or WLAN uses chain mask 3. It becomes 3
                // when cb_LTEC2C3 is checked in an LTE or SUB6 mode, which overrides the earlier
                // choice.
                var chainIndex = 0;
                if (cbDiversity.Checked || (cbMode.SelectedItem.ToString().Contains("WLAN") && (WLANrxChainMask == 3)))
                {
                    chainIndex = 1;
                }
                if (cb_LTEC2C3.Checked && (cbMode.SelectedItem.ToString().Contains("LTE") || cbMode.SelectedItem.ToString().Contains("SUB6")))
                {   
                    chainIndex = 3;
                }

                // The upper bound is inclusive. With chainIndex 3, each result produces four rows,
                // for rxid 0, 1, 2 and 3, or three when chain 1 was not captured (no diversity).
                for (var rxid = 0; rxid <= chainIndex; rxid++) 
                {
                    // Only chain 1 is tested for emptiness. Chains 0, 2 and 3 go straight to
                    // Average and Max below, and these throw InvalidOperationException on an empty
                    // list.
                    if (rxid == 1 && r.rawrssiC1list.Count == 0)
                        continue;

                    // The header is rebuilt for every row, next to data_rawdata, so both always
                    // get the same optional columns, even though only the first header is written.
                    itemRow1 = string.Format("{0},{1},{2},{3},{4}", "Time", "Mode", "Band", "Channel", "Freq" );
                    data_rawdata = string.Format("{0},{1},{2},{3},{4}",
                        r.DateTimeStamp,
                        modeString,
                        bandString,
                        r.channelC0.ToString(),
                        r.freqC0.ToString());

                    // Each optional column adds a header name and a value together, in the same
                    // order, so header and data stay aligned. Values are copied from the controls
                    // as text.
                    if (cbBW.Enabled)
                    {
                        string strBW = Convert.ToString(cbBW.SelectedItem);

                        itemRow1 += ",Bandwidth";
                        data_rawdata += "," + strBW;
                    }

                    if (cbChain.Enabled)
                    {
                        string strVictimChain = cbChain.SelectedItem.ToString();

                        itemRow1 += ",Chain";
                        data_rawdata += "," + strVictimChain;
                    }
                    //Adding StartRB and NumRB for LTE
                    if ((modeString.Contains("LTE") || modeString.Contains("SUB6")) && chkBoxEnableTx.Checked)
                    {
                        itemRow1 += ",StartRB";
                        data_rawdata += "," + tbStartRB.Text;

                        itemRow1 += ",NumRB";
                        data_rawdata += "," + tbNumRB.Text;
                    }

                    if (chkboxCalScan.Checked) 
                    {
                        itemRow1 += ",CAL_TONE_PWR";
                        data_rawdata += "," +  tbCalPower.Text;

                        itemRow1 += ",CAL_TONE_OFFSET";
                        data_rawdata += "," + tbCalOffset.Text;                        
                    }

                    if (chkBoxEnableTx.Checked)
                    {
                        itemRow1 += ",TARGET_TX_PWR";
                        data_rawdata += "," + tbPower.Text;
                    }                    

                    //Adding RxId
                    if (modeString.Contains("WLAN"))
                    {
                        // In WLAN single-chain mode, the RxId is the checked chain box, and chain
                        // 0 wins over chain 1. If neither box is checked, the row has no RxId
                        // column at all. With two WLAN chains the loop index is used, as in every
                        // other mode.
                        if (chainIndex == 0) 
                        {
                            if (chkBxWLANCh0.Checked)
                            {
                                itemRow1 += ",RxId";
                                data_rawdata += "," + "0";
                            }
                            else if (chkBxWLANCh1.Checked)
                            {
                                itemRow1 += ",RxId";
                                data_rawdata += "," + "1";
                            }
                        }
                        else 
                        {
                            itemRow1 += ",RxId";
                            data_rawdata += "," + rxid.ToString();
                        }
                    }
                    else
                    {
                        itemRow1 += ",RxId";
                        data_rawdata += "," + rxid.ToString();
                    }
                    
                    // Adds one RXnnnn column per chain 0 sample, numbered from zero with four
                    // digits (RX0000, RX0001, ...). The same count indexes every chain's list
                    // below. A chain with fewer samples than chain 0 therefore throws
                    // ArgumentOutOfRangeException.
                    for (int i = 0; i < r.rawrssiC0list.Count; i++)
                    {                         
                        itemRow1 += ",RX" + i.ToString("D4");     
                    }

                    // Three summary columns follow the samples: the mean, the 95th percentile from
                    // Calculate95thPercentile, and the maximum.
                    itemRow1 += ",RxAGC_Mean";
                    itemRow1 += ",RxAGC_95thPercentile";
                    itemRow1 += ",RxAGC_Max";

                    // Each sample is rounded to two decimals, but the mean and maximum are written
                    // unrounded. For example, a sample of -97.456 is written as -97.46, while the
                    // mean of -97.456 and -97.1 is written as -97.278.
                    if (rxid == 0)
                    {
                        for (int j = 0; j < r.rawrssiC0list.Count; j++)
                        {
                            data_rawdata = data_rawdata + "," + System.Math.Round(r.rawrssiC0list[j], 2).ToString();
                        }

                        data_rawdata += "," + r.rawrssiC0list.Average();
                        data_rawdata += "," + Calculate95thPercentile(r.rawrssiC0list);
                        data_rawdata += "," + r.rawrssiC0list.Max();
                    }                    
                    else if (rxid == 1)
                    {
                        for (int j = 0; j < r.rawrssiC0list.Count; j++)
                        {
                            data_rawdata = data_rawdata + "," + System.Math.Round(r.rawrssiC1list[j], 2).ToString();
                        }

                        data_rawdata += "," + r.rawrssiC1list.Average();
                        data_rawdata += "," + Calculate95thPercentile(r.rawrssiC1list);
                        data_rawdata += "," + r.rawrssiC1list.Max();
                    }
                    else if (rxid == 2)
                    {
                        for (int j = 0; j < r.rawrssiC0list.Count; j++)
                        {
                            data_rawdata = data_rawdata + "," + System.Math.Round(r.rawrssiC2list[j], 2).ToString();
                        }

                        data_rawdata += "," + r.rawrssiC2list.Average();
                        data_rawdata += "," + Calculate95thPercentile(r.rawrssiC2list);
                        data_rawdata += "," + r.rawrssiC2list.Max();
                    }
                    else if (rxid == 3)
                    {
                        for (int j = 0; j < r.rawrssiC0list.Count; j++)
                        {
                            data_rawdata = data_rawdata + "," + System.Math.Round(r.rawrssiC3list[j], 2).ToString();
                        }

                        data_rawdata += "," + r.rawrssiC3list.Average();
                        data_rawdata += "," + Calculate95thPercentile(r.rawrssiC3list);
                        data_rawdata += "," + r.rawrssiC3list.Max();
                    }

                    if (writeItemOnce)
                    {
                        writeContent.AppendLine(itemRow1);
                        writeContent.AppendLine(data_rawdata);
                        writeItemOnce = false;
                        rxid = 0;
                    }
                    else
                    {
                        writeContent.AppendLine(data_rawdata);
                    }                 
                }                
            }

            // filePath comes from InitializeFilePath, which must already have run for this test.
            // The raw file is that path plus "_raw.csv", giving
            // folder\ID_bandname_yyMMddHHmmss_raw.csv.
            if (filePath != "")
            {
                if (writeContent.ToString() != "")
                {
                    File.WriteAllText(filePath + "_raw.csv", writeContent.ToString());
                }
            }
            else
            {                
                ShowMessageBoxWrapper("Error generating raw log file name", "");
            }
        }

        /// <summary>
        /// If a worker thread exists, this may return the modem to online mode, then raises
        /// abortFlag and polls the thread before calling Shutdown. Without a worker thread there is
        /// no pause and no abort flag, and Shutdown runs only when IsInitialized is set.
        /// </summary>
        void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (workerThread != null)
            {
                //if we've already initialized then we beter shut down the modem.
                if (IsInitialized && cbOnlineModeOnExit.Checked)
                {
                    SetOnlineMode();

                    // Leaves 100 ms after the online-mode request before the worker is told to
                    // stop.
                    Thread.Sleep(100);
                }

                abortFlag = true;

                // wait for worker thread to end
                int timeWaited = 0;
                // The limit is tested before each sleep, so the loop sleeps 21 times, about 10.5
                // s, before giving up. Shutdown then runs whether or not the thread has ended.
                // Because ThreadState is compared for equality, the loop also ends early on any
                // other state, such as WaitSleepJoin while the worker sleeps.
                while( workerThread.ThreadState == System.Threading.ThreadState.Running ) 
                {
                    if( timeWaited > 10000 )
                        break;

                    Thread.Sleep(500);
                    timeWaited += 500;
                }

                Shutdown();
            }
            else
            {
                if (IsInitialized)
                {
                    if (cbOnlineModeOnExit.Checked)
                    {
                        SetOnlineMode();
                    }

                    Shutdown();
                }
            }
        }

        /// <summary>
        /// Loads TechInformation from XML and adds to cbMode the alias of each entry whose first
        /// VisibleOnGUI value is "true". When the XML read yields null, it returns false and leaves
        /// the form unchanged.
        /// </summary>
        bool ReadConfigFile()
        {
            TechInformation = XMLHandler.ReadInXML();

            if(TechInformation == null)
            {
                return false;
            }

            // The beam id controls start hidden. They are shown when any entry has the alias
            // NR5GMMW, whether or not that entry is visible on the GUI. After that,
            // cbMode_SelectedIndexChanged only enables or disables them.
            numeric_BmId.Visible = false;
            label_BmId.Visible = false;

            foreach (TechInfo ti in TechInformation)
            {
                if (ti.VisibleOnGUI.Count > 0 && ti.VisibleOnGUI[0] == "true")
                {
                    cbMode.Items.Add(ti.Alias);
                }

                if (ti.Alias == "NR5GMMW")
                {
                    numeric_BmId.Visible = true;
                    label_BmId.Visible = true;
                }
            }

            // Selecting the first mode raises cbMode_SelectedIndexChanged, which fills the bands
            // and in turn runs the band handler. At least one visible entry is needed, because
            // setting index 0 on an empty list throws ArgumentOutOfRangeException.
            cbMode.SelectedIndex = 0;

            return true;
        }

        /// <summary>
        /// Rebuilds every control that depends on the mode. It clears the band, bandwidth, chip and
        /// chain lists and sets the group enables by mode family. It then fills lists and parameter
        /// fields from each TechInfo whose alias equals the mode. Selecting the first band, chip
        /// and chain at the end raises their handlers, so the band-dependent controls are filled
        /// last.
        /// </summary>
        void cbMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            string modeStr = cbMode.SelectedItem.ToString();

            cbBand.Items.Clear();
            cbBW.Items.Clear();
            cbTxBW.Items.Clear();
            cbChipID.Items.Clear();
            cbChain.Items.Clear();
            // Transmit is unchecked on every mode change. The Tx group below may enable the
            // controls again, but nothing in this method checks the box again.
            chkBoxEnableTx.Checked = false;

            if (modeStr.Contains("NR5GMMW"))
            {
                numeric_BmId.Enabled = true;
                label_BmId.Enabled = true;
            }
            else
            {
                numeric_BmId.Enabled = false;
                label_BmId.Enabled = false;
            }

            // Mode families are matched by substring in this order, and the first match wins; for
            // example, "WCDMA" and "TDSCDMA" already match "CDMA". The GNSS branch, and a mode
            // that matches no branch, leave cbDiversity and cbModemType as the previous mode set
            // them.
            if (modeStr.Contains("CDMA") || modeStr.Contains("WCDMA") || modeStr.Contains("TDSCDMA") || modeStr.Contains("LTE") || modeStr.Contains("GSM"))
            {
                cbDiversity.Enabled = true;
                cbDiversity.Checked = true;
                gbWWAN_ChainCtrl.Enabled = true;
                gbWLANCtrls.Enabled = false;
                cbModemType.Enabled = true;
                gbLimitTesting.Enabled = true;
                chkbxFTMDaemon.Enabled = false;
            }
            else if (modeStr.Contains("WLAN"))
            {
                cbDiversity.Checked = false;
                cbDiversity.Enabled = false;
                gbWWAN_ChainCtrl.Enabled = false;
                cbModemType.Enabled = false;
                gbWLANCtrls.Enabled = true;
                chkBxWLANCh0.Checked = true;
                chkBxWLANCh1.Checked = false;
                gbLimitTesting.Enabled = true;
                chkbxFTMDaemon.Enabled = true;

            }
            else if (modeStr.Contains("BT") || modeStr.Contains("FM"))
            {
                gbWLANCtrls.Enabled = false;
                cbDiversity.Checked = false;
                cbDiversity.Enabled = false; //Should not be required, just in case
                cbModemType.Enabled = false;
                gbWWAN_ChainCtrl.Enabled = false;
                gbLimitTesting.Enabled = true;
                chkbxFTMDaemon.Enabled = true;
                                
            }
            else if (modeStr.Contains("GPS") || modeStr.Contains("GLO") || modeStr.Contains("BDS") || modeStr.Contains("GAL"))
            {
                gbWWAN_ChainCtrl.Enabled = false;
                gbWLANCtrls.Enabled = false;
                gbLimitTesting.Enabled = false;
                chkbxFTMDaemon.Enabled = false;
            }
            else if (modeStr.Contains("NR5GMMW"))
            {
                cbDiversity.Enabled = true;
                cbDiversity.Checked = false;
                gbWWAN_ChainCtrl.Enabled = true;
                gbWLANCtrls.Enabled = false;
                cbModemType.Enabled = true;
                gbLimitTesting.Enabled = true;
                chkbxFTMDaemon.Enabled = false;
            }
            else if (modeStr.Contains("NR5GSUB6"))
            {
                cbDiversity.Enabled = true;
                cbDiversity.Checked = true;
                gbWWAN_ChainCtrl.Enabled = true;
                gbWLANCtrls.Enabled = false;
                cbModemType.Enabled = true;
                gbLimitTesting.Enabled = true;
                chkbxFTMDaemon.Enabled = false;
            }

            // Every entry with this alias is applied in turn. A duplicate alias adds its bands too
            // and overrides the earlier entry's enables and fields.
            foreach (TechInfo ti in TechInformation)
            {
                if (ti.Alias == modeStr)
                {
                    // TX and Power controls
                    if (ti.TxSupportedOnGUI.Count > 0 && ti.TxSupportedOnGUI[0] == "true")
                    {
                        GroupBoxTransmitter.Enabled = true;
                    }
                    else
                    {
                        GroupBoxTransmitter.Enabled = false;
                        chkBoxEnableTx.Checked = false;
                    }

                    // The first MaxPower value becomes the default target power. Without one, the
                    // power box is blanked and Tx stays off.
                    if (ti.MaxPower.Count > 0)
                    {
                        tbPower.Text = ti.MaxPower[0];
                    }
                    else
                    {
                        tbPower.Text = "";
                        chkBoxEnableTx.Checked = false;
                    }


                    //Band and channel controls
                    foreach (BandToChans btc in ti.BandAndChannels)
                    {
                        // A band string is a leading token followed by name words, which are
                        // joined without spaces for display. For example, "12 LTE B3" is listed as
                        // "LTEB3", and the band handler later takes "12" from the same string. A
                        // double space gives an empty token that adds nothing to the name.
                        string[] defineString = btc.Band.Split(' ');
                        string bandStr = "";
                        for (int i = 1; i < defineString.Count(); i++)
                        {
                            bandStr += defineString[i];
                        }
                        cbBand.Items.Add(bandStr);
                    }

                    // Chip ids are split the same way, keeping only the name words, and are listed
                    // in configuration order. The PHY id and measurement mode controls follow the
                    // chip list's enable state.
                    if (ti.ConnectivityIDs.Count > 0)
                    {
                        cbChipID.Enabled = true;
                        cbWLANPhyId.Enabled = lbPhyId.Enabled = cbMeasMode.Enabled = true;
                        foreach (string cids in ti.ConnectivityIDs)
                        {
                            string[] defineString = cids.Split(' ');
                            string cidStr = "";
                            for (int i = 1; i < defineString.Count(); i++)
                            {
                                cidStr += defineString[i];
                            }
                            //Do not reverse the connectivity id indices
                            cbChipID.Items.Add(cidStr);
                        }
                    }
                    else
                    {
                        cbChipID.Items.Clear();
                        cbChipID.Enabled = false;
                        cbWLANPhyId.Enabled = false;
                        lbPhyId.Enabled = false;
                        cbMeasMode.Enabled = false;
                    }




                    //Params when Victim
                    tbCalOffset.Text = "200";
                    // Cal offset, cal power and the measurement count are reset to defaults on
                    // each mode change, and the parameters below may override them. No other field
                    // set in the loop is reset. Those fields keep the previous mode's values when
                    // the new mode's list lacks that name.
                    tbCalPower.Text = "-85";
                    NoOfMeasurements = "20"; //initialize
                    if (ti.ParamsWhenVictim.Count > 0)
                    {
                        // Parameters are matched by exact name, one field per name. Unknown names
                        // are ignored, and a repeated name keeps its last value. The two signal
                        // generator values also fill the cal tone boxes, so they appear in the raw
                        // CSV's CAL_TONE columns when cal scan is checked.
                        foreach (Parameter p in ti.ParamsWhenVictim)
                        {
                            if (p.Name == "Victim ADB pre Ref Command Sequence")
                                victim_preRef = p.Value;

                            if (p.Name == "Victim ADB FTM Daemon Check Command Sequence")
                                victim_daemonCheck = p.Value;

                            if (p.Name == "eepFName")
                                eepFName = p.Value;

                            if (p.Name == "Number of Measurements")
                                NoOfMeasurements = p.Value;

                            if (p.Name == "Constellation Type")
                                GNSSConstellationType = p.Value;

                            if (p.Name == "Collect Mode")
                                GNSSCollectMode = p.Value;

                            if (p.Name == "Test Equipment Automation type")
                                GNSSTestEquipmentAutomationType = p.Value;

                            if (p.Name == "GLO hardware channel to be used")
                                GLOHWChannel = p.Value;

                            if (p.Name == "Signal Generator Offset")
                            {
                                GNSSSigGenOffset = p.Value;
                                tbCalOffset.Text = p.Value;
                            }

                            if (p.Name == "Signal Generator Level")
                            {
                                GNSSSigGenLevel = p.Value;
                                tbCalPower.Text = p.Value;
                            }

                            if (p.Name == "kilo samples")
                                GNSSkiloSamples = p.Value;

                            if (p.Name == "Number of Incoherent Integrations")
                                GNSSIntegrations = p.Value;

                            if (p.Name == "Auto-switch GNSS Ext LNA mode")
                                GNSSAutoSwitchExtLNA = p.Value;

                            if (p.Name == "Disable Auto OTFSA?")
                                GNSSOTFSADisabled = p.Value;

                            if (p.Name == "Generate FFT bin files")
                                GNSSGenerateFFTBinFiles = p.Value;

                            //WLAN RxGainIndex & Rx xLNA State
                            if (p.Name == "WCN3990 2G Rx Gain Index")
                                WLAN2GRxGainIndex = p.Value;

                            if (p.Name == "WCN3990 5G Rx Gain Index")
                                WLAN5GRxGainIndex =p.Value;

                            if (p.Name == "Victim1 2G xLNA State")
                                WLAN2GxLNAState =p.Value;

                            if (p.Name == "Victim1 5G xLNA State")
                                WLAN5GxLNAState = p.Value;

                            if (p.Name == "FTM TX Measure")
                                FTMTxMeasure = p.Value;

                            //ADC bits control   
                            if (p.Name == "ADC clip voltage")
                                ADCClipVoltage = p.Value;

                            if (p.Name == "Number of ADC bits")
                                adcbits = p.Value;

                            //RF Gain
                            if (p.Name == "RF Gain")
                                rfgain = p.Value;                           
                        }
                    }
                    // Shows the default of 20 unless a "Number of Measurements" parameter replaced
                    // it.
                    tbNoOfAverages.Text = NoOfMeasurements;

                    //Chain control
                    if (ti.SupportedVictimChainsOnGUI.Count > 0)
                    {
                        cbChain.Enabled = true;
                        lbChainSub.Enabled = true;
                        foreach (string chainName in ti.SupportedVictimChainsOnGUI)
                        {
                            // Chain names that do not parse as integers, such as "abc", are
                            // skipped. The list holds ints, so the Chain column in the raw CSV is
                            // the number itself.
                            int temp;
                            if (int.TryParse(chainName, out temp))
                            {
                                cbChain.Items.Add(temp);
                            }
                        }
                    }
                    else
                    {
                        cbChain.Items.Clear();
                        cbChain.Enabled = false;
                        lbChainSub.Enabled = false;
                    }

                    //CW Tone conditional enabling
                    if (modeStr.Contains("GPS") || modeStr.Contains("GLO") || modeStr.Contains("BDS") || modeStr.Contains("GAL"))
                    {
                        // The TE control type choice is enabled only for GNSS modes (GPS, GLO,
                        // BDS, GAL).
                        cbTEControlType.Enabled = true;
                    }
                    else
                    {
                        cbTEControlType.Enabled = false;
                    }
                }
            }
            


            // Each list's first entry is selected only when the list has entries. Selecting the
            // first band raises cbBand_SelectedIndexChanged, which fills the channel ranges and
            // bandwidths for that band.
            if (cbBand.Items.Count > 0)
            {
                cbBand.SelectedIndex = 0;
            }

            if (cbChipID.Items.Count > 0)
            {
                cbChipID.SelectedIndex = 0;
            }

            if (cbChain.Items.Count > 0)
            {
                cbChain.SelectedIndex = 0;
            }

        }

        /// <summary>
        /// Rebuilds the channel-range and bandwidth controls for the selected band of the selected
        /// mode. It disables all five range rows and both bandwidth lists. For the matching
        /// TechInfo, it then stores the band's leading token and passes each SSS spec to setSSS
        /// with index 0, 1 and so on, in order. A mode and a band must both be selected, since both
        /// SelectedItem values are read without checks.
        /// </summary>
        void cbBand_SelectedIndexChanged(object sender, EventArgs e)
        {
            string modeStr = cbMode.SelectedItem.ToString();
            string bandStr = cbBand.SelectedItem.ToString();

            chkboxChList1.Enabled = false;
            chkboxChList2.Enabled = false;
            chkboxChList3.Enabled = false;
            chkboxChList4.Enabled = false;
            chkboxChList5.Enabled = false;

            ncStart1.Enabled = false;
            ncStart2.Enabled = false;
            ncStart3.Enabled = false;
            ncStart4.Enabled = false;
            ncStart5.Enabled = false;

            ncStop1.Enabled = false;
            ncStop2.Enabled = false;
            ncStop3.Enabled = false;
            ncStop4.Enabled = false;
            ncStop5.Enabled = false;

            tbStep1.Enabled = false;
            tbStep2.Enabled = false;
            tbStep3.Enabled = false;
            tbStep4.Enabled = false;
            tbStep5.Enabled = false;

            cbBW.Items.Clear();
            cbBW.Enabled = false;

            cbTxBW.Items.Clear();
            cbTxBW.Enabled = false;

            foreach (TechInfo ti in TechInformation)
            {
                if (ti.Alias == modeStr)
                {
                    //clearn all above controls
                    clearChannelControls();

                    int sssIdx = 0;

                    foreach (BandToChans btc in ti.BandAndChannels)
                    {
                        string[] defineString = btc.Band.Split(' ');
                        string currentBandName = "";
                        for (int i = 1; i < defineString.Count(); i++)
                        {
                            currentBandName += defineString[i];
                        }
                        if (bandStr == currentBandName)
                        {
                            // getChannelListString later passes SelectedRFModeEnumValue to
                            // GetULChannelWrapper. A non-numeric leading token leaves it at 0,
                            // because TryParse writes 0 on failure.
                            int.TryParse(defineString[0], out SelectedRFModeEnumValue);

                            // Chans is split on every comma, so "SSS(a,b,c)" arrives as three
                            // parts, "SSS(a", "b" and "c)", which are joined again before setSSS.
                            // Parts that do not start with SSS are skipped. Every SSS part must be
                            // followed by two more parts, or parts[i + 2] throws
                            // IndexOutOfRangeException.
                            string[] parts = btc.Chans.Split(',');
                            for (int i = 0; i < parts.Length; i++)
                            {
                                if (parts[i].StartsWith("SSS"))
                                {
                                    string sss = parts[i] + "," + parts[i + 1] + "," + parts[i + 2];
                                    setSSS(sss, sssIdx++);
                                }
                            }

                            // Only the first band with this display name is used.
                            break;
                        }
                    }
                }


                //populate bandwidth for selected band in a mode
                if (ti.Alias == modeStr)
                {
                    // Builds the bandwidth lists in a second pass over the bands. Each bandwidth
                    // shows its name words and is added to both the receive and transmit lists.
                    foreach (BandToChans btc in ti.BandAndChannels)
                    {
                        string currentBandName = "";
                        string curBwName = "";
                        string[] defineString = btc.Band.Split(' ');
                        for (int i = 1; i < defineString.Count(); i++)
                        {
                            currentBandName += defineString[i];
                        }


                        if (currentBandName == bandStr)
                        {
                            if (btc.Bandwidths.Count > 0)
                            {
                                cbBW.Enabled = true;
                                cbTxBW.Enabled = true;
                                foreach (string bw in btc.Bandwidths)
                                {
                                    //refinement of bandwidth string
                                    defineString = bw.Split(' ');                                   
                                    curBwName = "";
                                    for (int i = 1; i < defineString.Count(); i++)
                                    {
                                        curBwName += defineString[i];
                                    }

                                    cbBW.Items.Add(curBwName);
                                    cbTxBW.Items.Add(curBwName);

                                    // The default is applied again after each added item. NR5GMMW
                                    // sets the text "100MHz", NR5GSUB6 selects the first entry,
                                    // and every other mode sets the text "10MHz".
                                    if (modeStr.Contains("NR5GMMW"))
                                    {
                                        cbBW.Text = "100MHz";
                                        cbTxBW.Text = "100MHz";
                                    } else if (modeStr.Contains("NR5GSUB6"))
                                    {
                                        cbBW.SelectedIndex = 0;
                                        cbTxBW.SelectedIndex = 0;
                                    } else 
                                    {
                                        cbBW.Text = "10MHz";
                                        cbTxBW.Text = "10MHz";
                                    }
                                }
                            }
                            else
                            {
                                cbBW.Items.Clear();
                                cbBW.Enabled = false;

                                cbTxBW.Items.Clear();
                                cbTxBW.Enabled = false;
                            }                                                      
                        }
                    }
                }
            }

            // Disable sweep mode for WLAN
            if (modeStr.Contains("WLAN"))
            {
                // The step boxes end up disabled for WLAN even if something above enabled them.
                // The start and stop values are left as set.
                if (tbStep1.Enabled)
                {
                    tbStep1.Enabled = false;
                }
                if (tbStep2.Enabled)
                {
                    tbStep2.Enabled = false;
                }
                if (tbStep3.Enabled)
                {
                    tbStep3.Enabled = false;
                }
                if (tbStep4.Enabled)
                {
                    tbStep4.Enabled = false;
                }
                if (tbStep5.Enabled)
                {
                    tbStep5.Enabled = false;
                }
            }


            // Runs after setSSS and the bandwidth lists have been filled for this band.
            ValidateBandEdgeChannels();

            // The test is a substring check on the band name. GNSS bands force single-channel mode
            // and lock the box. Any other band clears the box, so a band change always drops an
            // earlier single-channel choice.
            if (bandStr.Contains("GPS") || bandStr.Contains("GLO") || bandStr.Contains("BDS") || bandStr.Contains("GAL"))
            {
                chkBoxSingleChMode.Checked = true;
                chkBoxSingleChMode.Enabled = false;
            }
            else
            {
                chkBoxSingleChMode.Checked = false;
                chkBoxSingleChMode.Enabled = true;
            }
                              
        }

        /// <summary>
        /// In single-channel mode, returns the converted single channel. Otherwise it returns one
        /// "SSS(start,stop,step)" group per checked row, joined by commas. Start and stop go
        /// through GetULChannelWrapper with SelectedRFModeEnumValue, while the step is the box text
        /// unchanged. For example, WLAN rows 1 and 3 holding 1..13 step 1 and 36..48 step 4 give
        /// "SSS(1,13,1),SSS(36,48,4)". With no row checked the result is "".
        /// </summary>
        string getChannelListString()
        {
            int startcl1 = 0, startcl2 = 0, startcl3 = 0, startcl4 = 0, startcl5 = 0, endcl1 = 0, endcl2 = 0, endcl3 = 0, endcl4 = 0, endcl5 = 0;
            string sssStr = "";

            if (false == chkBoxSingleChMode.Checked)
            {
                // form the string pairs of sss(range of 1 sss specification)
                if (chkboxChList1.Checked)
                {
                    startcl1 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStart1.Value));
                    endcl1 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStop1.Value));
                    sssStr += "SSS(" + startcl1 + "," + endcl1 + "," + tbStep1.Text + "),";
                }
                if (chkboxChList2.Checked)
                {
                    startcl2 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStart2.Value));
                    endcl2 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStop2.Value));
                    sssStr += "SSS(" + startcl2 + "," + endcl2 + "," + tbStep2.Text + "),";
                }
                if (chkboxChList3.Checked)
                {
                    startcl3 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStart3.Value));
                    endcl3 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStop3.Value));
                    sssStr += "SSS(" + startcl3 + "," + endcl3 + "," + tbStep3.Text + "),";
                }
                if (chkboxChList4.Checked)
                {
                    startcl4 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStart4.Value));
                    endcl4 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStop4.Value));
                    sssStr += "SSS(" + startcl4 + "," + endcl4 + "," + tbStep4.Text + "),";
                }
                if (chkboxChList5.Checked)
                {
                    startcl5 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStart5.Value));
                    endcl5 = GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncStop5.Value));
                    sssStr += "SSS(" + startcl5 + "," + endcl5 + "," + tbStep5.Text + "),";
                }

                // strip the ending comma
                if (sssStr.Length > 0)
                {
                    // Drops the comma after the last group.
                    sssStr = sssStr.Substring(0, sssStr.Length - 1);
                }
            }
            else
            {
                sssStr = Convert.ToString(GetULChannelWrapper(SelectedRFModeEnumValue, Convert.ToInt32(ncSingleChannel.Value)));
            }
            return sssStr;
        }
        
        //Helper function for handling reverse channel stuff
        int GetULChannelWrapper(int RfModeEnumValue, int DLChannel)
        {
            string ModeString = cbMode.SelectedItem.ToString();
            if (ModeString.Contains("WLAN") || ModeString.Contains("BT") || ModeString.Contains("FM") || ModeString.Contains("GPS") || ModeString.Contains("GLO") || ModeString.Contains("BDS") || ModeString.Contains("GAL"))
            {
                return DLChannel;
            }
            else
            {
                return GetULChannel(RfModeEnumValue, DLChannel);
            }
        }

        /// <summary>
        /// Initialize the log file path, construct the log file name dynamically as per the convention requested by source imaging team.
        /// Convention followed:
        /// LogDirectory\KPI_FileName_TimeStamp.csv
        /// Eg-LogDirectory\KPI_LTEB28_160512142455.csv
        /// LogDirectory: UI input where Noise Figure logs are supposed to be saved, eg-C:\Temp\NPT5\
        /// DeviceID: UI input device serial ID, eg-1234567890
        /// LogFilePrefix: UI input for log file prefix
        /// FileName: Combination of parameters specifying what is being measured during the test, queried from UI
        /// TimeStamp: Current time when the test is commenced, eg-160512142455
        /// </summary>      
        void InitializeFilePath()
        {
            // Builds filePath as folder\[prefix_]ID_[mode]band_[CHn_]yyMMddHHmmss, with no
            // extension; LogRawDataToCSV adds "_raw.csv". The mode is added only when the band
            // name does not already contain it. For example, mode "LTE" with band "LTEB28" gives
            // "ID_LTEB28_", and mode "WLAN" with band "2G" gives "ID_WLAN2G_". The folder is not
            // created here.
            filePath = "";
            string ModeString = cbMode.SelectedItem.ToString();
            string BandString = cbBand.SelectedItem.ToString();            
            
            if (tbLogFileFolder.Text == "")
            {
                tbLogFileFolder.Text = "C:\\Temp\\NPT5";                
            }

            filePath = tbLogFileFolder.Text + "\\";
            if (logFilePrefix != "")
            {
                filePath = filePath + logFilePrefix + "_";
            }

            filePath = filePath + ID + "_";
            if (!BandString.Contains(ModeString))
            {
                filePath += ModeString;
            }
            filePath = filePath + BandString + "_";

            if (chkBoxSingleChMode.Checked)
            {
                // Uses the raw control value, not the channel after conversion by
                // GetULChannelWrapper.
                this.filePath += "CH" + ncSingleChannel.Value + "_";
            }

            //Append the datetime stamp
            filePath += DateTime.Now.ToString("yyMMddHHmmss");
        }

        /// <summary>
        /// Get current RFMode RFI enum value
        /// </summary>
        /// <returns></returns>
        string getRfModeString()
        {
            // Returns, as text, the leading token of the selected band's Band string, the same
            // token the band handler parses into SelectedRFModeEnumValue. Only the first TechInfo
            // with the selected alias is searched. If the band is not found there, a plain
            // Exception is thrown, so callers need a valid mode and band selection.
            string modeStr = cbMode.SelectedItem.ToString();
            string bandStr = cbBand.SelectedItem.ToString();

            foreach (TechInfo ti in TechInformation)
            {

                if (ti.Alias == modeStr)
                {
                    foreach (BandToChans btc in ti.BandAndChannels)
                    {
                        string[] defineString = btc.Band.Split(' ');
                        string currentBandName = "";
                        for (int i = 1; i < defineString.Count(); i++)
                        {
                            currentBandName += defineString[i];
                        }
                        if (bandStr == currentBandName)
                        {
                            return defineString[0];
                        }
                    }
                    break;
                }
            }
            throw new Exception("Could not find RF Mode");
        }

        /// <summary>
        /// Finds the token paired with the selected receive bandwidth. For the selected mode and
        /// band, each Bandwidths entry is split like a band string. The leading token of the entry
        /// whose joined name equals cbBW's selection is returned with true; for example, "3 10 MHz"
        /// matches "10MHz" and yields "3". With no selection or no match, it returns false and an
        /// empty string without throwing. Unlike getRfModeString, it keeps searching past the first
        /// matching alias.
        /// </summary>
        bool getLTERXBWenumString(out string BWenumStr)
        {
            BWenumStr = "";
            string modeStr = "";
            string bandStr = "";
            if (cbMode.SelectedIndex > -1)
            {
                modeStr = cbMode.SelectedItem.ToString();
            }
            if (cbBand.SelectedIndex > -1)
            {
                bandStr = cbBand.SelectedItem.ToString();
            }
            foreach (TechInfo ti in TechInformation)
            {
                if (ti.Alias == modeStr)
                {
                    foreach (BandToChans btc in ti.BandAndChannels)
                    {
                        string curBandName = "";
                        string curBwName = "";
                        string[] defineString = btc.Band.Split(' ');
                        for (int i = 1; i < defineString.Count(); i++)
                        {
                            curBandName += defineString[i];
                        }

                        if (curBandName == bandStr && btc.Bandwidths.Count > 0)
                        {
                            foreach (string bw in btc.Bandwidths)
                            {
                                defineString = bw.Split(' ');
                                curBwName = "";
                                for (int i = 1; i < defineString.Count(); i++)
                                {
                                    curBwName += defineString[i];
                                }

                                if ((string)cbBW.SelectedItem == curBwName)
                                {
                                    BWenumStr = defineString[0];
                                    return true;
                                }
                            }
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Same lookup as getLTERXBWenumString, but against cbTxBW's selection, so the receive and
        /// transmit bandwidths can map to different tokens.
        /// </summary>
        bool getLTETXBWenumString(out string BWenumStr)
        {
            BWenumStr = "";
            string modeStr = "";
            string bandStr = "";
            if (cbMode.SelectedIndex > -1)
            {
                modeStr = cbMode.SelectedItem.ToString();
            }
            if (cbBand.SelectedIndex > -1)
            {
                bandStr = cbBand.SelectedItem.ToString();
            }
            foreach (TechInfo ti in TechInformation)
            {
                if (ti.Alias == modeStr)
                {
                    foreach (BandToChans btc in ti.BandAndChannels)
                    {
                        string curBandName = "";
                        string curBwName = "";
                        string[] defineString = btc.Band.Split(' ');
                        for (int i = 1; i < defineString.Count(); i++)
                        {
                            curBandName += defineString[i];
                        }

                        if (curBandName == bandStr && btc.Bandwidths.Count > 0)
                        {
                            foreach (string bw in btc.Bandwidths)
                            {
                                defineString = bw.Split(' ');
                                curBwName = "";
                                for (int i = 1; i < defineString.Count(); i++)
                                {
                                    curBwName += defineString[i];
                                }

                                if ((string)cbTxBW.SelectedItem == curBwName)
                                {
                                    BWenumStr = defineString[0];
                                    return true;
                                }
                            }
                        }
                    }
                }
            }
            return false;
        }


        /// <summary>
        ///clean channel list  controls
        /// </summary> 
        void clearChannelControls()
        {
            // The chained assignment runs right to left, so both Maximum values become 0 before
            // the Minimum values. Each range ends as exactly 0..0, which makes the Value of 0 set
            // next valid; a NumericUpDown throws ArgumentOutOfRangeException for a value outside
            // its range.
            ncStart1.Minimum = ncStop1.Minimum = ncStart1.Maximum = ncStop1.Maximum = 0;
            ncStart1.Value = ncStop1.Value = 0;
            tbStep1.Text = "";
            // Each row starts empty and unchecked for the new band. getChannelListString includes
            // only checked rows.
            chkboxChList1.Checked = false;

            ncStart2.Minimum = ncStop2.Minimum = ncStart2.Maximum = ncStop2.Maximum = 0;
            ncStart2.Value = ncStop2.Value = 0;
            tbStep2.Text = "";
            chkboxChList2.Checked = false;

            ncStart3.Minimum = ncStop3.Minimum = ncStart3.Maximum = ncStop3.Maximum = 0;
            ncStart3.Value = ncStop3.Value = 0;
            tbStep3.Text = "";
            chkboxChList3.Checked = false;

            ncStart4.Minimum = ncStop4.Minimum = ncStart4.Maximum = ncStop4.Maximum = 0;
            ncStart4.Value = ncStop4.Value = 0;
            tbStep4.Text = "";
            chkboxChList4.Checked = false;

            ncStart5.Minimum = ncStop5.Minimum = ncStart5.Maximum = ncStop5.Maximum = 0;
            ncStart5.Value = ncStop5.Value = 0;
            tbStep5.Text = "";
            chkboxChList5.Checked = false;

        }
    }
}
