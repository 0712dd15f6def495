/*
 * Runs a noise-profiling measurement and turns the values it receives into Result records and
 * chart points. Init builds three callback delegates (sweep data, abort check, error message),
 * loads the test library through a kernel object and reads a debug-logging flag from a config
 * file. TestWrapper checks the phone, sets FTM mode for WWAN modes other than 5G, starts timer1
 * and calls NPTGUI_RUN. rssiCBack copies each sweep point's raw buffers, flags transients, appends
 * a Result to ResList and hands the values to PlotValues on the UI thread. errorMessage stores the
 * latest error in errorString and sets appExitErrorCode, which TestWrapper's catch and
 * LogAutomationError use when the run ends.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.IO;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using System.Windows.Forms.DataVisualization.Charting;
using System.Linq;

using HIVECOMKERNELLib;

namespace NPTGUI
{
    public partial class MainForm : Form
    {
        /// <summary>
        /// Writes errorString to a time-stamped text file and, when appExitErrorCode equals
        /// ERROR_COMMAND_FAIL, also copies PhoneLog.txt from the same folder under a name with the
        /// same suffix. The suffix is logFilePrefix plus the current time to the second. Two calls
        /// in the same second therefore build the same names: File.WriteAllText overwrites the
        /// earlier error log, while File.Copy, which is not told to overwrite, throws and is
        /// reported by the second catch.
        /// </summary>
        private void LogAutomationError()
        {
            //Create folder for storing log files
            String folderName = "C:\\Talvavan\\QDART\\Temp\\";
            // The folder is created only when missing. An exception from CreateDirectory is not
            // caught in this method and goes to the caller. A null result makes the method report
            // and return before any file is written.
            if (!Directory.Exists(folderName))
            {
                DirectoryInfo ds = Directory.CreateDirectory(folderName);
                if (ds == null)
                {
                    ShowMessageBoxWrapper("Directory creation failed. Check Log File folder name and permissions", "Directory Create Failed");
                    return;
                }
            }
            // The format has no separators and runs from two-digit year down to seconds, so a time
            // of 14:05:09 makes the name end in 140509.
            String currTime = DateTime.Now.ToString("yyMMddHHmmss");

            // This field holds the error log's file name without folder or extension, built from
            // the same parts as the name written below, so other code can rebuild it.
            automationLogFile_prefix = "\\QDART_NPTAutomationErrorLog_"
                + logFilePrefix
                + "_" + currTime;
            try
            {
                //Save Application Error log to a file
                File.WriteAllText(folderName + "\\QDART_NPTAutomationErrorLog_"
                   + logFilePrefix
                   + "_" + currTime + ".txt", errorString);
            }
            catch (Exception e1)
            {
                // A failed error-log write is only reported; the method still goes on to try the
                // phone log copy.
                ShowMessageBoxWrapper(e1.Message + "Automation Error log save failed", "");
            }
            try
            {
                // errorMessage sets this code, so the phone log is copied only after the library
                // has reported an error through that callback.
                if (appExitErrorCode == (int)AppExitErrorCodes.ERROR_COMMAND_FAIL)
                    File.Copy(folderName + "\\PhoneLog.txt", folderName + "\\PhoneLog_"
                   + logFilePrefix
                   + "_" + currTime + ".txt");

            }
            catch (Exception e2)
            {
                ShowMessageBoxWrapper(e2.Message + "Saving a copy of Phone Log failed", "");
            }
        }

        /// <summary>
        /// Appends through the ref argument and also returns the new value, so a caller can use
        /// either. For example, sArgument "-x" adds a new line reading "ERROR: Invalid option used
        /// for -x. Valid options are true or false". Repeated calls pile up, one message per line.
        /// </summary>
        private string ConstructErrorString_truefalse(ref string errorString, string sArgument)
        {
            errorString += Environment.NewLine + "ERROR: Invalid option used for "
                + sArgument + ". Valid options are true or false";
            return errorString;

        }

        /// <summary>
        /// Same pattern as the true/false variant but returns nothing, so the message is seen only
        /// through the ref argument.
        /// </summary>
        private void ConstructErrorString_numericvalue(ref string errorString, string sArgument)
        {
            errorString += Environment.NewLine + "ERROR: Value provided with "
                + sArgument + " is not a valid number";

        }

        /// <summary>
        /// Adds the out-of-range channel message on a new line. The range itself is checked by the
        /// caller.
        /// </summary>
        private void ConstructErrorString_chStartStop(ref string errorString, string sArgument)
        {
            errorString += Environment.NewLine + "ERROR: Value provided for "
                + sArgument + " channel is out of valid range";

        }

        /// <summary>What to do on creation.</summary>
        private void Init()
        {
            // Holding the three delegates in fields keeps each one referenced for the life of the
            // form, which matters when they are handed to unmanaged code that may call them at any
            // time.
            rssiCB = new rssiCallBackDelegateType(rssiCBack);
            checkAbortCB = new checkAbortCallBackDelegateType(checkAbort);
            errorMsgCB = new errorMessageCallBackDelegateType(errorMessage);

            // The kernel object loads the library named by nptDllName. info is passed by reference
            // for the loader to fill, and this method does not read it after the call.
            HKernelClass tLoaderKernel = new HKernelClass();
            string info = "";

            tLoaderKernel.LoadTestDLL(MainForm.nptDllName, ref info);

            // Check if the tool needs to log debug messages
            DebugLoggingEnabled = true; //Default is set to true
            // Logging stays on unless the config file, looked up relative to the working
            // directory, has a line whose first comma-separated field is ENABLEDEBUGLOGGING in any
            // case. The second field then decides: TRUE in any case turns logging on, and anything
            // else, including "true " with a trailing space, turns it off. If several such lines
            // appear, the last one wins. A matching line with no comma makes words[1] throw; the
            // catch shows the message and the remaining lines are not read.
            try
            {
                if (File.Exists("QDART_NoiseProfilingToolConfig.txt"))
                {
                    string[] words = null;
                    using (StreamReader sr = new StreamReader("QDART_NoiseProfilingToolConfig.txt"))
                    {
                        while (sr.Peek() >= 0)
                        {
                            String s = sr.ReadLine();
                            words = s.Split(',');
                            if (words.Length > 0)
                            {
                                if (words[0].ToUpper() == "ENABLEDEBUGLOGGING")
                                {
                                    if (words[1].ToUpper() == "TRUE")
                                    {
                                        DebugLoggingEnabled = true;
                                    }
                                    else
                                    {
                                        DebugLoggingEnabled = false;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Let the user know what went wrong.
                ShowMessageBoxWrapper(e.Message, "Exception");
            }
        }

        private void errorMessage(IntPtr msg)
        {

            // Convert from ANSI string to .net string

            string netString = Marshal.PtrToStringAnsi(msg);
            // The new message replaces errorString rather than adding to it, so only the latest
            // library error is kept. TestWrapper's catch later appends the exception text to this
            // value before showing and logging it.
            errorString = netString;
            ShowMessageBoxWrapper("Error Message: " + netString, "Error message from dll");
            appExitErrorCode = (int)AppExitErrorCodes.ERROR_COMMAND_FAIL; // assign error code for log file name
        }

        // Callback from device with Sweep Data
        // we need to use preamble data here
        private void rssiCBack(int channelC0, double freqC0, double rssiC0,
            IntPtr rawrssic0buffer,
            int channelC1, double freqC1, double rssiC1,
            IntPtr rawrssic1buffer,
            int channelC2, double freqC2, double rssiC2,
            IntPtr rawrssic2buffer,
            int channelC3, double freqC3, double rssiC3,
            IntPtr rawrssic3buffer,
            int rawbuffersize)
        {

            // Each call builds one Result and stores it in ResList, then plots it. C0 is always
            // filled. C1 is filled only when diversity is checked, or when the mode contains WLAN
            // with chain mask 3. C2 and C3 are filled only when cb_LTEC2C3 is checked and the mode
            // contains LTE or SUB6. Any exception, such as Max or Average on an empty buffer when
            // rawbuffersize is 0 and transient checking is on, is shown in a message box, and that
            // point is neither stored nor plotted.
            try
            {
                Result DataRes = new Result();
                DataRes.channelC0 = channelC0;
                DataRes.freqC0 = freqC0;
                DataRes.rssiC0 = rssiC0;
                // The pattern gives a 12-hour time with AM/PM, such as 2:05:09 PM, after a
                // month-day-year date.
                DataRes.DateTimeStamp = DateTime.Now.ToString("MM-dd-yyyy h:mm:ss tt");

                //Marker size is used to mark the data points where transient signals are present till readjust is performed
                int marker_c0 = 0;
                // A marker stays 0 unless a transient is found. PlotValues styles only the two
                // transient sizes, so a 0 leaves the point with the series' default marker.
                int marker_c1 = 0;
                int marker_c2 = 0;
                int marker_c3 = 0;

                double[] array;
                // Marshal.Copy reads exactly rawbuffersize doubles from the pointer, so each
                // native buffer must hold at least that many. The same size is used for all four
                // chains.
                array = new Double[rawbuffersize];
                Marshal.Copy(rawrssic0buffer, array, 0, rawbuffersize);
                // All four lists are created on every call, so unused chains carry empty lists
                // rather than null.
                DataRes.rawrssiC0list = new List<double>();
                DataRes.rawrssiC1list = new List<double>();
                DataRes.rawrssiC2list = new List<double>();
                DataRes.rawrssiC3list = new List<double>();
                foreach (Double val in array)
                {
                    DataRes.rawrssiC0list.Add(val);
                }

                //Transient check for C0                   
                if (cbTransientCheck.Checked)
                {
                    // A chain is flagged when its peak raw reading sits more than 6 above the mean
                    // of its raw buffer, or, outside WLAN modes, more than 3. For example, a peak
                    // of -80 with a mean of -84 gives 4, which marks a non-WLAN point but not a
                    // WLAN point.
                    if ((array.Max() - array.Average()) > 6)
                    {
                        marker_c0 = MARKER_SIZE_6DB_TRANSIENT;
                    }
                    else if ((array.Max() - array.Average()) > 3 && !(cbMode.SelectedItem.ToString().ToLower().Contains("wlan")))
                    {
                        marker_c0 = MARKER_SIZE_3DB_TRANSIENT;
                    }
                }
                
                // This condition must match the one in PlotValues so that stored Results and
                // plotted series cover the same chains. Here the mode test is case-sensitive
                // "WLAN", while the transient threshold test lowercases the mode first. A chain
                // mask of 3 is compared through its string form.
                if (cbDiversity.Checked || (cbMode.SelectedItem.ToString().Contains("WLAN") && WLANrxChainMask.ToString() == "3"))
                {
                    DataRes.channelC1 = channelC1;
                    DataRes.freqC1 = freqC1;
                    DataRes.rssiC1 = rssiC1;
                    double[] arrayC1;
                    arrayC1 = new Double[rawbuffersize];
                    Marshal.Copy(rawrssic1buffer, arrayC1, 0, rawbuffersize);

                    foreach (Double val in arrayC1)
                    {
                        DataRes.rawrssiC1list.Add(val);
                    }

                    //Transient check for C1                  
                    if (cbTransientCheck.Checked)
                    {
                        if ((arrayC1.Max() - arrayC1.Average()) > 6)
                        {
                            marker_c1 = MARKER_SIZE_6DB_TRANSIENT;
                        }
                        else if ((arrayC1.Max() - arrayC1.Average()) > 3 && !(cbMode.SelectedItem.ToString().ToLower().Contains("wlan")))
                        {
                            marker_c1 = MARKER_SIZE_3DB_TRANSIENT;
                        }
                    }
                }
                else
                {
                    // Every unused chain in this method gets the same fixed values: channel 0,
                    // frequency 0 and rssi 9999.
                    DataRes.channelC1 = 0;
                    DataRes.freqC1 = 0;
                    DataRes.rssiC1 = 9999;
                }
                
                if (cb_LTEC2C3.Checked)
                {
                    // Unlike C0 and C1, the 3-point transient test for C2 and C3 has no WLAN
                    // exclusion, so crossing 3 alone is enough to set the smaller marker.
                    if (cbMode.SelectedItem.ToString().Contains("LTE") || cbMode.SelectedItem.ToString().Contains("SUB6"))
                    {
                        DataRes.channelC2 = channelC2;
                        DataRes.freqC2 = freqC2;
                        DataRes.rssiC2 = rssiC2;
                        double[] arrayC2;
                        arrayC2 = new Double[rawbuffersize];
                        Marshal.Copy(rawrssic2buffer, arrayC2, 0, rawbuffersize);
                        foreach (Double val in arrayC2)
                        {
                            DataRes.rawrssiC2list.Add(val);
                        }

                        //Transient check for C2                  
                        if (cbTransientCheck.Checked)
                        {
                            if ((arrayC2.Max() - arrayC2.Average()) > 6)
                            {
                                marker_c2 = MARKER_SIZE_6DB_TRANSIENT;
                            }
                            else if ((arrayC2.Max() - arrayC2.Average()) > 3)
                            {
                                marker_c2 = MARKER_SIZE_3DB_TRANSIENT;
                            }
                        }

                        DataRes.channelC3 = channelC3;
                        DataRes.freqC3 = freqC3;
                        DataRes.rssiC3 = rssiC3;
                        double[] arrayC3;
                        arrayC3 = new Double[rawbuffersize];
                        Marshal.Copy(rawrssic3buffer, arrayC3, 0, rawbuffersize);
                        foreach (Double val in arrayC3)
                        {
                            DataRes.rawrssiC3list.Add(val);
                        }

                        //Transient check for C3
                        if (cbTransientCheck.Checked)
                        {
                            if ((arrayC3.Max() - arrayC3.Average()) > 6)
                            {
                                marker_c3 = MARKER_SIZE_6DB_TRANSIENT;
                            }
                            else if ((arrayC3.Max() - arrayC3.Average()) > 3)
                            {
                                marker_c3 = MARKER_SIZE_3DB_TRANSIENT;
                            }
                        }
                    }
                    else
                    {                        
                        DataRes.channelC2 = 0;
                        DataRes.freqC2 = 0;
                        DataRes.rssiC2 = 9999;
                        DataRes.channelC3 = 0;
                        DataRes.freqC3 = 0;
                        DataRes.rssiC3 = 9999;
                    }
                }
                else
                {
                    DataRes.channelC2 = 0;
                    DataRes.freqC2 = 0;
                    DataRes.rssiC2 = 9999;
                    DataRes.channelC3 = 0;
                    DataRes.freqC3 = 0;
                    DataRes.rssiC3 = 9999;
                }

                // The Result is stored on the calling thread before plotting is queued, so ResList
                // can hold a point that is not yet drawn.
                ResList.Add(DataRes);

                // From another thread, the chart update is posted with BeginInvoke and this method
                // returns without waiting. The captured channels, values and markers are not
                // changed after this point, so the posted call sees the same numbers.
                if (this.InvokeRequired)
                {
                    this.BeginInvoke((MethodInvoker)delegate
                    {
                        PlotValues(channelC0, freqC0, rssiC0,
                            marker_c0,
                            channelC1, freqC1, rssiC1,
                            marker_c1,
                            channelC2, freqC2, rssiC2,
                            marker_c2,
                            channelC3, freqC3, rssiC3,
                            marker_c3);
                    });
                }
                else
                {
                    PlotValues(channelC0, freqC0, rssiC0,
                        marker_c0,
                        channelC1, freqC1, rssiC1,
                        marker_c1,
                        channelC2, freqC2, rssiC2,
                        marker_c2,
                        channelC3, freqC3, rssiC3,
                        marker_c3);
                }

                // This status post uses BeginInvoke without checking InvokeRequired, so it is
                // queued even when already on the UI thread. It needs the form's window handle to
                // exist.
                this.BeginInvoke((MethodInvoker)delegate
                {
                    SetTestStatus("Test is now running...");
                });
            }
            catch (Exception err)
            {
                ShowMessageBoxWrapper(err.Message, "Error");
            }
        }

        // Plot new value
        private void PlotValues(int channelC0, double freqC0, double rssiC0, int markerSizeC0,
            int channelC1, double freqC1, double rssiC1, int markerSizeC1,
            int channelC2, double freqC2, double rssiC2, int markerSizeC2,
            int channelC3, double freqC3, double rssiC3, int markerSizeC3)
        {
            // The x label puts channel and frequency on two lines: channel 10 and frequency 2412.5
            // give "10", a line break, then "2412.5". Count - 1 below always points at the point
            // just added.
            chart1.Series[seriesName].Points.AddXY(channelC0 + Environment.NewLine + freqC0, rssiC0);
            // The marker size constants also serve as type codes. MARKER_SIZE_3DB_TRANSIENT gives
            // a dark blue Star5 and MARKER_SIZE_6DB_TRANSIENT a dark blue Star10, each at that
            // size. Any other value leaves the point unchanged.
            if (markerSizeC0 == MARKER_SIZE_3DB_TRANSIENT)
            {
                chart1.Series[seriesName].Points[chart1.Series[seriesName].Points.Count - 1].MarkerColor = Color.DarkBlue;
                chart1.Series[seriesName].Points[chart1.Series[seriesName].Points.Count - 1].MarkerSize = MARKER_SIZE_3DB_TRANSIENT;
                chart1.Series[seriesName].Points[chart1.Series[seriesName].Points.Count - 1].MarkerStyle = MarkerStyle.Star5;
            }
            else if (markerSizeC0 == MARKER_SIZE_6DB_TRANSIENT)
            {
                chart1.Series[seriesName].Points[chart1.Series[seriesName].Points.Count - 1].MarkerColor = Color.DarkBlue;
                chart1.Series[seriesName].Points[chart1.Series[seriesName].Points.Count - 1].MarkerSize = MARKER_SIZE_6DB_TRANSIENT;
                chart1.Series[seriesName].Points[chart1.Series[seriesName].Points.Count - 1].MarkerStyle = MarkerStyle.Star10;
            }

            // The limit point uses the data point's x label and takes its y from the RX0 limit box
            // text as it reads at each call, so editing the box mid-run changes later points.
            if (radioButtonLimitLine.Checked)
                chart1.Series[seriesNameLimitC0].Points.AddXY(channelC0 + Environment.NewLine + freqC0, tbLimitLineRX0.Text);

            Result DataRes = new Result();
            // Every reference record with exactly the same C0 frequency, compared as doubles, adds
            // a parent point and is checked. The running maximum changes only when the delta
            // exceeds both MaxDeltaLimitRX0 and the previous maximum. Example: with limit 3 and
            // previous maximum 4, a reading of -70 against a reference of -75 gives 5, so 5 is
            // shown with its channel, frequency and "Yes". A later delta of 4.5 then changes
            // nothing.
            if (radioButtonDeltaLimit.Checked)
            {
                foreach (Result rs in ParentDataResList)
                {
                    if (rs.freqC0 == freqC0)
                    {
                        DataRes = rs;
                        chart1.Series[seriesNameParentC0].Points.AddXY(channelC0 + Environment.NewLine + freqC0, DataRes.rssiC0);
                        if ((rssiC0 - DataRes.rssiC0) > MaxDeltaLimitRX0)
                        {
                            if ((rssiC0 - DataRes.rssiC0) > MaxDeltaRX0)
                            {
                                MaxDeltaRX0 = Math.Round((rssiC0 - DataRes.rssiC0), 2);
                                tbMaxDeltaRX0.Text = MaxDeltaRX0.ToString();
                                tbMaxChanRX0.Text = channelC0.ToString();
                                tbMaxFreqRX0.Text = freqC0.ToString();
                                tbLimitExcdRX0.Text = "Yes";
                            }
                        }
                    }
                }
            }

            // C1 is plotted when diversity is on, or when the mode is WLAN with chain mask 3, as
            // InitializeChart adds its series.
            if (cbDiversity.Checked || ((cbMode.SelectedItem.ToString().Contains("WLAN")) && WLANrxChainMask.ToString() == "3"))
            {
                // C1 points use C1's own channel and frequency for x.
                chart1.Series[seriesNameC1].Points.AddXY(channelC1 + Environment.NewLine + freqC1, rssiC1);
                if (markerSizeC1 == MARKER_SIZE_3DB_TRANSIENT)
                {
                    chart1.Series[seriesNameC1].Points[chart1.Series[seriesNameC1].Points.Count - 1].MarkerColor = Color.DarkBlue;
                    chart1.Series[seriesNameC1].Points[chart1.Series[seriesNameC1].Points.Count - 1].MarkerSize = MARKER_SIZE_3DB_TRANSIENT;
                    chart1.Series[seriesNameC1].Points[chart1.Series[seriesNameC1].Points.Count - 1].MarkerStyle = MarkerStyle.Star5;
                }
                else if (markerSizeC1 == MARKER_SIZE_6DB_TRANSIENT)
                {
                    chart1.Series[seriesNameC1].Points[chart1.Series[seriesNameC1].Points.Count - 1].MarkerColor = Color.DarkBlue;
                    chart1.Series[seriesNameC1].Points[chart1.Series[seriesNameC1].Points.Count - 1].MarkerSize = MARKER_SIZE_6DB_TRANSIENT;
                    chart1.Series[seriesNameC1].Points[chart1.Series[seriesNameC1].Points.Count - 1].MarkerStyle = MarkerStyle.Star10;
                }

                if (radioButtonLimitLine.Checked)
                    chart1.Series[seriesNameLimitC1].Points.AddXY(channelC0 + Environment.NewLine + freqC0, tbLimitLineRX1.Text);

                DataRes = new Result();
                if (radioButtonDeltaLimit.Checked)
                {
                    foreach (Result rs in ParentDataResList)
                    {
                        if (rs.freqC0 == freqC0)
                        {
                            DataRes = rs;
                            chart1.Series[seriesNameParentC1].Points.AddXY(channelC0 + Environment.NewLine + freqC0, DataRes.rssiC1);
                            if ((rssiC1 - DataRes.rssiC1) > MaxDeltaLimitRX1)
                            {
                                if ((rssiC1 - DataRes.rssiC1) > MaxDeltaRX1)
                                {
                                    MaxDeltaRX1 = Math.Round((rssiC1 - DataRes.rssiC1), 2);
                                    tbMaxDeltaRX1.Text = MaxDeltaRX1.ToString();
                                    tbMaxChanRX1.Text = channelC0.ToString();
                                    tbMaxFreqRX1.Text = freqC0.ToString();
                                    tbLimitExcdRX1.Text = "Yes";
                                }
                            }
                        }
                    }
                }
            }

            // Same condition as in rssiCBack. Here x labels, reference matching and the reported
            // channel all use each chain's own channel and frequency.
            if (cb_LTEC2C3.Checked)
            {
                if (cbMode.SelectedItem.ToString().Contains("LTE") || cbMode.SelectedItem.ToString().Contains("SUB6"))
                {
                    chart1.Series[seriesNameC2].Points.AddXY(channelC2 + Environment.NewLine + freqC2, rssiC2);
                    if (markerSizeC2 == MARKER_SIZE_3DB_TRANSIENT)
                    {
                        chart1.Series[seriesNameC2].Points[chart1.Series[seriesNameC2].Points.Count - 1].MarkerColor = Color.DarkBlue;
                        chart1.Series[seriesNameC2].Points[chart1.Series[seriesNameC2].Points.Count - 1].MarkerSize = MARKER_SIZE_3DB_TRANSIENT;
                        chart1.Series[seriesNameC2].Points[chart1.Series[seriesNameC2].Points.Count - 1].MarkerStyle = MarkerStyle.Star5;
                    }
                    else if (markerSizeC2 == MARKER_SIZE_6DB_TRANSIENT)
                    {
                        chart1.Series[seriesNameC2].Points[chart1.Series[seriesNameC2].Points.Count - 1].MarkerColor = Color.DarkBlue;
                        chart1.Series[seriesNameC2].Points[chart1.Series[seriesNameC2].Points.Count - 1].MarkerSize = MARKER_SIZE_6DB_TRANSIENT;
                        chart1.Series[seriesNameC2].Points[chart1.Series[seriesNameC2].Points.Count - 1].MarkerStyle = MarkerStyle.Star10;
                    }

                    if (radioButtonLimitLine.Checked)
                        chart1.Series[seriesNameLimitC2].Points.AddXY(channelC2 + Environment.NewLine + freqC2, tbLimitLineRX2.Text);

                    DataRes = new Result();
                    if (radioButtonDeltaLimit.Checked)
                    {
                        foreach (Result rs in ParentDataResList)
                        {
                            if (rs.freqC2 == freqC2)
                            {
                                DataRes = rs;
                                chart1.Series[seriesNameParentC2].Points.AddXY(channelC2 + Environment.NewLine + freqC2, DataRes.rssiC2);
                                if ((rssiC2 - DataRes.rssiC2) > MaxDeltaLimitRX2)
                                {
                                    if ((rssiC2 - DataRes.rssiC2) > MaxDeltaRX2)
                                    {
                                        MaxDeltaRX2 = Math.Round((rssiC2 - DataRes.rssiC2), 2);
                                        tbMaxDeltaRX2.Text = MaxDeltaRX2.ToString();
                                        tbMaxChanRX2.Text = channelC2.ToString();
                                        tbMaxFreqRX2.Text = freqC2.ToString();
                                        tbLimitExcdRX2.Text = "Yes";
                                    }
                                }
                            }
                        }
                    }

                    // C3 repeats C2's steps with its own series, limit box and running maximum.
                    chart1.Series[seriesNameC3].Points.AddXY(channelC3 + Environment.NewLine + freqC3, rssiC3);
                    if (markerSizeC3 == MARKER_SIZE_3DB_TRANSIENT)
                    {
                        chart1.Series[seriesNameC3].Points[chart1.Series[seriesNameC3].Points.Count - 1].MarkerColor = Color.DarkBlue;
                        chart1.Series[seriesNameC3].Points[chart1.Series[seriesNameC3].Points.Count - 1].MarkerSize = MARKER_SIZE_3DB_TRANSIENT;
                        chart1.Series[seriesNameC3].Points[chart1.Series[seriesNameC3].Points.Count - 1].MarkerStyle = MarkerStyle.Star5;
                    }
                    else if (markerSizeC3 == MARKER_SIZE_6DB_TRANSIENT)
                    {
                        chart1.Series[seriesNameC3].Points[chart1.Series[seriesNameC3].Points.Count - 1].MarkerColor = Color.DarkBlue;
                        chart1.Series[seriesNameC3].Points[chart1.Series[seriesNameC3].Points.Count - 1].MarkerSize = MARKER_SIZE_6DB_TRANSIENT;
                        chart1.Series[seriesNameC3].Points[chart1.Series[seriesNameC3].Points.Count - 1].MarkerStyle = MarkerStyle.Star10;
                    }

                    if (radioButtonLimitLine.Checked)
                        chart1.Series[seriesNameLimitC3].Points.AddXY(channelC3 + Environment.NewLine + freqC3, tbLimitLineRX3.Text);

                    DataRes = new Result();
                    if (radioButtonDeltaLimit.Checked)
                    {
                        foreach (Result rs in ParentDataResList)
                        {
                            if (rs.freqC3 == freqC3)
                            {
                                DataRes = rs;
                                chart1.Series[seriesNameParentC3].Points.AddXY(channelC3 + Environment.NewLine + freqC3, DataRes.rssiC3);
                                if ((rssiC3 - DataRes.rssiC3) > MaxDeltaLimitRX3)
                                {
                                    if ((rssiC3 - DataRes.rssiC3) > MaxDeltaRX3)
                                    {
                                        MaxDeltaRX3 = Math.Round((rssiC3 - DataRes.rssiC3), 2);
                                        tbMaxDeltaRX3.Text = MaxDeltaRX3.ToString();
                                        tbMaxChanRX3.Text = channelC3.ToString();
                                        tbMaxFreqRX3.Text = freqC3.ToString();
                                        tbLimitExcdRX3.Text = "Yes";
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        // Start the test
        private void TestWrapper()
        {
            // Each control change here is posted with BeginInvoke. The posts run in order on the
            // UI thread while this method goes on without waiting.
            bool bPhoneConnected = false;
            try
            {
                bPhoneConnected = CheckPhoneConnection();

                // Two separate posts run in order, so the label reads filePath only after
                // InitializeFilePath has run.
                this.BeginInvoke((MethodInvoker)delegate
                {
                    InitializeFilePath();
                });
                this.BeginInvoke((MethodInvoker)delegate
                {
                    lbRunInfo.Text = filePath;
                });

                // Something is wrong, phone does not exist.
                if (!bPhoneConnected)
                {

                    // With no phone, the UI is restored and the method returns. In command-line
                    // mode it instead sets the connection-failed exit code and throws, so the
                    // catch below writes the log and may exit the application.
                    ShowMessageBoxWrapper("Phone is not connected. Please connect phone and retry", "Phone not Found!");
                    this.BeginInvoke((MethodInvoker)delegate
                    {

                        EnableGroupBoxes(true);
                    });
                    Shutdown();
                    this.BeginInvoke((MethodInvoker)delegate
                    {
                        bnRunStop.Text = "Run";
                    });

                    if (commandLineMode == true)
                    {
                        appExitErrorCode = (int)AppExitErrorCodes.ERROR_DEVICE_CONNECTION_FAILED; //assign error code for logfile name
                        throw new Exception("No Phone/Device detected");
                    }
                    return;
                }

                // FTM mode is set only for WWAN modes other than 5G. A zero result stops the run
                // by returning, not by throwing, so the catch's logging and automatic exit do not
                // run in this case.
                if (IsSelectedModeWWAN == true && IsSelectedModeWWAN5G == false)
                {
                    // Set the phone in FTM mode
                    byte success = SetFTMMode();

                    // Cannot proceed if cannot set pone in FTM mode
                    // This would happen if wrong port is selected, test is running
                    // or if phone does not not support the FTM mode
                    if (success == 0)
                    {
                        ShowMessageBoxWrapper("Failed to set phone to FTM mode",
                            "Set FTM Mode failed!");

                        this.BeginInvoke((MethodInvoker)delegate
                        {
                            EnableGroupBoxes(true);
                        });
                        Shutdown();
                        this.BeginInvoke((MethodInvoker)delegate
                        {
                            bnRunStop.Text = "Run";
                        });
                        return;
                    }
                }

                // The timer is started before the device is initialized and stays on until the
                // catch below disables it.
                this.BeginInvoke((MethodInvoker)delegate
                {
                    timer1.Enabled = true;
                });

                // Update progress
                this.BeginInvoke((MethodInvoker)delegate
                {
                    SetTestStatus("Wait. Initializing device...");
                });

                // NPTGUI_RUN is called on this thread and blocks it. Sweep data arrives through
                // the callbacks while it runs, and any exception it throws goes to the catch
                // below.
                NPTGUI_RUN();                   
            }
            catch (Exception err)
            {
                Shutdown();
                // errorString may already hold a message from errorMessage. The exception text is
                // appended to it, and the combined text is shown and, in command-line mode,
                // written to disk by LogAutomationError.
                errorString = errorString + "Error: " + err.Message;
                ShowMessageBoxWrapper(errorString, "ERROR Encountered");
                if (commandLineMode == true)
                    LogAutomationError();

                this.BeginInvoke((MethodInvoker)delegate
                {
                    EnableGroupBoxes(true);
                });
                Shutdown();
                timer1.Enabled = false;
                this.BeginInvoke((MethodInvoker)delegate
                {
                    bnRunStop.Text = "Run";
                });
                this.BeginInvoke((MethodInvoker)delegate
                {
                    SetTestStatus("No test running");
                });
                // The exit code and Application.Exit are queued as two posts that run in that
                // order, so the process exits with the value appExitErrorCode holds when this
                // block runs.
                if ((commandLineMode == true) && (autoCloseApp == true))
                {
                    this.BeginInvoke((MethodInvoker)delegate
                    {
                        System.Environment.ExitCode = appExitErrorCode;
                    });

                    this.BeginInvoke((MethodInvoker)delegate
                    {
                        Application.Exit();
                    });
                }
            }
        }

        private void Form1_FormClosing(object sender, FormClosingEventArgs e)
        {
        }


        /// <summary>
        /// Sets all seven settings group boxes to one state. The paths shown here pass true, to
        /// unlock the settings after a run fails or ends early.
        /// </summary>
        private void EnableGroupBoxes(bool Enable)
        {
            if (Enable)
            {
                groupBoxUUTConfig.Enabled = true;
                groupBoxPhoneStatus.Enabled = true;
                gbChartOptions.Enabled = true;
                gbLimitTesting.Enabled = true;
                gbDataLogOption.Enabled = true;
                gbCalibrationScan.Enabled = true;
                gbMisc.Enabled = true;
            }
            else
            {
                groupBoxUUTConfig.Enabled = false;
                groupBoxPhoneStatus.Enabled = false;
                gbChartOptions.Enabled = false;
                gbLimitTesting.Enabled = false;
                gbDataLogOption.Enabled = false;
                gbCalibrationScan.Enabled = false;
                gbMisc.Enabled = false;
            }
        }

        private void bnRunStop_Click(object sender, EventArgs e)
        {
            RunStopButtonevent();
        }
    }
}
