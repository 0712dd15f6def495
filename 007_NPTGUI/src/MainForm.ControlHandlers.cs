using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;

namespace NPTGUI
{
    public partial class MainForm : Form
    {
        Splash_Screen splash_screen;
        // Set when the tool is to end once the constructor returns (help, version, invalid
        // arguments with /autocloseapp=true); Program then ends with appExitErrorCode.
        internal bool AutoCloseApp_CLI;
        bool autoCloseApp;
        internal int appExitErrorCode;

        const int MARKER_SIZE_3DB_TRANSIENT = 10;
        const int MARKER_SIZE_6DB_TRANSIENT = 15;

        List<TechInfo> TechInformation;
        string filePath = "";
        string ID = "";
        private double MaxDeltaRX2;
        private double MaxDeltaRX3;

        /// <summary>
        /// Gives the selection lists that have no item chosen by the technology their first
        /// entry, and turns limit testing off.
        /// </summary>
        private void InitializeControls()
        {
            cbModemType.SelectedIndex = 0;
            cbAntennaSwitch.SelectedIndex = 0;
            cbRSSIType.SelectedIndex = 0;
            cbMeasMode.SelectedIndex = 0;
            cbWLANPhyId.SelectedIndex = 0;
            cbTEControlType.SelectedIndex = 0;
            radioButtonOff.Checked = true;
        }

        // The five channel rows' controls, row by row.
        CheckBox[] chkboxChList => new[] { chkboxChList1, chkboxChList2, chkboxChList3, chkboxChList4, chkboxChList5 };
        NumericUpDown[] ncStart => new[] { ncStart1, ncStart2, ncStart3, ncStart4, ncStart5 };
        NumericUpDown[] ncStop => new[] { ncStop1, ncStop2, ncStop3, ncStop4, ncStop5 };

        /// <summary>
        /// Fills channel row idx (0 to 4) from "SSS(start,stop,step)": the row is ticked and its
        /// start and stop may move only within start..stop. Ranges past the fifth are left out.
        /// </summary>
        private void setSSS(string sss, int idx)
        {
            TextBox[] tbStep = { tbStep1, tbStep2, tbStep3, tbStep4, tbStep5 };
            if (idx >= chkboxChList.Length)
            {
                return;
            }

            string[] values = sss.Substring(sss.IndexOf('(') + 1).TrimEnd(')', ' ').Split(',');
            int start = Convert.ToInt32(values[0].Trim());
            int stop = Convert.ToInt32(values[1].Trim());

            ncStart[idx].Maximum = ncStop[idx].Maximum = stop;
            ncStart[idx].Minimum = ncStop[idx].Minimum = start;
            ncStart[idx].Value = start;
            ncStop[idx].Value = stop;
            tbStep[idx].Text = values[2].Trim();

            chkboxChList[idx].Checked = true;
            chkboxChList[idx].Enabled = ncStart[idx].Enabled = ncStop[idx].Enabled = tbStep[idx].Enabled = true;
        }

        /// <summary>
        /// Keeps the single channel within the band's edges: the lowest start and the highest
        /// stop of the band's channel rows.
        /// </summary>
        private void ValidateBandEdgeChannels()
        {
            int[] rows = Enumerable.Range(0, chkboxChList.Length).Where(i => chkboxChList[i].Checked).ToArray();
            if (rows.Length == 0)
            {
                return;
            }
            ncSingleChannel.Maximum = rows.Max(i => ncStop[i].Maximum);
            ncSingleChannel.Minimum = rows.Min(i => ncStart[i].Minimum);
        }

        private void SetTestStatus(string status)
        {
            lbTestStatus.Text = status;
        }

        /// <summary>
        /// Shows a message box in the window; on the command line the message goes to the console
        /// instead, so that no dialog waits for a person.
        /// </summary>
        private void ShowMessageBoxWrapper(string msg, string caption)
        {
            if (commandLineMode)
            {
                Console.WriteLine(caption + " " + msg);
            }
            else
            {
                MessageBox.Show(msg, caption);
            }
        }

        /// <summary>
        /// Shows a message box in the window; on the command line the message is added to
        /// errorString, so that it is reported with the argument errors and stops the run.
        /// </summary>
        private void ShowMessageWrapper(string msg)
        {
            if (commandLineMode)
            {
                errorString = errorString + Environment.NewLine + msg;
            }
            else
            {
                MessageBox.Show(msg);
            }
        }

        private void SetYmin(string ymin)
        {
            double value;
            if (double.TryParse(ymin, out value))
            {
                chart1.ChartAreas[0].AxisY.Minimum = value;
            }
        }

