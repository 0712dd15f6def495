/*
 * Builds the main test window and, when the app is started from a command line, turns each option
 * into a control setting before deciding whether to start a run. The constructor shows a splash,
 * creates the controls and loads the configuration file, and it disables input when loading fails.
 * In command-line mode it attaches to the parent console and applies the options one by one in a
 * fixed order, adding a line to errorString for every bad value. After ValidateTestInfo, an empty
 * errorString together with /run true starts the run. A non-empty errorString is printed, an exit
 * code is set and the error is logged.
 */
using System;
using System.Windows.Forms;
using System.Threading;
using System.Text;
using System.Collections.Generic;




namespace NPTGUI
{
    public partial class MainForm : System.Windows.Forms.Form
    {
        bool IsSelectedModeWWAN = true;
        bool IsSelectedModeWWAN5G = true;
        /// <summary>
        /// Both start at 999 and change only through the /chartymin and /chartymax parsing below.
        /// double.TryParse writes its out argument even when it fails, so a non-numeric value
        /// leaves the field at 0, not 999, and also records an error line.
        /// </summary>
        double tempymin = 999;
        double tempymax = 999;

        /// <summary>
        /// Collects every command-line problem, one per line, each starting with
        /// Environment.NewLine. A run starts only if this is still empty after all the checks, so
        /// any line added here blocks it, even a note that is not marked ERROR.
        /// </summary>
        string errorString = "";
        System.Text.StringBuilder sb = new System.Text.StringBuilder();
        List<Result> ResList = new List<Result>();
        /// <summary>
        /// ParentDataResList and ParentDataColumnIndex are not touched in the constructor.
        /// LoadParentDataFile, called in deltawithparent mode, is the only parent-data step that
        /// runs here.
        /// </summary>
        List<Result> ParentDataResList = new List<Result>();

        /// <summary>
        /// Twelve fixed names, three for each of RX0 to RX3: the plain name, a Limit_ form and a
        /// Parent_ form. The constructor reads none of them.
        /// </summary>
        private string seriesName = "RX0";
        private string seriesNameC1 = "RX1";
        private string seriesNameLimitC0 = "Limit_RX0";
        private string seriesNameLimitC1 = "Limit_RX1";
        private string seriesNameParentC0 = "Parent_RX0";
        private string seriesNameParentC1 = "Parent_RX1";

        private string seriesNameC2 = "RX2";
        private string seriesNameLimitC2 = "Limit_RX2";
        private string seriesNameParentC2 = "Parent_RX2";
        private string seriesNameC3 = "RX3";
        private string seriesNameLimitC3 = "Limit_RX3";
        private string seriesNameParentC3 = "Parent_RX3";
        int SelectedRFModeEnumValue = 999;
        string ChipID = "";
        string eepFName = "";
        /// <summary>
        /// Acquisition and GNSS settings are kept as strings with their starting values. The
        /// constructor neither reads nor writes any of them, so these values stand until other code
        /// replaces them.
        /// </summary>
        string NoOfMeasurements = "20";
        string GNSSConstellationType = "0";
        string GNSSCollectMode = "1";
        string GNSSTestEquipmentAutomationType = "1";
        string GLOHWChannel = "1";
        string GNSSSigGenOffset = "100";
        string GNSSSigGenLevel = "-120";
        string GNSSkiloSamples = "256";
        string GNSSIntegrations = "10";
        string GNSSAutoSwitchExtLNA = "1";
        string GNSSOTFSADisabled = "0";
        string GNSSGenerateFFTBinFiles = "0";
        string GNSSCal_ConfigName = "GPS_OFFLINE";
        /// <summary>
        /// Also set from /logfileprefix further down, together with tbLogFilePrefix, so after
        /// command-line setup the field and the text box hold the same prefix.
        /// </summary>
        string logFilePrefix = "";
        string WLAN2GRxGainIndex = "0";
        string WLAN5GRxGainIndex = "0";
        string WLAN2GxLNAState = "0";
        string WLAN5GxLNAState = "0";
        string FTMTxMeasure = "0";
        string LTERx2Rx3bitmap = "0";
        string adcbits = "0";
        string ADCClipVoltage = "0";
        string rfgain = "0";
        string ParentMode = "";
        string ParentBand = "";
        string NPTDllVersion = "";

        Dictionary<int, string> ParentDataColumnIndex = new Dictionary<int, string>();

