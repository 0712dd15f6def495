using System;
using System.Diagnostics;
using System.Drawing.Drawing2D;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Threading;
using System.Windows.Forms.DataVisualization.Charting;
using System.Drawing;

namespace NPTGUI
{
    public partial class MainForm : Form
    {
        /// <summary>
        /// Rebuilds every series from the current checkbox and radio state, so it must run before
        /// any points are plotted for a new run. Series are looked up by name later, so a series
        /// added here under one condition must not be read when that condition is off.
        /// </summary>
        private void InitializeChart()
        {
            // setup the chart view
            chart1.Series.Clear();
            // Custom legend items are not removed by clearing the series, so they are cleared here
            // separately; otherwise the marker legend would be added again on every run.
            chart1.Legends[0].CustomItems.Clear();

            // Add legend here //
            if (cbTransientCheck.Checked)
            {
                AddMarkerLegend();
            }

            // Add MAIN SERIES RX0
            chart1.Series.Add(seriesName);
            chart1.Series[seriesName].ChartType = SeriesChartType.Line;
            chart1.Series[seriesName].Points.Clear();
            chart1.Series[seriesName].Color = Color.DarkBlue;
            chart1.Series[seriesName].BorderWidth = 1;

            //if LIMIT MODE, add a Limit Series here:
            if (this.radioButtonLimitLine.Checked)
            {
                chart1.Series.Add(seriesNameLimitC0);
                chart1.Series[seriesNameLimitC0].ChartType = SeriesChartType.Line;
                chart1.Series[seriesNameLimitC0].Points.Clear();
                chart1.Series[seriesNameLimitC0].Color = Color.Red;
                chart1.Series[seriesNameLimitC0].BorderWidth = 2;
            }
            // loading a LOG FILE (Delta Mode), add a parent (reference) series here
            else if (this.radioButtonDeltaLimit.Checked)
            {
                chart1.Series.Add(seriesNameParentC0);
                chart1.Series[seriesNameParentC0].ChartType = SeriesChartType.Line;
                chart1.Series[seriesNameParentC0].Points.Clear();
                chart1.Series[seriesNameParentC0].Color = Color.Blue;
                chart1.Series[seriesNameParentC0].ToolTip = "#AXISLABEL #VALY";
                chart1.Series[seriesNameParentC0].BorderWidth = 1;
                chart1.Series[seriesNameParentC0].BorderDashStyle = ChartDashStyle.Dash;
            }

            // Add SERIES RX1  if Div ON or its WLAN fft
            if (this.cbDiversity.Checked || cbMode.SelectedItem.ToString().Contains("WLAN") && WLANrxChainMask.ToString() == "3")
            {
                chart1.Series.Add(seriesNameC1);
                chart1.Series[seriesNameC1].ChartType = SeriesChartType.Line;
                chart1.Series[seriesNameC1].Points.Clear();
                chart1.Series[seriesNameC1].Color = Color.DarkGreen;
                chart1.Series[seriesNameC1].BorderWidth = 1;
                chart1.Series[seriesNameC1].ToolTip = "#AXISLABEL #VALY";

                //if LIMIT MODE, add a Limit Series here:
                if (this.radioButtonLimitLine.Checked)
                {
                    chart1.Series.Add(seriesNameLimitC1);
                    chart1.Series[seriesNameLimitC1].ChartType = SeriesChartType.Line;
                    chart1.Series[seriesNameLimitC1].Points.Clear();
                    chart1.Series[seriesNameLimitC1].BorderWidth = 2;
                    chart1.Series[seriesNameLimitC1].Color = Color.Brown;
                }
                // loading a LOG FILE (Delta Mode), add a parent (reference) series here
                else if (this.radioButtonDeltaLimit.Checked)
                {
                    chart1.Series.Add(seriesNameParentC1);
                    chart1.Series[seriesNameParentC1].ChartType = SeriesChartType.Line;
                    chart1.Series[seriesNameParentC1].Points.Clear();
                    chart1.Series[seriesNameParentC1].Color = Color.Green;
                    chart1.Series[seriesNameParentC1].BorderWidth = 1;
                    chart1.Series[seriesNameParentC1].BorderDashStyle = ChartDashStyle.Dash;
                    chart1.Series[seriesNameParentC1].ToolTip = "#AXISLABEL #VALY";
                }
            }

            // Add SERIES RX2 and RX3 if LTE or SUB6 and if the LTE additional chains mode is activated
            if (this.cb_LTEC2C3.Checked)
            {
                // RX2 and RX3 are added only when the option is ticked and the mode is LTE or
                // SUB6; the CSV writer checks only the checkbox.
                if (cbMode.SelectedItem.ToString().Contains("LTE") || cbMode.SelectedItem.ToString().Contains("SUB6"))
                {
                    //c2
                    chart1.Series.Add(seriesNameC2);
                    chart1.Series[seriesNameC2].ChartType = SeriesChartType.Line;
                    chart1.Series[seriesNameC2].Points.Clear();
                    chart1.Series[seriesNameC2].Color = Color.Chocolate;
                    chart1.Series[seriesNameC2].BorderWidth = 1;
                    chart1.Series[seriesNameC2].ToolTip = "#AXISLABEL #VALY";
                    //if LIMIT MODE, add a Limit Series here:
                    if (this.radioButtonLimitLine.Checked)
                    {
                        chart1.Series.Add(seriesNameLimitC2);
                        chart1.Series[seriesNameLimitC2].ChartType = SeriesChartType.Line;
                        chart1.Series[seriesNameLimitC2].Points.Clear();
                        chart1.Series[seriesNameLimitC2].BorderWidth = 2;
                        chart1.Series[seriesNameLimitC2].Color = Color.DarkOrange;
                    }
                    // loading a LOG FILE (Delta Mode), add a parent (reference) series here
                    else if (this.radioButtonDeltaLimit.Checked)
                    {
                        chart1.Series.Add(seriesNameParentC2);
                        chart1.Series[seriesNameParentC2].ChartType = SeriesChartType.Line;
                        chart1.Series[seriesNameParentC2].Points.Clear();
                        chart1.Series[seriesNameParentC2].Color = Color.Yellow;    //Like Orange
                        chart1.Series[seriesNameParentC2].BorderWidth = 1;
                        chart1.Series[seriesNameParentC2].BorderDashStyle = ChartDashStyle.Dash;
                        chart1.Series[seriesNameParentC2].ToolTip = "#AXISLABEL #VALY";
                    }

                    //c3
                    chart1.Series.Add(seriesNameC3);
                    chart1.Series[seriesNameC3].ChartType = SeriesChartType.Line;
                    chart1.Series[seriesNameC3].Points.Clear();
                    chart1.Series[seriesNameC3].Color = Color.Violet;
                    chart1.Series[seriesNameC3].BorderWidth = 1;
                    chart1.Series[seriesNameC3].ToolTip = "#AXISLABEL #VALY";
                    //if LIMIT MODE, add a Limit Series here:
                    if (this.radioButtonLimitLine.Checked)
                    {
                        chart1.Series.Add(seriesNameLimitC3);
                        chart1.Series[seriesNameLimitC3].ChartType = SeriesChartType.Line;
                        chart1.Series[seriesNameLimitC3].Points.Clear();
                        chart1.Series[seriesNameLimitC3].BorderWidth = 2;
                        chart1.Series[seriesNameLimitC3].Color = Color.OrangeRed;
                    }
                    // loading a LOG FILE (Delta Mode), add a parent (reference) series here
                    else if (this.radioButtonDeltaLimit.Checked)
                    {
                        chart1.Series.Add(seriesNameParentC3);
                        chart1.Series[seriesNameParentC3].ChartType = SeriesChartType.Line;
                        chart1.Series[seriesNameParentC3].Points.Clear();
                        chart1.Series[seriesNameParentC3].Color = Color.MediumVioletRed;
                        chart1.Series[seriesNameParentC3].BorderWidth = 1;
                        chart1.Series[seriesNameParentC3].BorderDashStyle = ChartDashStyle.Dash;
                        chart1.Series[seriesNameParentC3].ToolTip = "#AXISLABEL #VALY";
                    }
                }
            }

            chart1.BorderlineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid;

            chart1.ChartAreas[0].AxisY.Title = "RSSI (dBm)";
            chart1.ChartAreas[0].AxisX.Title = "Channel & Frequency (MHz)";
            // VariableCount lets the chart pick how many channel labels to show, so long channel
            // lists stay readable.
            chart1.ChartAreas[0].AxisX.IntervalAutoMode = IntervalAutoMode.VariableCount;

            chart1.ChartAreas[0].AxisX.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dot;
            chart1.ChartAreas[0].AxisY.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dot;
            chart1.ChartAreas[0].AxisX.MajorGrid.LineColor = Color.LightGray;
            chart1.ChartAreas[0].AxisY.MajorGrid.LineColor = Color.LightGray;

            chart1.ChartAreas[0].BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid;

            this.chart1.ChartAreas[0].CursorX.IsUserEnabled = true;
            this.chart1.ChartAreas[0].CursorX.IsUserSelectionEnabled = true;
            this.chart1.ChartAreas[0].AxisX.ScaleView.Zoomable = true;
            this.chart1.ChartAreas[0].AxisX.ScrollBar.IsPositionedInside = true;
            // The cursor lines are transparent, so only the selection rectangle shows while
            // zooming.
            this.chart1.ChartAreas[0].CursorX.LineColor = Color.Transparent;

            this.chart1.ChartAreas[0].CursorY.LineColor = Color.Transparent;
            this.chart1.ChartAreas[0].CursorY.IsUserEnabled = true;
            this.chart1.ChartAreas[0].CursorY.IsUserSelectionEnabled = true;
            this.chart1.ChartAreas[0].AxisY.ScaleView.Zoomable = true;
            this.chart1.ChartAreas[0].AxisY.ScrollBar.IsPositionedInside = true;
            chart1.Series[seriesName].ToolTip = "#AXISLABEL #VALY";

            // The Y limits come from the text boxes on every rebuild, so a zoom or scale change
            // from a previous run does not carry over.
            SetYmax(this.tbYmax.Text);
            SetYmin(this.tbYmin.Text);
        }