        private void SetYmax(string ymax)
        {
            double value;
            if (double.TryParse(ymax, out value))
            {
                chart1.ChartAreas[0].AxisY.Maximum = value;
            }
        }

        /// <summary>
        /// Explains the transient markers that PlotValues puts on the points.
        /// </summary>
        private void AddMarkerLegend()
        {
            LegendItem item3dB = new LegendItem();
            item3dB.Name = "Transient > 3dB";
            item3dB.MarkerStyle = MarkerStyle.Star5;
            item3dB.MarkerSize = MARKER_SIZE_3DB_TRANSIENT;
            item3dB.MarkerColor = Color.DarkBlue;
            item3dB.Color = Color.Transparent;
            chart1.Legends[0].CustomItems.Add(item3dB);

            LegendItem item6dB = new LegendItem();
            item6dB.Name = "Transient > 6dB";
            item6dB.MarkerStyle = MarkerStyle.Star10;
            item6dB.MarkerSize = MARKER_SIZE_6DB_TRANSIENT;
            item6dB.MarkerColor = Color.DarkBlue;
            item6dB.Color = Color.Transparent;
            chart1.Legends[0].CustomItems.Add(item6dB);
        }

        /// <summary>
        /// The nearest-rank 95th percentile: the smallest reading that at least 95% of the
        /// readings do not exceed.
        /// </summary>
        private double Calculate95thPercentile(List<double> values)
        {
            List<double> sorted = values.OrderBy(v => v).ToList();
            int rank = (int)Math.Ceiling(0.95 * sorted.Count);
            return sorted[Math.Max(rank, 1) - 1];
        }

        // Polled by the DLL during a run: non-zero asks it to stop.
        private char checkAbort()
        {
            return abortFlag ? (char)1 : (char)0;
        }

        /// <summary>
        /// Reads a result file of this tool (LogDataToCSV's layout) as the parent of a delta-limit
        /// run: its mode and band, and one result per row, which PlotValues finds by frequency.
        /// Every chain takes the row's channel and frequency; a chain with no RXn column reads 9999.
        /// </summary>
        private void LoadParentDataFile(string path)
        {
            ParentDataResList.Clear();
            ParentDataColumnIndex.Clear();
            ParentMode = ParentBand = "";
            try
            {
                string[] lines = File.ReadAllLines(path);
                string[] header = lines[0].Split(',');
                for (int i = 0; i < header.Length; i++)
                {
                    ParentDataColumnIndex[i] = header[i];
                }
                foreach (string line in lines.Skip(1))
                {
                    string[] cells = line.Split(',');
                    Func<string, double> value = name => header.Contains(name) ? Convert.ToDouble(cells[Array.IndexOf(header, name)]) : 9999;
                    Result parent = new Result();
                    parent.channelC0 = parent.channelC1 = parent.channelC2 = parent.channelC3 = (int)value("Channel");
                    parent.freqC0 = parent.freqC1 = parent.freqC2 = parent.freqC3 = value("Freq");
                    parent.rssiC0 = value("RX0");
                    parent.rssiC1 = value("RX1");
                    parent.rssiC2 = value("RX2");
                    parent.rssiC3 = value("RX3");
                    ParentDataResList.Add(parent);
                    ParentMode = cells[Array.IndexOf(header, "Mode")];
                    ParentBand = cells[Array.IndexOf(header, "Band")];
                }
            }
            catch (Exception e)
            {
                ShowMessageWrapper("ERROR: Parent Data File could not be read: " + e.Message);
            }
        }

        private void MainForm_Load(object sender, EventArgs e)
        {
        }

        private void cbChipID_SelectedIndexChanged(object sender, EventArgs e)
        {
            ChipID = cbChipID.SelectedIndex < 0 ? "" : cbChipID.SelectedItem.ToString();
        }

        // Bit 0 is chain 0, bit 1 is chain 1.
        private void chkBxWLANCh0_CheckedChanged(object sender, EventArgs e)
        {
            WLANrxChainMask = (chkBxWLANCh0.Checked ? 1 : 0) + (chkBxWLANCh1.Checked ? 2 : 0);
        }

        private void chkBxWLANCh1_CheckedChanged(object sender, EventArgs e)
        {
            chkBxWLANCh0_CheckedChanged(sender, e);
        }

        private void cb_LTEC2C3_CheckedChanged(object sender, EventArgs e)
        {
            LTERx2Rx3bitmap = cb_LTEC2C3.Checked ? "1" : "0";
        }

        private void tbLogFilePrefix_TextChanged(object sender, EventArgs e)
        {
            logFilePrefix = tbLogFilePrefix.Text;
        }