        string measAveragingType = "0";
        string automationLogFile_prefix = "";
        /// <summary>
        /// Option values arrive as strings, and an empty string means the option was not given.
        /// That is why every step below first compares the value against "" before parsing or
        /// matching it.
        /// </summary>
        public MainForm(CommandLineParameters commandLineObj)
        {
            // The splash is told whether the app runs in command-line mode before this form has
            // any controls of its own.
            splash_screen = new Splash_Screen();
            splash_screen.ShowSplash(commandLineObj.commandLineMode);

            // Holds the constructing thread for 1500 ms after the splash is requested and before
            // the form shows itself or builds its controls.
            System.Threading.Thread.Sleep(1500);
            //ensure Main Form is created on top
            WindowState = FormWindowState.Minimized;
            // The form is made visible before InitializeComponent, so at this point the window
            // still has no designer controls.
            base.Show();
            WindowState = FormWindowState.Normal;
            // Creates the designer controls. Every combo box, check box and text box used below
            // comes from here, so no statement above this call may refer to them.
            InitializeComponent();
            // The configuration file is loaded before command-line handling. The command-line
            // block below runs after either outcome, so options are still applied to the controls
            // even when loading failed and the group boxes are disabled.
            if (ReadConfigFile())
            {
                InitializeControls();
            }
            else
            {
                EnableGroupBoxes(false);
                bnRunStop.Enabled = false;
                lbRunInfo.Text = "NPT_TechInfo.xml not found or load failed";
            }
            // An interactive launch skips the rest of the constructor. errorString then stays
            // empty and nothing is printed.
            if (commandLineObj.commandLineMode)
            {
                try
                {
                    // Passing -1 attaches to the parent process's console, so the
                    // Console.WriteLine output below appears in the shell that launched the app.
                    AttachConsole(-1);
                }
                catch (TypeLoadException)
                {
                    // Mono has no kernel32; its console already is the shell's.
                }
                // In help mode the parser has already put the help or version text in
                // errorString; it is printed and the constructor returns without touching any
                // control, and AutoCloseApp_CLI is set so the app closes itself.
                if (commandLineObj.helpMode)
                {
                    AutoCloseApp_CLI = true;
                    Console.WriteLine(commandLineObj.errorString);
                    return;
                }
                // Set only after the help check, so help mode leaves commandLineMode unchanged.
                commandLineMode = true;
                // The parser's own messages come first. Each check below appends to this string
                // and never replaces it.
                errorString = commandLineObj.errorString;
                if (commandLineObj.rfModemType != "")
                {
                    int tmpRFModemTypeVal;
                    // Only 0 and 1 select a modem type. Another integer, such as 2, parses,
                    // changes nothing and records no error, while text such as "x" records a
                    // numeric-value error.
                    if (Int32.TryParse(commandLineObj.rfModemType, out tmpRFModemTypeVal))
                    {
                        if (tmpRFModemTypeVal == 0)
                        {
                            this.cbModemType.SelectedIndex = 0;
                        }
                        else if (tmpRFModemTypeVal == 1)
                        {
                            this.cbModemType.SelectedIndex = 1;
                        }
                    }
                    else
                    {
                        // The helper takes errorString by ref, so the one accumulated string grows
                        // with each failed option.
                        ConstructErrorString_numericvalue(ref errorString, "/rfModemType");
                    }
                }
                if (commandLineObj.ftmDaemon != "")
                {
                    // True/false options are matched by substring after lower-casing, and the true
                    // test runs first. "TRUE" and "True" both tick the box, and a value containing
                    // both words counts as true. A value matching neither word records an error
                    // and leaves the box as it was.
                    if (commandLineObj.ftmDaemon.ToLower().Contains("true"))
                    {
                        chkbxFTMDaemon.Checked = true;
                    }
                    else if (commandLineObj.ftmDaemon.ToLower().Contains("false"))
                    {
                        chkbxFTMDaemon.Checked = false;
                    }
                    else
                    {
                        // ConstructErrorString_truefalse builds the message for every true/false
                        // option below and takes the option name as written on the command line.
                        ConstructErrorString_truefalse(ref errorString, "/ftmdaemon");
                    }
                }
                if (commandLineObj.markTransients != "")
                {
                    if (commandLineObj.markTransients.ToLower().Contains("true"))
                    {
                        cbTransientCheck.Checked = true;
                    }
                    else if (commandLineObj.markTransients.ToLower().Contains("false"))
                    {
                        cbTransientCheck.Checked = false;
                    }
                    else
                    {
                        ConstructErrorString_truefalse(ref errorString, "/marktransients");
                    }
                }
                // Technology is applied before band and bandwidth, so those lists are searched in
                // whatever state selecting the technology leaves them.
                try
                {
                    if (commandLineObj.tech != "")
                    {
                        // FindStringExact ignores case and returns -1 when no item matches.
                        // Assigning -1 clears the selection, and the throw then moves control to
                        // the catch, which selects index 0 and lists every item.
                        cbMode.SelectedIndex = cbMode.FindStringExact(commandLineObj.tech);
                        if (cbMode.SelectedIndex == -1)
                            throw new System.Exception();
                    }
                    else
                    {
                        // A missing /tech still selects the first technology, but the error line
                        // added here keeps the run from starting.
                        cbMode.SelectedIndex = 0;
                        errorString = errorString + Environment.NewLine + "ERROR: Please specify the technology using /tech. Available options are: ";
                        foreach (string item in cbMode.Items)
                        {
                            errorString = errorString + Environment.NewLine + item;
                        }
                    }
                }
                catch (Exception x)
                {
                    // Any exception in the try lands here, not only the deliberate one. The header
                    // is followed by every available item, one per line.
                    cbMode.SelectedIndex = 0;
                    errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /tech. Available options are: ";
                    foreach (string item in cbMode.Items)
                    {
                        errorString = errorString + Environment.NewLine + item;
                    }
                }

                try
                {
                    if (commandLineObj.band != "")
                    {
                        cbBand.SelectedIndex = cbBand.FindStringExact(commandLineObj.band);
                        if (cbBand.SelectedIndex == -1)
                            throw new System.Exception();
                    }
                    else
                    {
                        // Without /band the first band is taken. This counts as an error only when
                        // the list holds more than one band; with a single band listed, no line is
                        // added.
                        cbBand.SelectedIndex = 0;
                        if (cbBand.Items.Count != 1)
                        {
                            errorString = errorString + Environment.NewLine + "ERROR: Please specify the band using /band. Available options are: ";
                            foreach (string item in cbBand.Items)
                            {
                                errorString = errorString + Environment.NewLine + item;
                            }
                        }
                    }
                }
                catch (Exception x)
                {
                    cbBand.SelectedIndex = 0;
                    errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /band. Available options are: ";
                    foreach (string item in cbBand.Items)
                    {
                        errorString = errorString + Environment.NewLine + item;
                    }
                }

                try
                {
                    // Bandwidth is read only while its control is enabled. When the control is
                    // disabled, a given /rxbw is ignored without an error, and an empty value
                    // keeps the current selection.
                    if (cbBW.Enabled && commandLineObj.rxBW != "")
                    {
                        // The text must match an item exactly, apart from case. For example, a
                        // value with an extra space finds nothing and reaches the catch.
                        cbBW.SelectedIndex = cbBW.FindStringExact(commandLineObj.rxBW);
                        if (cbBW.SelectedIndex == -1)
                            throw new System.Exception();
                    }
                }
                catch (Exception x)
                {
                    cbBW.SelectedIndex = 0;
                    errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /rxbw. Available options are: ";
                    foreach (string item in cbBW.Items)
                    {
                        errorString = errorString + Environment.NewLine + item;
                    }
                }
                try
                {
                    // /txbw follows the same rule, using cbTxBW's enabled state.
                    if (cbTxBW.Enabled && commandLineObj.txBW != "")
                    {
                        cbTxBW.SelectedIndex = cbTxBW.FindStringExact(commandLineObj.txBW);
                        if (cbTxBW.SelectedIndex == -1)
                            throw new System.Exception();
                    }
                }
                catch (Exception x)
                {
                    cbTxBW.SelectedIndex = 0;
                    errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /txbw. Available options are: ";
                    foreach (string item in cbTxBW.Items)
                    {
                        errorString = errorString + Environment.NewLine + item;
                    }
                }

                {
                    try
                    {
                        if (commandLineObj.chipID != "")
                        {
                            // A chip ID is optional; without one, the list keeps its current
                            // selection.
                            cbChipID.SelectedIndex = cbChipID.FindStringExact(commandLineObj.chipID);
                            if (cbChipID.SelectedIndex == -1)
                                throw new System.Exception();
                        }
                    }
                    catch (Exception x)
                    {
                        errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /chipid. Available options are: ";
                        foreach (string item in cbChipID.Items)
                        {
                            errorString = errorString + Environment.NewLine + item;
                        }
                    }
                    if (commandLineObj.calMode != "")
                    {
                        if (commandLineObj.calMode.ToLower().Contains("true"))
                        {
                            chkboxCalScan.Checked = true;
                        }
                        else if (commandLineObj.calMode.ToLower().Contains("false"))
                        {
                            chkboxCalScan.Checked = false;
                        }
                        else
                        {
                            ConstructErrorString_truefalse(ref errorString, "/calmode");
                        }
                    }
                    // tempVal is shared by every floating-point check below. Values stored through
                    // Convert.ToString(tempVal) are normalised, so "-070.50" reaches the text box
                    // as "-70.5". Parsing uses the current culture's decimal separator.
                    double tempVal;
                    if (commandLineObj.sigGenLevel != "")
                    {
                        // The signal generator level accepts any double, including negatives such
                        // as "-120", with no range check here.
                        if (double.TryParse(commandLineObj.sigGenLevel, out tempVal))
                            tbCalPower.Text = Convert.ToString(tempVal);
                        else
                        {
                            ConstructErrorString_numericvalue(ref errorString, "/siggenlevel");
                        }
                    }

                    #region  set siggenOffset here
                    {
                        if (commandLineObj.sigGenOffset != "")
                        {
                            // The offset follows the same rule as the level and is also stored in
                            // normalised form.
                            if (double.TryParse(commandLineObj.sigGenOffset, out tempVal))
                                tbCalOffset.Text = Convert.ToString(tempVal);
                            else
                            {
                                ConstructErrorString_numericvalue(ref errorString, "/siggenoffset");
                            }
                        }
                    }
                    #endregion

                    try
                    {
                        // With no /siggencontrol, the first entry is selected, whereas most other
                        // lists keep their current selection when their option is absent.
                        if (commandLineObj.sigGenControl != "")
                        {
                            cbTEControlType.SelectedIndex = cbTEControlType.FindStringExact(commandLineObj.sigGenControl);
                            if (cbTEControlType.SelectedIndex == -1)
                                throw new System.Exception();
                        }
                        else
                            cbTEControlType.SelectedIndex = 0;
                    }
                    catch (Exception x)
                    {
                        errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /siggencontrol. Available options are: ";
                        foreach (string item in cbTEControlType.Items)
                        {
                            errorString = errorString + Environment.NewLine + item;
                        }
                    }
                    // Every transmit option depends on this enabled check. When chkBoxEnableTx is
                    // disabled, /txon, /txpower, /forcemaxpower, /numrb and /startrb are all
                    // skipped without any error.
                    if (chkBoxEnableTx.Enabled)
                    {
                        if (commandLineObj.txON != "")
                        {
                            if (commandLineObj.txON.ToLower().Contains("true"))
                            {
                                chkBoxEnableTx.Checked = true;
                            }
                            else if (commandLineObj.txON.ToLower().Contains("false"))
                            {
                                chkBoxEnableTx.Checked = false;
                            }
                            else
                            {
                                ConstructErrorString_truefalse(ref errorString, "/txon");
                            }
                        }
                        if (commandLineObj.txPower != "")
                        {
                            // The power is checked as a double, but the original text is stored,
                            // so "23.0" stays "23.0" instead of becoming "23".
                            if (double.TryParse(commandLineObj.txPower, out tempVal))
                                tbPower.Text = commandLineObj.txPower;
                            else
                            {
                                ConstructErrorString_numericvalue(ref errorString, "/txpower");
                            }
                        }
                        if (commandLineObj.forceMaxPower != "")
                        {
                            if (commandLineObj.forceMaxPower.ToLower().Contains("true"))
                            {
                                chkboxMaxPower.Checked = true;
                            }
                            else if (commandLineObj.forceMaxPower.ToLower().Contains("false"))
                            {
                                chkboxMaxPower.Checked = false;
                            }
                            else
                            {
                                ConstructErrorString_truefalse(ref errorString, "/forcemaxpower");
                            }
                        }
                        if (commandLineObj.numRB != "")
                        {
                            int tempValInt;
                            // Resource block values must be whole numbers. "12" is stored as
                            // typed, while "12.5" fails int.TryParse and records an error. No
                            // range is checked here.
                            if (int.TryParse(commandLineObj.numRB, out tempValInt))
                                tbNumRB.Text = commandLineObj.numRB;
                            else
                            {
                                ConstructErrorString_numericvalue(ref errorString, "/numrb");
                            }
                        }
                        if (commandLineObj.startRB != "")
                        {
                            int tempValInt;
                            // The start resource block follows the same integer-only rule.
                            if (int.TryParse(commandLineObj.startRB, out tempValInt))
                                tbStartRB.Text = commandLineObj.startRB;
                            else
                            {
                                ConstructErrorString_numericvalue(ref errorString, "/startrb");
                            }
                        }
                    }

                    try
                    {
                        // An antenna switch that is not in the list resets the list to its first
                        // entry and lists the choices.
                        if (commandLineObj.antennaSwitch != "")
                        {
                            cbAntennaSwitch.SelectedIndex = cbAntennaSwitch.FindStringExact(commandLineObj.antennaSwitch);
                            if (cbAntennaSwitch.SelectedIndex == -1)
                                throw new System.Exception();
                        }
                    }
                    catch (Exception x)
                    {
                        cbAntennaSwitch.SelectedIndex = 0;
                        errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /antennaswitch. Available options are: ";
                        foreach (string item in cbAntennaSwitch.Items)
                        {
                            errorString = errorString + Environment.NewLine + item;
                        }
                    }
                    try
                    {
                        if (commandLineObj.averagingType != "")
                        {
                            // Averaging type follows the same rule: an exact match, or else a
                            // reset to index 0 with the choices listed.
                            cbRSSIType.SelectedIndex = cbRSSIType.FindStringExact(commandLineObj.averagingType);
                            if (cbRSSIType.SelectedIndex == -1)
                                throw new System.Exception();
                        }
                    }
                    catch (Exception x)
                    {
                        cbRSSIType.SelectedIndex = 0;
                        errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /averagingtype. Available options are: ";
                        foreach (string item in cbRSSIType.Items)
                        {
                            errorString = errorString + Environment.NewLine + item;
                        }
                    }

                    try
                    {
                        // Measurement mode is applied only while its control is enabled. Index 1
                        // is selected before the search, and a failed search ends on index 0
                        // through the catch.
                        if (cbMeasMode.Enabled && commandLineObj.WLANMeasMode != "")
                        {
                            cbMeasMode.SelectedIndex = 1;
                            cbMeasMode.SelectedIndex = cbMeasMode.FindStringExact(commandLineObj.WLANMeasMode);
                            if (cbMeasMode.SelectedIndex == -1)
                                throw new System.Exception();
                        }

                    }
                    catch (Exception x)
                    {
                        cbMeasMode.SelectedIndex = 0;
                        errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /wlanmeasmode. Available options are: ";
                        foreach (string item in cbMeasMode.Items)
                        {
                            errorString = errorString + Environment.NewLine + item;
                        }
                    }


                    try
                    {
                        // The PHY ID is likewise skipped without an error while its control is
                        // disabled.
                        if (cbWLANPhyId.Enabled && commandLineObj.wlanphyid != "")
                        {
                            cbWLANPhyId.SelectedIndex = cbWLANPhyId.FindStringExact(commandLineObj.wlanphyid);
                            if (cbWLANPhyId.SelectedIndex == -1)
                                throw new System.Exception();
                        }
                    }
                    catch (Exception x)
                    {
                        cbWLANPhyId.SelectedIndex = 0;
                        errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /wlanphyid. Available options are: ";
                        foreach (string item in cbWLANPhyId.Items)
                        {
                            errorString = errorString + Environment.NewLine + item;
                        }
                    }


                    // Diversity and the Rx2/Rx3 option both need their check boxes enabled.
                    // Otherwise the value is ignored, even an invalid one.
                    if (cbDiversity.Enabled && commandLineObj.diversity != "")
                    {
                        if (commandLineObj.diversity.ToLower().Contains("true"))
                        {
                            cbDiversity.Checked = true;
                        }
                        else if (commandLineObj.diversity.ToLower().Contains("false"))
                        {
                            cbDiversity.Checked = false;
                        }
                        else
                        {
                            ConstructErrorString_truefalse(ref errorString, "/diversity");
                        }
                    }


                    if (cb_LTEC2C3.Enabled && commandLineObj.Rx2Rx3 != "")
                    {
                        if (commandLineObj.Rx2Rx3.ToLower().Contains("true"))
                        {
                            cb_LTEC2C3.Checked = true;
                        }
                        else if (commandLineObj.Rx2Rx3.ToLower().Contains("false"))
                        {
                            cb_LTEC2C3.Checked = false;
                        }
                        else
                        {
                            ConstructErrorString_truefalse(ref errorString, "/rx2rx3");
                        }
                    }
                    if (commandLineObj.targetType != "")
                    {
                        // Unlike the true/false options, the target type is matched by
                        // case-sensitive substring, and "apq" is tested first. "apq" and "xapq1"
                        // tick the box, while "APQ" records an error.
                        if (commandLineObj.targetType.Contains("apq"))
                        {
                            chkboxTargetDeviceType.Checked = true;
                        }
                        else if (commandLineObj.targetType.Contains("msm"))
                        {
                            chkboxTargetDeviceType.Checked = false;
                        }
                        else
                        {
                            // The message here is built inline rather than by a helper, and it
                            // names the two accepted words.
                            errorString = errorString + Environment.NewLine + "ERROR: Invalid option for /targettype. Allowed are msm and apq";
                        }
                    }
                    if (commandLineObj.chartymin != "")
                    {
                        // TryParse writes straight into tempymin, so the field holds the parsed
                        // value as well as the text box. For example, "-110" gives tempymin -110
                        // and tbYmin "-110".
                        if (double.TryParse(commandLineObj.chartymin, out tempymin))
                            tbYmin.Text = tempymin.ToString();
                        else
                        {
                            ConstructErrorString_numericvalue(ref errorString, "/chartymin");
                        }
                    }

                    if (commandLineObj.chartymax != "")
                    {
                        if (double.TryParse(commandLineObj.chartymax, out tempymax))
                            tbYmax.Text = tempymax.ToString();
                        else
                        {
                            ConstructErrorString_numericvalue(ref errorString, "/chartymax");
                        }
                    }

                    if (commandLineObj.limitTesting != "")
                    {
                        // The mode is chosen by substring in the order off, fixedlimit,
                        // deltawithparent, and each mode reads only its own limit options. With
                        // /limittesting off, any /limitrx0 or /deltalimitrx0 that was given is
                        // ignored without an error.
                        if (commandLineObj.limitTesting.ToLower().Contains("off"))
                        {
                            radioButtonOff.Checked = true;
                        }

                        else if (commandLineObj.limitTesting.ToLower().Contains("fixedlimit"))
                        {
                            // The radio button is ticked before the limits are parsed, so the mode
                            // is set even when a later limit value fails.
                            radioButtonLimitLine.Checked = true;
                            // Each fixed limit is optional; a missing one keeps the text box's
                            // current value.
                            if (commandLineObj.limitRX0 != "")
                            {
                                if (double.TryParse(commandLineObj.limitRX0, out tempVal))
                                    tbLimitLineRX0.Text = Convert.ToString(tempVal);
                                else
                                {
                                    ConstructErrorString_numericvalue(ref errorString, "/limitrx0");
                                }
                            }
                            if (commandLineObj.limitRX1 != "")
                            {
                                if (double.TryParse(commandLineObj.limitRX1, out tempVal))
                                    tbLimitLineRX1.Text = Convert.ToString(tempVal);
                                else
                                {
                                    ConstructErrorString_numericvalue(ref errorString, "/limitrx1");
                                }
                            }
                            if (commandLineObj.limitRX2 != "")
                            {
                                if (double.TryParse(commandLineObj.limitRX2, out tempVal))
                                    tbLimitLineRX2.Text = Convert.ToString(tempVal);
                                else
                                {
                                    ConstructErrorString_numericvalue(ref errorString, "/limitrx2");
                                }
                            }
                            if (commandLineObj.limitRX3 != "")
                            {
                                if (double.TryParse(commandLineObj.limitRX3, out tempVal))
                                    tbLimitLineRX3.Text = Convert.ToString(tempVal);
                                else
                                {
                                    ConstructErrorString_numericvalue(ref errorString, "/limitrx3");
                                }
                            }
                        }
                        else if (commandLineObj.limitTesting.ToLower().Contains("deltawithparent"))
                        {
                            radioButtonDeltaLimit.Checked = true;
                            // The parent data file is loaded immediately from the text box path,
                            // before the delta limits are read. An empty path skips loading.
                            if (commandLineObj.parentdatafilepath != "")
                            {
                                tbParentDataFile.Text = commandLineObj.parentdatafilepath;
                                LoadParentDataFile(tbParentDataFile.Text);
                            }

                            // Delta limits follow the fixed-limit pattern: optional, parsed as
                            // doubles and stored in normalised form.
                            if (commandLineObj.deltaLimitRX0 != "")
                            {
                                if (double.TryParse(commandLineObj.deltaLimitRX0, out tempVal))
                                    tbDeltaLimitRX0.Text = Convert.ToString(tempVal);
                                else
                                {
                                    ConstructErrorString_numericvalue(ref errorString, "/deltalimitrx0");
                                }
                            }
                            if (commandLineObj.deltaLimitRX1 != "")
                            {
                                if (double.TryParse(commandLineObj.deltaLimitRX1, out tempVal))
                                    tbDeltaLimitRX1.Text = Convert.ToString(tempVal);
                                else
                                {
                                    ConstructErrorString_numericvalue(ref errorString, "/deltalimitrx1");
                                }
                            }
                            if (commandLineObj.deltaLimitRX2 != "")
                            {
                                if (double.TryParse(commandLineObj.deltaLimitRX2, out tempVal))
                                    tbDeltaLimitRX2.Text = Convert.ToString(tempVal);
                                else
                                {
                                    ConstructErrorString_numericvalue(ref errorString, "/deltalimitrx2");
                                }
                            }
                            if (commandLineObj.deltaLimitRX3 != "")
                            {
                                if (double.TryParse(commandLineObj.deltaLimitRX3, out tempVal))
                                    tbDeltaLimitRX3.Text = Convert.ToString(tempVal);
                                else
                                {
                                    ConstructErrorString_numericvalue(ref errorString, "/deltalimitrx3");
                                }
                            }
                        }
                        else
                        {
                            // A value matching none of the three modes records this error and
                            // leaves the radio buttons as they were.
                            errorString = errorString + Environment.NewLine + "ERROR: Invalid option for /limittesting. Allowed options are off, fixedlimit and deltawithparent";
                        }
                    }

                    if (commandLineObj.onlineOnExit != "")
                    {
                        if (commandLineObj.onlineOnExit.ToLower().Contains("true"))
                        {
                            cbOnlineModeOnExit.Checked = true;
                        }
                        else if (commandLineObj.onlineOnExit.ToLower().Contains("false"))
                        {
                            cbOnlineModeOnExit.Checked = false;
                        }
                        else
                        {
                            ConstructErrorString_truefalse(ref errorString, "/onlineonexit");
                        }
                    }
                    // This sets autoCloseApp, which is separate from AutoCloseApp_CLI. In the
                    // constructor, only help mode and the error path below set AutoCloseApp_CLI.
                    if (commandLineObj.autoCloseApp != "")
                    {
                        if (commandLineObj.autoCloseApp.ToLower().Contains("true"))
                        {
                            autoCloseApp = true;
                        }
                        else if (commandLineObj.autoCloseApp.ToLower().Contains("false"))
                        {
                            autoCloseApp = false;
                        }
                        else
                        {
                            ConstructErrorString_truefalse(ref errorString, "/autocloseapp");
                        }
                    }

                    {
                        if (commandLineObj.sampleNum != "")
                        {
                            int tempValInt;
                            // The sample count must parse as an integer and is stored as typed; no
                            // range is checked here.
                            if (int.TryParse(commandLineObj.sampleNum, out tempValInt))
                                tbNoOfAverages.Text = commandLineObj.sampleNum;
                            else
                            {
                                ConstructErrorString_numericvalue(ref errorString, "/samplenum");
                            }
                        }
                        if (commandLineObj.startDelay != "")
                        {
                            int tempValInt;
                            // The start delay is checked as an integer within the control's
                            // Minimum/Maximum and then converted to decimal; any other value is
                            // reported as an error.
                            if (int.TryParse(commandLineObj.startDelay, out tempValInt) && tempValInt >= ncStartDelay.Minimum && tempValInt <= ncStartDelay.Maximum)
                                ncStartDelay.Value = Convert.ToDecimal(commandLineObj.startDelay);
                            else
                            {
                                ConstructErrorString_numericvalue(ref errorString, "/startdelay");
                            }
                        }


                        // The beam ID is applied only while its control is enabled, and a
                        // non-integer such as "a" is ignored with no error at all.
                        if (numeric_BmId.Enabled && commandLineObj.beamID != "")
                        {
                            int tempValInt;

                            if (int.TryParse(commandLineObj.beamID, out tempValInt))
                            {
                                // The value is checked against the control's own bounds before it
                                // is assigned. For example, with a range of 0..7, "9" records an
                                // error and "3" is applied.
                                if (tempValInt < numeric_BmId.Minimum || tempValInt > numeric_BmId.Maximum)
                                    ConstructErrorString_numericvalue(ref errorString, "/beamid");
                                else
                                    this.numeric_BmId.Value = tempValInt;
                            }

                        }

                        try
                        {
                            // WLAN modes take the chain as a mask on two check boxes: "1" selects
                            // chain 0 only, "2" chain 1 only, and "3" both. "0" and any other text
                            // throw to the catch.
                            if (cbMode.SelectedItem.ToString().Contains("WLAN"))
                            {
                                if (commandLineObj.chainsub != "")
                                {
                                    // The mask is compared as exact text, so " 1" or "01" reaches
                                    // the final throw.
                                    if(commandLineObj.chainsub == "0")
                                        throw new System.Exception("cbchain 0 value not supported. Please specify valid WLAN chain mask (1, 2 or 3 (i.e.both 1 and 2) )");
                                    if (commandLineObj.chainsub == "1")
                                    {
                                        this.chkBxWLANCh0.Checked = true;
                                        chkBxWLANCh1.Checked = false;
                                    }
                                    else if (commandLineObj.chainsub == "2")
                                    {
                                        this.chkBxWLANCh0.Checked = false;
                                        this.chkBxWLANCh1.Checked = true;
                                    }
                                    else if (commandLineObj.chainsub == "3")
                                    {
                                        this.chkBxWLANCh0.Checked = true;
                                        this.chkBxWLANCh1.Checked = true;
                                    }
                                    else
                                        throw new System.Exception("cbchain value not supported. Please specify valid WLAN chain mask (1, 2 or 3 (i.e.both 1 and 2) )");

                                }
                                else
                                {
                                    // Without /chainsub in a WLAN mode, chain 0 alone is ticked,
                                    // whatever the check boxes held before.
                                    this.chkBxWLANCh0.Checked = true;
                                    this.chkBxWLANCh1.Checked = false;
                                }

                            }
                            else if (cbChain.Enabled)
                            {
                                // Other technologies take the chain from cbChain by exact text
                                // while it is enabled, and use its first entry when the option is
                                // absent.
                                if (commandLineObj.chainsub != "")
                                {
                                    cbChain.SelectedIndex = cbChain.FindStringExact(commandLineObj.chainsub);
                                    if (cbChain.SelectedIndex == -1)
                                        throw new System.Exception();
                                }
                                else
                                    cbChain.SelectedIndex = 0;
                            }
                        }
                        catch (Exception x)
                        {
                            // Failures from both branches end here. The thrown message text is not
                            // used, and the options listed are cbChain's items in either branch.
                            errorString = errorString + Environment.NewLine + "ERROR: Invalid option used with /chainsub. Available options are: ";
                            foreach (string item in cbChain.Items)
                            {
                                errorString = errorString + Environment.NewLine + item;
                            }
                        }
                        // The folder path is copied into the text box without any check.
                        if (commandLineObj.logFolderpath != "")
                            this.tbLogFileFolder.Text = commandLineObj.logFolderpath;

                        // Each of the five channel lists is read only while its check box is
                        // ticked. A new start or stop value must fall inside the control's current
                        // start..stop range.
                        if (chkboxChList1.Checked)
                        {
                            if (commandLineObj.channelStart1 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStart1, out tempValInt))
                                {
                                    // The start is checked first and narrows the range used for
                                    // the stop. With 1..100 set, a start of 50 is accepted, and
                                    // the stop must then lie in 50..100, so 120 or 40 is rejected.
                                    if (tempValInt < ncStart1.Value | tempValInt > ncStop1.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 1 start ");
                                    }
                                    else
                                        ncStart1.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStop1 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStop1, out tempValInt))
                                {
                                    if (tempValInt < ncStart1.Value | tempValInt > ncStop1.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 1 stop ");
                                    }
                                    else
                                        ncStop1.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStep1 != "")
                            {
                                int tempValInt;
                                // Steps accept zero or more. A negative step adds a note to
                                // errorString, which stops the run like any other line there, and
                                // a non-integer step is ignored silently.
                                if (int.TryParse(commandLineObj.channelStep1, out tempValInt))
                                {
                                    if (tempValInt >= 0)
                                        tbStep1.Text = Convert.ToString(tempValInt);
                                    else
                                        errorString = errorString + Environment.NewLine + "Channel step cannot be negative. Using default";
                                }
                            }
                        }

                        // Lists 2 to 5 repeat the same start, stop and step rules, each with its
                        // own controls.
                        if (chkboxChList2.Checked)
                        {
                            if (commandLineObj.channelStart2 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStart2, out tempValInt))
                                {
                                    if (tempValInt < ncStart2.Value | tempValInt > ncStop2.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 2 start ");
                                    }
                                    else
                                        ncStart2.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStop2 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStop2, out tempValInt))
                                {
                                    if (tempValInt < ncStart2.Value | tempValInt > ncStop2.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 2 stop ");
                                    }
                                    else
                                        ncStop2.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStep2 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStep2, out tempValInt))
                                {
                                    if (tempValInt >= 0)
                                        tbStep2.Text = Convert.ToString(tempValInt);
                                    else
                                        errorString = errorString + Environment.NewLine + "Channel step cannot be negative. Using default";
                                }
                            }
                        }

                        if (chkboxChList3.Checked)
                        {
                            if (commandLineObj.channelStart3 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStart3, out tempValInt))
                                {
                                    if (tempValInt < ncStart3.Value | tempValInt > ncStop3.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 3 start ");
                                    }
                                    else
                                        ncStart3.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStop3 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStop3, out tempValInt))
                                {
                                    if (tempValInt < ncStart3.Value | tempValInt > ncStop3.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 3 stop ");
                                    }
                                    else
                                        ncStop3.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStep3 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStep3, out tempValInt))
                                {
                                    if (tempValInt >= 0)
                                        tbStep3.Text = Convert.ToString(tempValInt);
                                    else
                                        errorString = errorString + Environment.NewLine + "Channel step cannot be negative. Using default";
                                }
                            }
                        }

                        if (chkboxChList4.Checked)
                        {
                            if (commandLineObj.channelStart4 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStart4, out tempValInt))
                                {
                                    if (tempValInt < ncStart4.Value | tempValInt > ncStop4.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 4 start ");
                                    }
                                    else
                                        ncStart4.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStop4 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStop4, out tempValInt))
                                {
                                    if (tempValInt < ncStart4.Value | tempValInt > ncStop4.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 4 stop ");
                                    }
                                    else
                                        ncStop4.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStep4 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStep4, out tempValInt))
                                {
                                    if (tempValInt >= 0)
                                        tbStep4.Text = Convert.ToString(tempValInt);
                                    else
                                        errorString = errorString + Environment.NewLine + "Channel step cannot be negative. Using default";
                                }
                            }
                        }

                        if (chkboxChList5.Checked)
                        {
                            if (commandLineObj.channelStart5 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStart5, out tempValInt))
                                {
                                    if (tempValInt < ncStart5.Value | tempValInt > ncStop5.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 5 start ");
                                    }
                                    else
                                        ncStart5.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStop5 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStop5, out tempValInt))
                                {
                                    if (tempValInt < ncStart5.Value | tempValInt > ncStop5.Value)
                                    {
                                        ConstructErrorString_chStartStop(ref errorString, "Ch list 5 stop ");
                                    }
                                    else
                                        ncStop5.Value = tempValInt;
                                }
                            }
                            if (commandLineObj.channelStep5 != "")
                            {
                                int tempValInt;
                                if (int.TryParse(commandLineObj.channelStep5, out tempValInt))
                                {
                                    if (tempValInt >= 0)
                                        tbStep5.Text = Convert.ToString(tempValInt);
                                    else
                                        errorString = errorString + Environment.NewLine + "Channel step cannot be negative. Using default";
                                }
                            }
                        }

                        // The single GNSS channel is set only when single-channel mode is ticked,
                        // and a non-integer value is skipped without an error line.
                        if (chkBoxSingleChMode.Checked && commandLineObj.gnssChan != "")
                        {
                            int temp;
                            if (int.TryParse(commandLineObj.gnssChan, out temp))
                            {
                                // Convert.ToDecimal turns the parsed int into the type that
                                // NumericUpDown.Value takes.
                                this.ncSingleChannel.Value = Convert.ToDecimal(temp);
                            }
                        }

                        // The prefix is kept both in the field and in tbLogFilePrefix.
                        if (commandLineObj.logFilePrefix != "")
                        {
                            logFilePrefix = commandLineObj.logFilePrefix;
                            this.tbLogFilePrefix.Text = logFilePrefix;
                        }
                        if (commandLineObj.run != "")
                        {
                            // /run is checked before ValidateTestInfo but acted on only after it,
                            // so a bad /run value also blocks the run.
                            if (!commandLineObj.run.ToLower().Contains("true") && !commandLineObj.run.ToLower().Contains("false"))
                                ConstructErrorString_truefalse(ref errorString, "/run");
                        }
                        // Runs once every option has been applied, so it sees the final control
                        // states. The decision below uses errorString as it stands after this
                        // call.
                        ValidateTestInfo();
                        // Any text at all in errorString counts as failure, including the parser's
                        // messages and the negative-step notes.
                        if (errorString == "")
                        {
                            if (commandLineObj.run != "")
                            {
                                // With no errors, /run true starts the run through
                                // RunStopButtonevent and leaves the constructor. /run false, or no
                                // /run, leaves the configured form in place without starting.
                                if (commandLineObj.run.ToLower().Contains("true"))
                                {
                                    RunStopButtonevent();
                                    return;
                                }
                            }
                        }
                        else
                        {
                            // The error path prints every collected line to the attached console,
                            // ending with the exit note.
                            errorString = errorString + Environment.NewLine + "Exiting because of invalid arguments";
                            Console.WriteLine(errorString);
                            // The exit code is set before LogAutomationError runs, so both the
                            // printed text and the code are in place when it is called.
                            appExitErrorCode = (int)AppExitErrorCodes.ERROR_INPUT_VALIDATION;
                            LogAutomationError();
                            // This reads /autocloseapp directly, with the same test as the setting
                            // above.
                            if (commandLineObj.autoCloseApp.ToLower().Contains("true"))
                            {
                                AutoCloseApp_CLI = true;
                            }
                        }
                    }
                }
            }
        }
    }
}