        /// <summary>
        /// Sums the number of channels over the enabled channel lists, each list counted by
        /// getSSScount. For example, list 1 at 1..11 step 5 gives 3 and list 2 at 36..48 step 4
        /// gives 4, so the total is 7.
        /// </summary>
        private int getControlsChannelListCount()
        {
            int count = 0;
            if (chkboxChList1.Checked)
            {
                count = count + getSSScount(ncStart1, ncStop1, tbStep1);
            }
            if (chkboxChList2.Checked)
            {
                count = count + getSSScount(ncStart2, ncStop2, tbStep2);
            }
            if (chkboxChList3.Checked)
            {
                count = count + getSSScount(ncStart3, ncStop3, tbStep3);
            }
            if (chkboxChList4.Checked)
            {
                count = count + getSSScount(ncStart4, ncStop4, tbStep4);
            }
            if (chkboxChList5.Checked)
            {
                count = count + getSSScount(ncStart5, ncStop5, tbStep5);
            }
            return count;
        }

        /// <summary>
        /// Counts the values from start to stop, both ends included, in steps of tbStep. For
        /// example, 1..11 step 5 gives 1, 6, 11, so the count is 3; start greater than stop gives
        /// 0. The step text must parse as an integer or Convert throws. A step of zero or less
        /// gives 0.
        /// </summary>
        private int getSSScount(NumericUpDown ncSt, NumericUpDown ncEnd, TextBox tbStep)
        {
            int iStart = Convert.ToInt32(ncSt.Value);
            int iEnd = Convert.ToInt32(ncEnd.Value);
            int iCount = 0;
            int iStep = Convert.ToInt32(tbStep.Text);
            // Counting by loop rather than by formula also yields 0 when start is greater than
            // stop.
            for (int i = iStart; iStep > 0 && i <= iEnd; i = i + iStep)
            {
                iCount++;
            }
            return iCount;
        }

