/*
 * Turns the form's settings into one measurement run, or asks a running one to stop. On Run,
 * ValidateTestInfo checks the inputs first. The handler then disables the settings groups, resets
 * the per-chain maxima, and sends each setting to the native library as a text name/value pair
 * through SetNptGuiParam. It registers the three callback delegates, deletes earlier result files
 * for GNSS modes, and starts TestWrapper on a worker thread. On Stop it only raises abortFlag and
 * relabels the button. A new Run is refused while the earlier worker thread is still alive.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using System.IO.Ports;
using System.Net.NetworkInformation;
using System.Management;
using System.Net;
using System.Runtime.InteropServices;
using HIVECOMKERNELLib;

namespace NPTGUI
{
    public partial class MainForm : Form
    {
        /// <summary>
        /// Cleared on every Run before the worker thread starts, and set to true by the Stop
        /// branch; nothing here waits for the worker to notice it.
        /// </summary>
        private bool abortFlag;
        /// <summary>
        /// Thread running TestWrapper for the current run; its IsAlive state is what blocks a new
        /// Run while a stopped run is still finishing.
        /// </summary>
        private Thread workerThread;
        /// <summary>
        /// Filled by ValidateTestInfo from the delta limit text boxes, only when delta-limit mode
        /// is selected.
        /// </summary>
        private double MaxDeltaLimitRX0;
        private double MaxDeltaLimitRX1;
        /// <summary>
        /// Running maxima per receive chain, set back to -180 at the start of every run so values
        /// from the previous run do not carry over.
        /// </summary>
        private double MaxDeltaRX0;
        private double MaxDeltaRX1;
        private double MaxDeltaLimitRX2;
        private double MaxDeltaLimitRX3;
        /// <summary>
        /// Makes Init run once, on the first Run press rather than at form load.
        /// </summary>
        private bool IsInitialized;
        /// <summary>
        /// When true, the Cal/Tx confirmation dialog is skipped and GNSS runs send
        /// GPS_AutoClosePlots as 1.
        /// </summary>
        private bool commandLineMode;
        /// <summary>
        /// Sent as WLANrxChainMask in WLAN modes; it also seeds test_chain, which cbChain overrides
        /// when that list has items.
        /// </summary>
        int WLANrxChainMask;

        /// <summary>
        /// Called only when the Fusion checkbox is checked. Without a CharSet setting, DllImport
        /// marshals these strings as ANSI, like every other string parameter in this file.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("SubSysNPT_NET.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl,
   EntryPoint = "NPTGUI_AddActivePhone", SetLastError = true)]
        protected internal static extern void NPTGUI_AddActivePhone(string technology, string hwID);

        /// <summary>
        /// Registers the RSSI, abort-check and error-message delegates with the native library,
        /// once per run, just before the worker thread starts.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("SubSysNPT_NET.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl,
                 EntryPoint = "SetRssiCallback", SetLastError = true)]
        static extern void SetRssiCallback(rssiCallBackDelegateType cb, checkAbortCallBackDelegateType cb2, errorMessageCallBackDelegateType cb3);

        /// <summary>
        /// Held in fields rather than locals so the delegates stay reachable by the garbage
        /// collector while native code may still call them.
        /// </summary>
        rssiCallBackDelegateType rssiCB;
        checkAbortCallBackDelegateType checkAbortCB;
        errorMessageCallBackDelegateType errorMsgCB;

        /// <summary>
        /// Every run setting passes through here as text, including numeric ones, which are
        /// formatted with ToString before the call.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("SubSysNPT_NET.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl,
            EntryPoint = "SetNptGuiParam", SetLastError = true)]
        static extern void SetNptGuiParam(string ParamName, string Value);

        /// <summary>
        /// The bool return is marshalled as a 4-byte Win32 BOOL by default.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("SubSysNPT_NET.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl,
            EntryPoint = "CheckPhoneConnection", SetLastError = true)]
        static extern bool CheckPhoneConnection();

        [System.Runtime.InteropServices.DllImport("SubSysNPT_NET.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl,
            EntryPoint = "SetFTMMode", SetLastError = true)]
        static extern byte SetFTMMode();

        [System.Runtime.InteropServices.DllImport("SubSysNPT_NET.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl,
            EntryPoint = "NPTGUI_RUN", SetLastError = true)]
        static extern void NPTGUI_RUN();

        [System.Runtime.InteropServices.DllImport("SubSysNPT_NET.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl,
            EntryPoint = "Shutdown", SetLastError = true)]
        static extern void Shutdown();

        [System.Runtime.InteropServices.DllImport("SubSysNPT_NET.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl,
            EntryPoint = "SetOnlineMode", SetLastError = true)]
        static extern void SetOnlineMode();

        [System.Runtime.InteropServices.DllImport("SubSysNPT_NET.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl,
            EntryPoint = "GetULChannel", SetLastError = true)]
        static extern int GetULChannel(int rfModeEnum, int dlChannel);

        [System.Runtime.InteropServices.DllImport("kernel32.dll")]
        static extern bool AttachConsole(int dwProcessId);

        /// <summary>
        /// Mirrors Program.nptDllName as a compile-time constant, so both places name the same
        /// library.
        /// </summary>
        internal const string nptDllName = Program.nptDllName;
        
        /// <summary>
        /// Sent for WLAN, BT and FM modes: victim_daemonCheck always, victim_preRef only when the
        /// FTM daemon checkbox is checked.
        /// </summary>
        private string victim_preRef, victim_daemonCheck;
        /// <summary>
        /// Starts false and is forwarded on each run as DebugLogging "1" or "0".
        /// </summary>
        bool DebugLoggingEnabled = false;

        /// <summary>
        /// The button text doubles as the run state: "Run" means idle and "Stop" means a worker was
        /// started. Changing those literals changes which branch runs. Every parameter is sent
        /// before the thread starts, so the native side sees the full configuration when
        /// TestWrapper begins.
        /// </summary>
        private void RunStopButtonevent()
        {
            if (bnRunStop.Text == "Run")
            {
                // Stop does not join the thread, so a worker from the previous run can still be
                // alive here. Starting a second one would give two threads sharing the same fields
                // and native state.
                if (workerThread != null && workerThread.IsAlive)
                {
                    ShowMessageWrapper("The previous measurement is still stopping. Please wait and press Run again.");
                    return;
                }

                // Init runs lazily on the first Run, and the flag keeps it from running again on
                // later runs.
                if (!IsInitialized)
                {
                    Init();
                    IsInitialized = true;
                }

                // Cleared before validation, so results from the previous run are dropped even if
                // validation then fails.
                ResList.Clear();

                // A failed validation returns before the groups are disabled and before anything
                // is sent, so the form stays editable.
                if (!ValidateTestInfo()) return;

                // The settings groups stay disabled for the whole run.
                EnableGroupBoxes(false);

                MaxDeltaRX0 = MaxDeltaRX1 = MaxDeltaRX2 = MaxDeltaRX3 = -180;
                tbMaxDeltaRX0.Text = tbMaxDeltaRX1.Text = tbMaxDeltaRX2.Text = tbMaxDeltaRX3.Text = "";
                tbMaxChanRX0.Text = tbMaxChanRX1.Text = tbMaxChanRX2.Text = tbMaxChanRX3.Text = "";
                tbMaxFreqRX0.Text = tbMaxFreqRX1.Text = tbMaxFreqRX2.Text = tbMaxFreqRX3.Text = "";
                // "No" is only meaningful when comparing against parent data, so in limit-line
                // mode the boxes stay blank.
                if (radioButtonDeltaLimit.Checked)
                {
                    tbLimitExcdRX0.Text = tbLimitExcdRX1.Text = tbLimitExcdRX2.Text = tbLimitExcdRX3.Text = "No";
                }
                else
                {
                    tbLimitExcdRX0.Text = tbLimitExcdRX1.Text = tbLimitExcdRX2.Text = tbLimitExcdRX3.Text = "";
                }
                

 
                // Nothing has been sent to the native library before this point, so rejected input
                // never reaches it.
                SetNptGuiParam("rf_mode", getRfModeString());

                SetNptGuiParam("victimChannels", getChannelListString());

                SetNptGuiParam("victimStartRB", tbStartRB.Text);
                SetNptGuiParam("victimNumRBs", tbNumRB.Text);

                SetNptGuiParam("activeSlot_victim", "0");

                string enum_str;
                // All technology choices below match substrings of this text. Where several
                // keywords could match, the first branch wins, checked in the order WLAN, BT, FM,
                // then GNSS.
                string modestring = cbMode.SelectedItem.ToString();
                string test_chain = "0";
                // NR5GMMW sends a fixed "10" for both bandwidths. The other modes send an enum
                // string only when the helper returns true; otherwise that parameter is not sent
                // on this run.
                if (modestring.Contains("NR5GMMW"))
                {
                    SetNptGuiParam("rxBandwidth_victim", "10");
                    SetNptGuiParam("txBandwidth_victim", "10");
                }
                else if (modestring.Contains("NR5GSUB6"))
                {
                    if (getLTERXBWenumString(out enum_str) == true)
                    {
                        SetNptGuiParam("rxBandwidth_victim", enum_str);
                    }
                    if (getLTETXBWenumString(out enum_str) == true)
                    {
                        SetNptGuiParam("txBandwidth_victim", enum_str);
                    }
                }
                else
                {
                    if (getLTERXBWenumString(out enum_str) == true)
                    {
                        SetNptGuiParam("rxBandwidth_victim", enum_str);
                    }
                    if (getLTETXBWenumString(out enum_str) == true)
                    {
                        SetNptGuiParam("txBandwidth_victim", enum_str);
                    }
                }


                // Maps NoSwitch to "-1" and A through D to "0" through "3". Any other selection
                // sends no antennaPortSwitch at all.
                if (cbAntennaSwitch.SelectedItem.ToString() == "NoSwitch")
                {
                    SetNptGuiParam("antennaPortSwitch", "-1"); 
                }
                else if (cbAntennaSwitch.SelectedItem.ToString() == "A")
                {
                    SetNptGuiParam("antennaPortSwitch", "0"); 
                }
                else if (cbAntennaSwitch.SelectedItem.ToString() == "B")
                {
                    SetNptGuiParam("antennaPortSwitch", "1"); 
                }
                else if (cbAntennaSwitch.SelectedItem.ToString() == "C")
                {
                    SetNptGuiParam("antennaPortSwitch", "2");
                }
                else if (cbAntennaSwitch.SelectedItem.ToString() == "D")
                {
                    SetNptGuiParam("antennaPortSwitch", "3");
                }

                /* WLAN */
                if (modestring.Contains("WLAN"))
                {
                    // ChipID is sent under a technology-specific name: WLANId here, BTId and FMId
                    // below. numSegments is fixed at "10".
                    SetNptGuiParam("WLANId", ChipID);

                    SetNptGuiParam("rfGain", rfgain.ToString());
                    SetNptGuiParam("adcBits", adcbits.ToString());
                    SetNptGuiParam("adcClipVoltage", ADCClipVoltage.ToString());
                    SetNptGuiParam("numSegments", "10");
                    SetNptGuiParam("eepFName", eepFName);
                    // test_chain holds the mask as text here, but cbChain replaces it further down
                    // whenever that list has items.
                    test_chain = WLANrxChainMask.ToString();
                    SetNptGuiParam("WLANrxChainMask", test_chain);

                    // PhyA sends PhyRFMode "0" and PhyId "0"; PhyB sends "3" and "1". Any other
                    // selection sends neither parameter.
                    if (cbWLANPhyId.SelectedItem.ToString() == "PhyA")
                    {
                        SetNptGuiParam("PhyRFMode", "0");  //0;
                        SetNptGuiParam("PhyId", "0");
                    }
                    else if (cbWLANPhyId.SelectedItem.ToString() == "PhyB")
                    {
                        SetNptGuiParam("PhyRFMode", "3");  //3
                        SetNptGuiParam("PhyId", "1");
                    }
                    // "1MHz" is checked before "20MHz", and anything else falls back to "1". For
                    // example, a "20MHz" selection sends "0", and an unrecognized one sends "1".
                    if (cbMeasMode.SelectedItem.ToString().Contains("1MHz"))
                    {
                        SetNptGuiParam("WLANMeasMode", "1");
                    }
                    else if (cbMeasMode.SelectedItem.ToString().Contains("20MHz"))
                    {
                        SetNptGuiParam("WLANMeasMode", "0");
                    }
                    else
                    {
                        SetNptGuiParam("WLANMeasMode", "1");
                    }

                    SetNptGuiParam("WLAN2GrxGainIdx", WLAN2GRxGainIndex);
                    SetNptGuiParam("WLAN5GrxGainIdx", WLAN5GRxGainIndex);

                    SetNptGuiParam("WLAN2GxLNAState", WLAN2GxLNAState);
                    SetNptGuiParam("WLAN5GxLNAState", WLAN5GxLNAState);
                    SetNptGuiParam("vic_daemonCheck", victim_daemonCheck);
                }


                /* BT */
                else if (modestring.Contains("BT"))
                {
                    SetNptGuiParam("BTId", ChipID);
                    SetNptGuiParam("vic_daemonCheck", victim_daemonCheck);
                }

                /* FM */
                else if (modestring.Contains("FM"))
                {
                    // FM sends fixed values for emphasis, channel spacing and receive antenna, not
                    // values from the form.
                    SetNptGuiParam("FMId", ChipID);
                    SetNptGuiParam("iEmphasis", "0");
                    SetNptGuiParam("iChSpacing", "2");
                    SetNptGuiParam("FM_RxAnt", "0");
                    SetNptGuiParam("vic_daemonCheck", victim_daemonCheck);
                }
                /* GNSS */
                else if ((modestring.Contains("GPS")) || (modestring.Contains("GLO")) || (modestring.Contains("BDS")) || (modestring.Contains("GAL")))
                {
                    // This branch covers GPS, GLO, BDS and GAL alike, with GLO adding a hardware
                    // channel and a resend of the channel list.
                    SetNptGuiParam("GNSS_Common", "0");

                    

                    // For GLO, victimChannels is sent a second time with the same channel list. An
                    // empty list stops the run at this point and enables the groups again.
                    if ((modestring.Contains("GLO")))
                    {
                        SetNptGuiParam("Glo_Hw_Chan", GLOHWChannel);
                        string single_chstr = getChannelListString();
                        if (single_chstr.Length > 0)
                        {
                            SetNptGuiParam("victimChannels", single_chstr);
                        }
                        else
                        {
                            ShowMessageBoxWrapper("Unable to parse the single mode channel string for GLO", "");
                            EnableGroupBoxes(true);
                            return;
                        }

                    }
                    // These GNSS values come from fields loaded elsewhere, not from controls on
                    // this form.
                    SetNptGuiParam("GNSS_ConstellationType", GNSSConstellationType);
                    SetNptGuiParam("GPS_CollectMode", GNSSCollectMode);
                    // The cal power and offset boxes are reused here as the signal generator level
                    // and offset; the same text is later sent as jammerPower and jammerFreqOffset.
                    SetNptGuiParam("GPS_IQ_KSamples", GNSSkiloSamples);
                    SetNptGuiParam("GPS_IQ_IntNum", GNSSIntegrations);
                    SetNptGuiParam("GPS_SG_Level", tbCalPower.Text);
                    SetNptGuiParam("GPS_SG_Offset", tbCalOffset.Text);
                    // Matched case-insensitively in order: manual sends "2"/"1", prompted "1"/"1",
                    // automated "0"/"0", and default sends the stored field values. If nothing
                    // matches, neither parameter is sent.
                    if (cbTEControlType.SelectedItem.ToString().ToLower().Contains("manual"))
                    {
                        SetNptGuiParam("GPS_TestEquipmentSetupType", "2");
                        SetNptGuiParam("GPS_OTFSA_Disabled", "1");
                       
                    }
                    else if (cbTEControlType.SelectedItem.ToString().ToLower().Contains("prompted"))
                    {
                        SetNptGuiParam("GPS_TestEquipmentSetupType", "1");
                        SetNptGuiParam("GPS_OTFSA_Disabled", "1");
                    }
                    else if (cbTEControlType.SelectedItem.ToString().ToLower().Contains("automated"))
                    {
                        SetNptGuiParam("GPS_TestEquipmentSetupType", "0");
                        SetNptGuiParam("GPS_OTFSA_Disabled", "0");
                    }
                    else if (cbTEControlType.SelectedItem.ToString().ToLower().Contains("default"))
                    {
                        SetNptGuiParam("GPS_TestEquipmentSetupType", GNSSTestEquipmentAutomationType);
                        SetNptGuiParam("GPS_OTFSA_Disabled", GNSSOTFSADisabled);
                    }
                    SetNptGuiParam("GPS_AutoSet_GNSS_Ext_LNA_State", GNSSAutoSwitchExtLNA);
                    SetNptGuiParam("GPS_Generate_FFT_Bin_Files", GNSSGenerateFFTBinFiles);
                    SetNptGuiParam("GPS_CalConfigName", GNSSCal_ConfigName);
                    // In command-line mode, plots close automatically so the run does not wait on
                    // open windows.
                    if (commandLineMode)
                    {
                        SetNptGuiParam("GPS_AutoClosePlots", "1");
                    }
                    else
                    {
                        SetNptGuiParam("GPS_AutoClosePlots", "0");
                    }




                }

                // When the chain list has entries, its selection becomes vic_chain. Otherwise no
                // vic_chain is sent, and the WLAN mask value of test_chain is not sent under this
                // name.
                if (cbChain.Items.Count > 0)
                {
                    test_chain = cbChain.SelectedItem.ToString();
                    SetNptGuiParam("vic_chain", test_chain);
                }
                // With the FTM daemon unchecked, both values are sent as empty strings. Checked,
                // the stored pre-reference and a cmd.exe start prefix are sent.
                if (modestring.Contains("WLAN") || modestring.Contains("BT") || modestring.Contains("FM"))
                {
                    if (chkbxFTMDaemon.Checked == false)
                    {
                        SetNptGuiParam("vic_preRef", "");
                        SetNptGuiParam("vic_prefix", "");
                    }
                    else
                    {
                        SetNptGuiParam("vic_preRef", victim_preRef);
                        SetNptGuiParam("vic_prefix", "start cmd.exe");
                    }
                }

                // Sets the two mode flags from the same substrings. Connectivity and GNSS modes
                // clear both flags, any NR5G mode sets both, and any other mode sets only the WWAN
                // flag. For example, a mode containing none of these keywords gives WWAN true and
                // WWAN5G false.
                if ((modestring.Contains("WLAN")) || (modestring.Contains("BT")) || (modestring.Contains("FM"))
                    || (modestring.Contains("GPS")) || (modestring.Contains("BDS")) || (modestring.Contains("GLO")) || (modestring.Contains("GAL")))
                {
                    IsSelectedModeWWAN = false;
                    IsSelectedModeWWAN5G = false;
                }
                else if (modestring.Contains("NR5G"))
                {
                    IsSelectedModeWWAN5G = true;
                    IsSelectedModeWWAN = true;
                }
                else
                {
                    IsSelectedModeWWAN = true;
                    IsSelectedModeWWAN5G = false;                  
                }                

                // Sent as "1" or "0" from the checkbox on every run, so the native side never
                // keeps a value from the previous run.
                if (chkboxTargetDeviceType.Checked == true)
                {
                    SetNptGuiParam("TargetDeviceType", "1");
                }
                else
                {
                    SetNptGuiParam("TargetDeviceType", "0");
                }

                // Cleared before the new thread exists, so an abort requested during the previous
                // run cannot end this one.
                abortFlag = false;

                IPAddress ip;

                // ValidateTestInfo already rejected an unparsable IP, so the inner check passes on
                // this path. Only WLAN and BT name a transport DLL; other modes send the flag and
                // the IP without one.
                if (cb_UDTMode.Checked == true)
                {
                    if (IPAddress.TryParse(tb_UDTIp.Text.Trim(), out ip))
                    {
                        SetNptGuiParam("connectUsingUserTransportDll", "1");
                        if (modestring.Contains("WLAN"))
                        {
                            SetNptGuiParam("userTransportDll", "QMSL_WLAN_Transport.dll");
                        }
                        else if (modestring.Contains("BT"))
                        {
                            SetNptGuiParam("userTransportDll", "QMSL_BT_Transport.dll");
                        }
                        SetNptGuiParam("userTransportDll_ipaddress", tb_UDTIp.Text.Trim());
                    }
                }
                else
                {
                    SetNptGuiParam("connectUsingUserTransportDll", "0");
                }

                // The chart is reset on the UI thread before the worker can start feeding it.
                InitializeChart();
                
                if (cbDiversity.Checked == true)
                {
                    SetNptGuiParam("measSecChain", "1");
                }
                else
                {                       
                    SetNptGuiParam("measSecChain", "0");
                }

                // Only the exact string "1" enables the bitmap; any other value, null included,
                // sends "0".
                if (LTERx2Rx3bitmap == "1")
                {
                    SetNptGuiParam("lte_mimo_bitmap", "1");
                }
                else
                {
                    SetNptGuiParam("lte_mimo_bitmap", "0");
                }

                // Enabling Tx sends NPTScanOnly "1" with the Tx power text. Otherwise only the
                // reference scan flag is set, and TxAGCdBm is not sent.
                if (chkBoxEnableTx.Checked)
                {
                    SetNptGuiParam("NPTScanOnly", "1");
                    SetNptGuiParam("refScanOnly", "0");
                    SetNptGuiParam("TxAGCdBm", tbPower.Text);
                }
                else
                {
                    SetNptGuiParam("NPTScanOnly", "0");
                    SetNptGuiParam("refScanOnly", "1");
                }

                // Sent as raw text; ValidateTestInfo has already checked that it parses as a
                // nonzero integer.
                SetNptGuiParam("NumMeas", tbNoOfAverages.Text);

                // Matched case-insensitively in the order mean, 95thpercentile, max. Any other
                // selection throws out of this handler after the groups were disabled and before
                // any worker thread starts.
                if (cbRSSIType.SelectedItem.ToString().ToLower().Contains("mean"))
                {
                    SetNptGuiParam("measAveragingType", "0");   // mean
                }
                else if (cbRSSIType.SelectedItem.ToString().ToLower().Contains("95thpercentile"))
                {
                    SetNptGuiParam("measAveragingType", "1");   // 95th percentile
                }
                else if (cbRSSIType.SelectedItem.ToString().ToLower().Contains("max"))
                {
                    SetNptGuiParam("measAveragingType", "2");   // max
                }
                else
                {
                    throw (new Exception("Invalid Measurement Averaging type selected"));
                }

                if (DebugLoggingEnabled)
                {
                    SetNptGuiParam("DebugLogging", "1");
                }
                else
                {
                    SetNptGuiParam("DebugLogging", "0");
                }


                {
                    // Cal scan turns on both useJammer and calScanOnly together. The jammer power
                    // and offset are sent in both cases.
                    if (chkboxCalScan.Checked)
                    {
                        SetNptGuiParam("useJammer", "1");
                        SetNptGuiParam("calScanOnly", "1");
                    }
                    else
                    {
                        SetNptGuiParam("useJammer", "0");
                        SetNptGuiParam("calScanOnly", "0");
                    }

                    SetNptGuiParam("jammerPower", tbCalPower.Text);
                    SetNptGuiParam("jammerFreqOffset", tbCalOffset.Text);

                    // Only index 1 selects ftmAPIType "1". Every other index, including -1 when
                    // nothing is selected, sends "0".
                    if (cbModemType.SelectedIndex == 1)
                    {
                        SetNptGuiParam("ftmAPIType", "1");
                    }
                    else
                    {
                        SetNptGuiParam("ftmAPIType", "0");
                    }

                    if (chkBoxSingleChMode.Checked)
                    {
                        SetNptGuiParam("singleChannelMode", "1");
                    }
                    else
                    {
                        SetNptGuiParam("singleChannelMode", "0");
                    }

                    SetNptGuiParam("ftmTxMeas", FTMTxMeasure);

                    // ncStartDelay.Value is a decimal, so it is sent in decimal's text form.
                    SetNptGuiParam("startDelay", ncStartDelay.Value.ToString());


                    // beam index
                    if (numeric_BmId.Visible == true)
                    {
                        // The beam index is sent only while its control is visible, so hidden beam
                        // settings never reach the native side.
                        SetNptGuiParam("vic_beam_id", numeric_BmId.Value.ToString());
                    }

                    if (cb_Fusion.Checked == true)
                    {
                        // Registers the phone with the fixed technology list "LTE,NR5G" and the
                        // hardware ID text as typed.
                        NPTGUI_AddActivePhone("LTE,NR5G", tb_HWID.Text);
                    }
                }

                // Registered after every parameter is set and immediately before the thread
                // starts, so the worker always runs with callbacks in place.
                SetRssiCallback(rssiCB, checkAbortCB, errorMsgCB);

                // Deletes result files left by an earlier GNSS run for the same constellation.
                // GPS, BDS and GAL remove every channel's files. GLO removes only those starting
                // with the current single-channel value; for example, a value of 3 gives patterns
                // such as GLO_3*RefScan.png. Any IO error ends the cleanup without a message,
                // skips the remaining deletes in that branch, and the run still starts.
                try
                {
                    if (modestring.Contains("GPS"))
                    {
                        string[] files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp", "GPS_*RefScan.png");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }
                        files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp", "GPS_*RefScan.txt");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }
                        files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp", "Summary_WB_IQ_GPS_*RefScan.txt");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }

                    }
                    else if (modestring.Contains("GLO"))
                    {

                        string[] files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp",  "GLO_" + ncSingleChannel.Value + "*RefScan.png");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }
                        files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp",  "GLO_" + ncSingleChannel.Value + "*RefScan.txt");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }
                        files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp",  "Summary_WB_IQ_GLO_" + ncSingleChannel.Value + "*RefScan.txt");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }

                    }
                    else if (modestring.Contains("BDS"))
                    {
                        string[] files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp", "BDS_*RefScan.png");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }
                        files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp", "BDS_*RefScan.txt");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }
                        files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp", "Summary_WB_IQ_BDS_*RefScan.txt");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }

                    }
                    else if (modestring.Contains("GAL"))
                    {
                        string[] files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp", "GAL_*RefScan.png");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }
                        files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp", "GAL_*RefScan.txt");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }
                        files = Directory.GetFiles(@"C:\Talvavan\QDART\Temp", "Summary_WB_IQ_GAL_*RefScan.txt");
                        foreach (string f in files)
                        {
                            File.Delete(f);
                        }

                    }
                }
                catch (Exception)
                {
                }


                // TestWrapper runs on a new foreground thread, the default for new Thread. The
                // label switches to Stop only after Start returns.
                workerThread = new Thread(TestWrapper);
                workerThread.Start();
                bnRunStop.Text = "Stop";
            }
            else
            {
                // Stop does not wait for the worker. The button returns to Run at once, and the
                // IsAlive check at the next Run covers the time the worker needs to finish.
                abortFlag = true;
                bnRunStop.Text = "Run";
            }
        }

        /// <summary>
        /// Returns false at the first failing check, after showing its message. Checks run in
        /// order: limit values, parent data, channel ranges, averages, log folder, Cal/Tx
        /// confirmation, cal values, WLAN chain and UDT IP. Besides checking, it fills the
        /// MaxDeltaLimit fields, may write a default log folder into its text box and create that
        /// folder, and may show a Yes/No dialog.
        /// </summary>
        private bool ValidateTestInfo()
        {
            double val;

            // Only parseability is checked, and the parsed values are discarded. RX0 is always
            // checked, RX1 only with diversity, and RX2 and RX3 only with the C2C3 checkbox.
            if (radioButtonLimitLine.Checked)
            {
                val = 0;
                if (!Double.TryParse(tbLimitLineRX0.Text,out val))
                {
                    ShowMessageWrapper("ERROR: Invalid Limit value enter for RX0");
                    return false;
                }

                if (cbDiversity.Checked)
                {
                    double val1 = 0;
                    if (!Double.TryParse(tbLimitLineRX1.Text, out val1))
                    {
                        ShowMessageWrapper("ERROR: Invalid Limit value enter for RX1");
                        return false;
                    }
                }
                if (cb_LTEC2C3.Checked == true)
                {
                    double val2 = 0;
                    if (!Double.TryParse(tbLimitLineRX2.Text, out val2))
                    {
                        ShowMessageWrapper("ERROR: Invalid Limit value enter for RX2");
                        return false;
                    }
                    double val3 = 0;
                    if (!Double.TryParse(tbLimitLineRX3.Text, out val3))
                    {
                        ShowMessageWrapper("ERROR: Invalid Limit value enter for RX3");
                        return false;
                    }
                }
            }
            
            if (radioButtonDeltaLimit.Checked)
            {
                //parent file checks
                var modestring = cbMode.SelectedItem.ToString();
                var bandstring = cbBand.SelectedItem.ToString();

                // The parent file must exist, and the loaded ParentMode and ParentBand must equal
                // the current selections exactly, case included.
                if (!File.Exists(tbParentDataFile.Text))
                {
                    ShowMessageWrapper("ERROR: Invalid Parent Data File Path");
                    return false;
                }
                if (!modestring.Equals(ParentMode))
                {
                    ShowMessageWrapper("ERROR: Parent Data File mode does not match the current settings");
                    return false;
                }
                if (!bandstring.Equals(ParentBand))
                {
                    ShowMessageWrapper("ERROR: Parent Data File band does not match the current settings");
                    return false;
                }
                // All four delta limits are required and stored in fields here, whether or not
                // diversity or the extra chains are enabled.
                if (!Double.TryParse(tbDeltaLimitRX0.Text, out MaxDeltaLimitRX0))
                {
                    ShowMessageWrapper("ERROR: Invalid Delta Limit value enter for RX0");
                    return false;
                }
                if (!Double.TryParse(tbDeltaLimitRX1.Text, out MaxDeltaLimitRX1))
                {
                    ShowMessageWrapper("ERROR: Invalid Delta Limit value enter for RX1");
                    return false;
                }

                if (!Double.TryParse(tbDeltaLimitRX2.Text, out MaxDeltaLimitRX2))
                {
                    ShowMessageWrapper("ERROR: Invalid Delta Limit value enter for RX2");
                    return false;
                }

                if (!Double.TryParse(tbDeltaLimitRX3.Text, out MaxDeltaLimitRX3))
                {
                 ShowMessageWrapper("ERROR: Invalid Delta Limit value enter for RX3");
                 return false;
                }

                // Delta comparison works point by point, so the selected channel count must equal
                // the number of parent results.
                if (getControlsChannelListCount() != ParentDataResList.Count)
                {
                    ShowMessageWrapper("ERROR: Number of Parent data file points dont match the current selected channel list");
                    return false;
                }
            }

            // At least one of the five channel range checkboxes must be checked.
            if (!chkboxChList1.Checked && !chkboxChList2.Checked && !chkboxChList3.Checked && !chkboxChList4.Checked && !chkboxChList5.Checked)
            {
                ShowMessageWrapper("ERROR: Atleast one channel range needs to be selected. Please select appropriate channel ranges");
                return false;
            }

            int NumofAveraged = 20;
            // TryParse sets the value to 0 on failure, so the initial 20 is never used. For
            // example, "5" passes, while "0" and "abc" both fail.
            if (!Int32.TryParse(tbNoOfAverages.Text, out NumofAveraged))
            {
                ShowMessageWrapper("ERROR: Invalid Number of Averages set");
                return false;
            }
            if (NumofAveraged == 0)
            {
                ShowMessageWrapper("ERROR: Invalid Number of Averages set");
                return false;
            }
            // The default folder is written back into the text box, so the folder used is the one
            // the user sees.
            if (tbLogFileFolder.Text == "")
            {
                tbLogFileFolder.Text = @"C:\Temp\NPT5";
            }

            // The folder is created if missing. Any exception leaves di null, which turns into the
            // error message below.
            if (Directory.Exists(tbLogFileFolder.Text) == false)
            {
                // CreateDirectory throws rather than returning null when it fails, so that
                // exception is caught here as well.
                DirectoryInfo di = null;
                try
                {
                    di = Directory.CreateDirectory(tbLogFileFolder.Text);
                }
                catch (Exception)
                {
                }

                if (di == null)
                {
                    ShowMessageWrapper("ERROR: Directory creation failed. Check Log File folder name and permissions");
                    return false;
                }
            }

            // Answering Yes continues with the Cal Power, Cal Offset, WLAN chain and IP checks
            // below.
            if ((chkboxCalScan.Checked) && (chkBoxEnableTx.Checked) && (commandLineMode == false))
            {
                // Skipped in command-line mode. Answering No returns false without any further
                // message.
                DialogResult res = MessageBox.Show("You are trying to enable Tx when 'Cal Mode' is turned ON. If the cal test setup is conducted, you might feed the sig gen with reverse power from DUT." + Environment.NewLine
                    +" Are you sure you want to Continue ?", "Sig Gen reverse power warning", MessageBoxButtons.YesNo);

                if (res == DialogResult.No)
                {
                    return false;
                }
            }

            // These texts are later sent as jammer and signal generator values, so they must parse
            // as numbers; the parsed value itself is discarded.
            if (chkboxCalScan.Checked)
            {
                double v;
                if (!double.TryParse(tbCalPower.Text, out v))
                {
                    ShowMessageWrapper("ERROR: Cal Power is not a valid value");
                    return false;
                }
                if (!double.TryParse(tbCalOffset.Text, out v))
                {
                    ShowMessageWrapper("ERROR: Cal Offset is not a valid value");
                    return false;
                }                
            }

            // WLAN modes need at least one of the two chain checkboxes checked.
            if ((cbMode.SelectedItem.ToString().Contains("WLAN"))
                && (!chkBxWLANCh0.Checked) &&  (!chkBxWLANCh1.Checked))
            {
                ShowMessageWrapper("ERROR: No WLAN chain selected. Please select atleast one");
                return false;
            }

            IPAddress ip;
            // The IP is trimmed before parsing, matching how RunStopButtonevent later trims and
            // sends it.
            if (cb_UDTMode.Checked == true)
            {
                if (!IPAddress.TryParse(tb_UDTIp.Text.Trim(), out ip))
                {
                    ShowMessageWrapper("Invalid IP Address entered for UDT Connection");
                    return false; ;
                }
            }
            
            return (true);
        }
    }
}