        private void tbYmin_TextChanged(object sender, EventArgs e)
        {
            SetYmin(tbYmin.Text);
        }

        private void tbYmax_TextChanged(object sender, EventArgs e)
        {
            SetYmax(tbYmax.Text);
        }

        // These controls are read where they are used, when a run starts.
        private void cbBW_SelectedIndexChanged(object sender, EventArgs e) { }
        private void cbTxBW_SelectedIndexChanged(object sender, EventArgs e) { }
        private void cbMeasMode_SelectedIndexChanged(object sender, EventArgs e) { }
        private void cbModemType_SelectedIndexChanged(object sender, EventArgs e) { }
        private void cbRSSIType_SelectedIndexChanged(object sender, EventArgs e) { }
        private void cbTransientCheck_CheckedChanged(object sender, EventArgs e) { }
        private void cb_Fusion_CheckedChanged(object sender, EventArgs e) { }
        private void cb_UDTMode_CheckedChanged(object sender, EventArgs e) { }
        private void chkBoxEnableTx_CheckedChanged(object sender, EventArgs e) { }
        private void chkBoxSingleChMode_CheckedChanged(object sender, EventArgs e) { }
        private void chkboxMaxPower_CheckedChanged(object sender, EventArgs e) { }
        private void chkboxTargetDeviceType_CheckedChanged(object sender, EventArgs e) { }
        private void chkbxFTMDaemon_CheckedChanged(object sender, EventArgs e) { }
        private void radioButtonDeltaLimit_CheckedChanged(object sender, EventArgs e) { }
        private void radioButtonLimitLine_CheckedChanged(object sender, EventArgs e) { }
        private void tbNumRB_TextChanged(object sender, EventArgs e) { }
        private void tbStartRB_TextChanged(object sender, EventArgs e) { }
        private void tb_UDTIp_TextChanged(object sender, EventArgs e) { }

        private void bnAbout_Click(object sender, EventArgs e)
        {
            NPTDllVersion = FileVersionInfo.GetVersionInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, nptDllName)).FileVersion;
            MessageBox.Show("QDART Noise Profiling Tool Version " + Assembly.GetExecutingAssembly().GetName().Version
                + Environment.NewLine + nptDllName + " Version " + NPTDllVersion, "About");
        }

        private void bnBrowseDataFile_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog dialog = new OpenFileDialog { Filter = "Data files (*.csv)|*.csv" })
            {
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    tbParentDataFile.Text = dialog.FileName;
                    LoadParentDataFile(dialog.FileName);
                }
            }
        }

        private void bnBrowseLogFolder_Click(object sender, EventArgs e)
        {
            using (FolderBrowserDialog dialog = new FolderBrowserDialog { SelectedPath = tbLogFileFolder.Text })
            {
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    tbLogFileFolder.Text = dialog.SelectedPath;
                }
            }
        }

        private void bnOpenLogFolder_Click(object sender, EventArgs e)
        {
            try
            {
                if (Directory.Exists(tbLogFileFolder.Text))
                    Process.Start(tbLogFileFolder.Text);
            }
            catch (Exception ex)
            { ShowMessageWrapper(ex.Message); }
        }

        private void bnCheckPhoneConnected_Click(object sender, EventArgs e)
        {
            labelPhoneStatus.Text = CheckPhoneConnection() ? "Phone connected" : "Phone not connected";
        }

        private void bnSaveChart_Click(object sender, EventArgs e)
        {
            using (SaveFileDialog dialog = new SaveFileDialog { Filter = "PNG image (*.png)|*.png", InitialDirectory = tbLogFileFolder.Text })
            {
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    chart1.SaveImage(dialog.FileName, ChartImageFormat.Png);
                }
            }
        }

        // The WLAN settings the database gives and a run sends to the DLL.
        private void bnWLANmore_Click(object sender, EventArgs e)
        {
            MessageBox.Show("RF Gain: " + rfgain + Environment.NewLine + "ADC bits: " + adcbits + Environment.NewLine
                + "ADC clip voltage: " + ADCClipVoltage + Environment.NewLine + "EEPROM file: " + eepFName + Environment.NewLine
                + "2G/5G Rx gain index: " + WLAN2GRxGainIndex + "/" + WLAN5GRxGainIndex + Environment.NewLine
                + "2G/5G xLNA state: " + WLAN2GxLNAState + "/" + WLAN5GxLNAState, "WLAN settings");
        }

        // The signal generator's equipment and path loss are set in QDART's own tools.
        private void bnEditPathLoss_Click(object sender, EventArgs e) { }
        private void bnSetSigGen_Click(object sender, EventArgs e) { }
    }
}