        /// <summary>
        /// Polls the worker. Once the worker is no longer Running, the results are saved, the
        /// controls are restored and the timer is stopped.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            try
            {
                // Any state other than Running counts as finished, including Unstarted, so this
                // tick must not be enabled before the worker is started.
                if (workerThread.ThreadState != System.Threading.ThreadState.Running)
                {

                    // The BeginInvoke calls are queued in order and run after this handler
                    // returns, so the CSV, raw CSV, file move and re-enable run in that order,
                    // after Shutdown below.
                    this.BeginInvoke((MethodInvoker)delegate () { LogDataToCSV(); });   //save the log file
                    this.BeginInvoke((MethodInvoker)delegate () { LogRawDataToCSV(); });   //save the log file
                    this.BeginInvoke((MethodInvoker)delegate () { moveCustomFiles_WLAN(); });     //moves custom files for WLAN fft
                    this.BeginInvoke((MethodInvoker)delegate () { EnableGroupBoxes(true); });  //re-enables gui controls

                    Shutdown();

                    // The timer is disabled in this tick, so the completion steps run only once
                    // per run.
                    timer1.Enabled = false;
                    //save the chart only if its not a generic command
                    if (!filePath.Contains("GPS") && !filePath.Contains("GLO") && !filePath.Contains("BDS") && !filePath.Contains("GAL"))
                    {
                        // For GNSS runs, LogDataToCSV copies a prepared .png to filePath + ".png"
                        // instead of saving the chart. Saving the chart here as well would collide
                        // with that copied file.
                        this.BeginInvoke((MethodInvoker)delegate () { chart1.SaveImage(filePath + ".png", System.Windows.Forms.DataVisualization.Charting.ChartImageFormat.Png); });
                    }
                    this.bnRunStop.Text = "Run";

                    //Finally.. update test status as soon as light are red again..
                    this.BeginInvoke((MethodInvoker)delegate () { SetTestStatus("No test running"); });

                    //end beep sound
                    System.Console.Beep(1046, 62);
                    // The beeps block the UI thread for roughly 190 ms in total; the queued
                    // delegates run only after that.
                    System.Console.Beep(523, 62);
                    System.Console.Beep(1046, 62);

                    if (commandLineMode && autoCloseApp)
                    {
                        // have to close subprocess as otherwise it lives on..
                        this.BeginInvoke((MethodInvoker)delegate () { Environment.ExitCode = 0; });
                        // Exit is queued after the other BeginInvoke calls, so the logs and the
                        // chart are written before the application closes in command line mode.
                        this.BeginInvoke((MethodInvoker)delegate () { Application.Exit(); });
                    }
                }
            }
            catch (Exception ex)
            {
                ShowMessageBoxWrapper("Error:" + ex.Message, "");
            }
        }
        /// <summary>
        /// Moves the files rather than copying them, so the temp folder is emptied. Each target
        /// name is prefixed with the run's base file name, e.g. "run1_NPT_WLANFFT_a.bin". File.Move
        /// throws if the target already exists.
        /// </summary>
        private void MoveFilesToOutputFolder(string[] filenames, string targetFolder)
        {
            if (filenames.Length > 0)
            {
                foreach (string filename in filenames)
                {
                    File.Move(filename, targetFolder + "\\" + System.IO.Path.GetFileNameWithoutExtension(filePath) + "_" + System.IO.Path.GetFileName(filename));
                }
            }
        }


        /// <summary>
        /// The catch swallows every error, including a missing temp folder and a failed move, so a
        /// WLAN run still finishes without its FFT files.
        /// </summary>
        private void moveCustomFiles_WLAN()
        {
            try
            {
                string modeSetting = cbMode.SelectedItem.ToString();

                //move WLAN FFT files
                if (modeSetting.Contains("WLAN"))
                {
                    string[] files = Directory.GetFiles("C:\\Talvavan\\QDART\\Temp", "NPT_WLANFFT_*");
                    MoveFilesToOutputFolder(files, System.IO.Path.GetDirectoryName(filePath));
                }
            }
            catch (Exception)     //to handle if files or folder does not exist
            {
                //do nothing
            }
        }


        /// <summary>
        /// Writes one CSV row per result to filePath + ".csv", with a single header built from the
        /// first result. For GNSS modes it copies the prepared scan files instead and returns
        /// early, before any CSV is written.
        /// </summary>
        private void LogDataToCSV()
        {

            //we can do the below once in the code using events when we bring up dialgon/set logout path UI.
            if (tbLogFileFolder.Text == "")
            {
                // Only the folder is defaulted here; the CSV itself goes to filePath, which is
                // independent of this folder.
                tbLogFileFolder.Text = "C:\\Temp\\NPT5";
            }

            DirectoryInfo di;
            if (!Directory.Exists(tbLogFileFolder.Text))
            {
                // Directory.CreateDirectory throws on failure rather than returning null, so an
                // error here escapes this method instead of showing the message.
                di = Directory.CreateDirectory(tbLogFileFolder.Text); //creates it

                if (di == null)
                {
                    ShowMessageBoxWrapper("Directory creation failed. Check Log File folder name and permissions", "");
                    return; //log and exit
                }
            }

            System.Text.StringBuilder sb = new System.Text.StringBuilder();

            string modeSetting = cbMode.SelectedItem.ToString();
            string band = cbBand.SelectedItem.ToString();

            try
            {
                // GPS_L5 must be tested before GPS, because "GPS_L5" also contains "GPS" and would
                // otherwise take the plain GPS files.
                if (modeSetting.Contains("GPS_L5"))
                {
                    File.Copy(@"C:\Talvavan\QDART\Temp\WB_IQ_GPSL5_GALE5A__0_RefScan.png", this.filePath + ".png");
                    File.Copy(@"C:\Talvavan\QDART\Temp\WB_IQ_GPSL5_GALE5A__0_RefScan.txt", this.filePath + ".txt");
                    File.Copy(@"C:\Talvavan\QDART\Temp\Summary_WB_IQ_GPSL5_GALE5A_0_RefScan.txt", this.filePath + "_Summary.txt");
                    return;
                }
                else if (modeSetting.Contains("GPS"))
                {
                    File.Copy(@"C:\Talvavan\QDART\Temp\GPS_0_RefScan.png", this.filePath + ".png");
                    File.Copy(@"C:\Talvavan\QDART\Temp\GPS_0_RefScan.txt", this.filePath + ".txt");
                    File.Copy(@"C:\Talvavan\QDART\Temp\Summary_WB_IQ_GPS_0_RefScan.txt", this.filePath + "_Summary.txt");
                    return;
                }
                else if (modeSetting.Contains("GLO"))
                {
                    // GLO file names carry the single channel value, so that control must hold the
                    // channel that was actually scanned.
                    File.Copy(@"C:\Talvavan\QDART\Temp\GLO_" + this.ncSingleChannel.Value + "_RefScan.png", this.filePath + ".png");
                    File.Copy(@"C:\Talvavan\QDART\Temp\GLO_" + this.ncSingleChannel.Value + "_RefScan.txt", this.filePath + ".txt");
                    File.Copy(@"C:\Talvavan\QDART\Temp\Summary_WB_IQ_GLO_" + this.ncSingleChannel.Value + "_RefScan.txt", this.filePath + "_Summary.txt");
                    return;
                }
                else if (modeSetting.Contains("BDS"))
                {
                    File.Copy(@"C:\Talvavan\QDART\Temp\BDS_0_RefScan.png", this.filePath + ".png");
                    File.Copy(@"C:\Talvavan\QDART\Temp\BDS_0_RefScan.txt", this.filePath + ".txt");
                    File.Copy(@"C:\Talvavan\QDART\Temp\Summary_WB_IQ_BDS_0_RefScan.txt", this.filePath + "_Summary.txt");
                    return;
                }
                else if (modeSetting.Contains("GAL"))
                {
                    File.Copy(@"C:\Talvavan\QDART\Temp\GAL_0_RefScan.png", this.filePath + ".png");
                    File.Copy(@"C:\Talvavan\QDART\Temp\GAL_0_RefScan.txt", this.filePath + ".txt");
                    File.Copy(@"C:\Talvavan\QDART\Temp\Summary_WB_IQ_GAL_0_RefScan.txt", this.filePath + "_Summary.txt");
                    return;
                }
            }
            catch (Exception ex)
            {
                // A failed copy is only reported, and the code then falls through to write a
                // normal CSV for the GNSS mode.
                ShowMessageBoxWrapper(ex.Message, "");
            }

            string headerRow = "";
            // true here means the header is still to be written. It is rebuilt for every result
            // but emitted only with the first one, so every row must produce the same columns in
            // the same order.
            bool writeHeader = true;
            string valueRow = "";

            string bwStr = "";
            string chainStr = "";

            // An empty ResList writes a CSV with no header at all.
            foreach (Result rs in this.ResList)
            {
                // Timestamp first
                headerRow = String.Format("{0},{1},{2},{3},{4}", "Time", "Mode", "Band", "Channel", "Freq");

                // Channel and frequency come from chain 0 only; the other chains share this row.
                valueRow = String.Format("{0},{1},{2},{3},{4}", rs.DateTimeStamp, modeSetting, band, rs.channelC0.ToString(), rs.freqC0.ToString());


                // Bandwidth
                if (this.cbBW.Enabled)
                {
                    bwStr = this.cbBW.SelectedItem.ToString();
                    headerRow += ",Bandwidth";
                    valueRow += "," + bwStr;
                }

                // Chain
                if (this.cbChain.Enabled)
                {
                    chainStr = this.cbChain.SelectedItem.ToString();
                    headerRow += ",Chain";
                    valueRow += "," + chainStr;
                }

                // WLAN smart chain/chain selection
                if (modeSetting.Contains("WLAN"))
                {
                    chainStr = "unk";
                    if (this.chkBxWLANCh0.Checked && this.chkBxWLANCh1.Checked)
                    {
                        chainStr = "CH0 + CH1";
                    }
                    else if (this.chkBxWLANCh0.Checked)
                    {
                        chainStr = "CH0";
                    }
                    else if (this.chkBxWLANCh1.Checked)
                    {
                        chainStr = "CH1";
                    }

                    headerRow += ",Chain";
                    valueRow += "," + chainStr;
                }

                // StartRB:NumRB
                if ((modeSetting.Contains("LTE") | modeSetting.Contains("SUB6")) && this.chkBoxEnableTx.Checked)
                {
                    headerRow += ",StartRB";
                    valueRow += "," + this.tbStartRB.Text;
                    headerRow += ",NumRB";
                    valueRow += "," + this.tbNumRB.Text;
                }

                // Num of Averages
                headerRow += ",Num of Averages";
                valueRow += "," + this.tbNoOfAverages.Text;

                // Data:single/div/4x4
                if (modeSetting.Contains("WLAN"))
                {
                    // With WLAN, the chain mask picks the columns. Mask 2 is chain 1 alone, but
                    // its value is held in rssiC0, so RX1 is taken from rssiC0. A mask outside
                    // 1..3 adds no RSSI column.
                    if (this.WLANrxChainMask == 1)
                    {
                        headerRow += ",RX0";
                        valueRow += "," + Math.Round(rs.rssiC0, 2).ToString();
                    }
                    else if (this.WLANrxChainMask == 2)
                    {
                        headerRow += ",RX1";
                        valueRow += "," + Math.Round(rs.rssiC0, 2).ToString();
                    }
                    else if (this.WLANrxChainMask == 3)
                    {
                        headerRow += ",RX0";
                        valueRow += "," + Math.Round(rs.rssiC0, 2).ToString();
                        headerRow += ",RX1";
                        valueRow += "," + Math.Round(rs.rssiC1, 2).ToString();
                    }
                }
                else
                {
                    //SINGLE MODE ONLY:
                    headerRow += ",RX0";
                    valueRow += "," + Math.Round(rs.rssiC0, 2).ToString();

                    if (this.cbDiversity.Checked)
                    {
                        //Diversity
                        headerRow += ",RX1";
                        valueRow += "," + Math.Round(rs.rssiC1, 2).ToString();
                    }

                    if (this.cb_LTEC2C3.Checked)
                    {
                        //LTE C2 and C3
                        headerRow += ",RX2";
                        valueRow += "," + Math.Round(rs.rssiC2, 2).ToString();

                        headerRow += ",RX3";
                        valueRow += "," + Math.Round(rs.rssiC3, 2).ToString();
                    }
                }



                // more controls depending on mode..
                if (this.chkboxCalScan.Checked)
                {
                    headerRow += ",CAL_TONE_PWR";
                    valueRow += "," + this.tbCalPower.Text;

                    headerRow += ",CAL_TONE_OFFSET";
                    valueRow += "," + this.tbCalOffset.Text;
                }

                // Tx Path
                if (this.chkBoxEnableTx.Checked)
                {
                    headerRow += ",TARGET_TX_PWR";
                    valueRow += "," + this.tbPower.Text;
                }

                // Limit Column
                if (this.radioButtonLimitLine.Checked)
                {
                    if (modeSetting.Contains("WLAN"))
                    {
                        if (this.WLANrxChainMask == 1)
                        {
                            headerRow += ",DELTA_RX0 (from Limit)";
                            double dRssiLimit = 0;
                            // An unparsable or empty limit leaves a blank cell, so the column
                            // count stays fixed for every row.
                            if (Double.TryParse(this.tbLimitLineRX0.Text, out dRssiLimit))     //limit defined
                            {
                                valueRow += "," + Math.Round((rs.rssiC0 - dRssiLimit), 2).ToString();
                            }
                            else     //limit not set
                            {
                                valueRow += ", ";
                            }
                        }
                        else if (this.WLANrxChainMask == 2)
                        {
                            headerRow += ",DELTA_RX1 (from Limit)";
                            double dRssiLimit = 0;
                            // Mask 2 uses the RX0 limit box and rssiC0, matching where the single
                            // WLAN chain is stored.
                            if (Double.TryParse(this.tbLimitLineRX0.Text, out dRssiLimit))     //limit defined
                            {
                                valueRow += "," + Math.Round((rs.rssiC0 - dRssiLimit), 2).ToString();
                            }
                            else     //limit not set
                            {
                                valueRow += ", ";
                            }
                        }
                        else if (this.WLANrxChainMask == 3)
                        {
                            headerRow += ",DELTA_RX0 (from Limit)";
                            double dRssiLimit = 0;
                            if (Double.TryParse(this.tbLimitLineRX0.Text, out dRssiLimit))     //limit defined
                            {
                                valueRow += "," + Math.Round((rs.rssiC0 - dRssiLimit), 2).ToString();
                            }
                            else     //limit not set
                            {
                                valueRow += ", ";
                            }
                            headerRow += ",DELTA_RX1 (from Limit)";
                            double dRssiLimit2 = 0;
                            if (Double.TryParse(this.tbLimitLineRX1.Text, out dRssiLimit2))     //limit defined
                            {
                                valueRow += "," + Math.Round((rs.rssiC1 - dRssiLimit2), 2).ToString();
                            }
                            else     //limit not set
                            {
                                valueRow += ", ";
                            }
                        }
                    }
                    else
                    {
                        headerRow += ",DELTA_RX0 (from Limit)";

                        double dRssiLimit = 0;
                        if (Double.TryParse(this.tbLimitLineRX0.Text, out dRssiLimit))     //limit defined
                        {
                            valueRow += "," + Math.Round((rs.rssiC0 - dRssiLimit), 2).ToString();
                        }
                        else     //limit not set
                        {
                            valueRow += ", ";
                        }

                        if (this.cbDiversity.Checked)
                        {
                            double dRssiLimit2 = 0;
                            headerRow += ",DELTA_RX1 (from Limit)";
                            if (Double.TryParse(this.tbLimitLineRX1.Text, out dRssiLimit2))     //limit defined
                            {
                                valueRow += "," + Math.Round((rs.rssiC1 - dRssiLimit2), 2).ToString();
                            }
                            else     //limit not set
                            {
                                valueRow += ", ";
                            }
                        }

                        if (this.cb_LTEC2C3.Checked)
                        {
                            double dRssiLimit3 = 0;
                            headerRow += ",DELTA_RX2 (from Limit)";
                            if (Double.TryParse(this.tbLimitLineRX2.Text, out dRssiLimit3))     //limit defined
                            {
                                valueRow += "," + Math.Round((rs.rssiC2 - dRssiLimit3), 2).ToString();
                            }
                            else     //limit not set
                            {
                                valueRow += ", ";
                            }

                            double dRssiLimit4 = 0;
                            headerRow += ",DELTA_RX3 (from Limit)";
                            if (Double.TryParse(this.tbLimitLineRX3.Text, out dRssiLimit4))     //limit defined
                            {
                                valueRow += "," + Math.Round((rs.rssiC3 - dRssiLimit4), 2).ToString();
                            }
                            else     //limit not set
                            {
                                valueRow += ", ";
                            }
                        }
                    }
                }
                else if (this.radioButtonDeltaLimit.Checked)
                {
                    if (modeSetting.Contains("WLAN"))
                    {
                        if (this.WLANrxChainMask == 1)
                        {
                            headerRow += ",DELTA_RX0 (from Parent)";

                            // Every parent result with the same frequency appends a value, so
                            // duplicate frequencies in the parent log add extra cells and shift
                            // the columns after them. A parent RSSI of 9999 is treated as no data.
                            bool found = false;
                            foreach (Result parentResult in this.ParentDataResList)
                            {
                                //if we've found a parent freq value that matches this child freq result, then write out the delta rssi value
                                if (rs.freqC0 == parentResult.freqC0 && parentResult.rssiC0 != 9999)    //ignore badfe data values ;-)
                                {
                                    valueRow += "," + Math.Round((rs.rssiC0 - parentResult.rssiC0), 2).ToString();
                                    found = true;
                                }
                            }
                            //if in LogDMode, this loop will not be entered, so we need to write some blanks:
                            if (!found)
                            {
                                valueRow += ", ";
                            }
                        }
                        else if (this.WLANrxChainMask == 2)
                        {
                            headerRow += ",DELTA_RX1 (from Parent)";

                            bool found = false;
                            foreach (Result parentResult in this.ParentDataResList)
                            {
                                //if we've found a parent freq value that matches this child freq result, then write out the delta rssi value
                                if (rs.freqC0 == parentResult.freqC0 && parentResult.rssiC0 != 9999)    //ignore badfe data values ;-)
                                {
                                    valueRow += "," + Math.Round((rs.rssiC0 - parentResult.rssiC0), 2).ToString();
                                    found = true;
                                }
                            }
                            //if in LogDMode, this loop will not be entered, so we need to write some blanks:
                            if (!found)
                            {
                                valueRow += ", ";
                            }
                        }
                        else if (this.WLANrxChainMask == 3)
                        {
                            headerRow += ",DELTA_RX0 (from Parent)";

                            bool found = false;
                            foreach (Result parentResult in this.ParentDataResList)
                            {
                                //if we've found a parent freq value that matches this child freq result, then write out the delta rssi value
                                if (rs.freqC0 == parentResult.freqC0 && parentResult.rssiC0 != 9999)    //ignore badfe data values ;-)
                                {
                                    valueRow += "," + Math.Round((rs.rssiC0 - parentResult.rssiC0), 2).ToString();
                                    found = true;
                                }
                            }
                            //if in LogDMode, this loop will not be entered, so we need to write some blanks:
                            if (!found)
                            {
                                valueRow += ", ";
                            }

                            //second chain
                            headerRow += ",DELTA_RX1 (from Parent)";

                            found = false;
                            foreach (Result parentResult in this.ParentDataResList)
                            {
                                //if we've found a parent freq value that matches this child freq result, then write out the delta rssi value
                                if (rs.freqC1 == parentResult.freqC1 && parentResult.rssiC1 != 9999)    //ignore badfe data values ;-)
                                {
                                    valueRow += "," + Math.Round((rs.rssiC1 - parentResult.rssiC1), 2).ToString();
                                    found = true;
                                }
                            }
                            //if in LogDMode, this loop will not be entered, so we need to write some blanks:
                            if (!found)
                            {
                                valueRow += ", ";
                            }
                        }
                    }
                    else
                    {
                        headerRow += ",DELTA_RX0 (from Parent)";

                        bool found = false;
                        foreach (Result parentResult in this.ParentDataResList)
                        {
                            //if we've found a parent freq value that matches this child freq result, then write out the delta rssi value
                            if (rs.freqC0 == parentResult.freqC0 && parentResult.rssiC0 != 9999)    //ignore badfe data values ;-)
                            {
                                valueRow += "," + Math.Round((rs.rssiC0 - parentResult.rssiC0), 2).ToString();

                                found = true;
                            }
                        }
                        //if in LogDMode, this loop will not be entered, so we need to write some blanks:
                        if (!found)
                        {
                            valueRow += ", ";
                        }

                        // RX1
                        if (this.cbDiversity.Checked)
                        {
                            headerRow += ",DELTA_RX1 (from Parent)";

                            found = false;
                            foreach (Result parentResult in this.ParentDataResList)
                            {
                                //if we've found a parent freq value that matches this child freq result, then write out the delta rssi value
                                if (rs.freqC0 == parentResult.freqC0 && parentResult.rssiC1 != 9999)    //ignore badfe data values ;-)
                                {
                                    valueRow += "," + Math.Round((rs.rssiC1 - parentResult.rssiC1), 2).ToString();
                                    found = true;
                                }
                            }
                            //if in LogDMode, this loop will not be entered, so we need to write some blanks:
                            if (!found)
                            {
                                valueRow += ", ";
                            }
                        }

                        // RX2 and RX3
                        if (this.cb_LTEC2C3.Checked)
                        {
                            headerRow += ",DELTA_RX2 (from Parent)";

                            found = false;
                            foreach (Result parentResult in this.ParentDataResList)
                            {
                                //if we've found a parent freq value that matches this child freq result, then write out the delta rssi value
                                if (rs.freqC2 == parentResult.freqC2 && parentResult.rssiC2 != 9999)    //ignore badfe data values ;-)
                                {
                                    valueRow += "," + Math.Round((rs.rssiC2 - parentResult.rssiC2), 2).ToString();
                                    found = true;
                                }
                            }
                            //if in LogDMode, this loop will not be entered, so we need to write some blanks:
                            if (!found)
                            {
                                valueRow += ", ";
                            }


                            headerRow += ",DELTA_RX3 (from Parent)";

                            found = false;
                            foreach (Result parentResult in this.ParentDataResList)
                            {
                                //if we've found a parent freq value that matches this child freq result, then write out the delta rssi value
                                if (rs.freqC3 == parentResult.freqC3 && parentResult.rssiC3 != 9999)    //ignore badfe data values ;-)
                                {
                                    valueRow += "," + Math.Round((rs.rssiC3 - parentResult.rssiC3), 2).ToString();
                                    found = true;
                                }
                            }
                            //if in LogDMode, this loop will not be entered, so we need to write some blanks:
                            if (!found)
                            {
                                valueRow += ", ";
                            }
                        }
                    }
                }

                // The header is taken from the first result only; later rows reuse its layout.
                if (writeHeader)
                {
                    sb.AppendLine(headerRow);
                    sb.AppendLine(valueRow);
                    writeHeader = false;
                }
                else
                {
                    sb.AppendLine(valueRow);
                }
            }

            // Nothing is written when filePath is empty, and the built rows are discarded.
            // WriteAllText overwrites an existing CSV of the same name.
            if (this.filePath != "")
            {
                File.WriteAllText(this.filePath + ".csv", sb.ToString());
            }
            else
            {
                ShowMessageBoxWrapper("Error generating Log File Name", "");
            }
        }
    }
}
