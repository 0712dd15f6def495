namespace NPTGUI
{
    partial class MainForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataVisualization.Charting.ChartArea chartArea1 = new System.Windows.Forms.DataVisualization.Charting.ChartArea();
            System.Windows.Forms.DataVisualization.Charting.Legend legend1 = new System.Windows.Forms.DataVisualization.Charting.Legend();
            System.Windows.Forms.DataVisualization.Charting.Series series1 = new System.Windows.Forms.DataVisualization.Charting.Series();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.bnRunStop = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.chart1 = new System.Windows.Forms.DataVisualization.Charting.Chart();
            this.groupBoxUUTConfig = new System.Windows.Forms.GroupBox();
            this.chkbxFTMDaemon = new System.Windows.Forms.CheckBox();
            this.gbWLANCtrls = new System.Windows.Forms.GroupBox();
            this.bnWLANmore = new System.Windows.Forms.Button();
            this.label29 = new System.Windows.Forms.Label();
            this.label26 = new System.Windows.Forms.Label();
            this.label27 = new System.Windows.Forms.Label();
            this.chkBxWLANCh0 = new System.Windows.Forms.CheckBox();
            this.cbMeasMode = new System.Windows.Forms.ComboBox();
            this.chkBxWLANCh1 = new System.Windows.Forms.CheckBox();
            this.lbPhyId = new System.Windows.Forms.Label();
            this.cbWLANPhyId = new System.Windows.Forms.ComboBox();
            this.gbWWAN_ChainCtrl = new System.Windows.Forms.GroupBox();
            this.label_BmId = new System.Windows.Forms.Label();
            this.numeric_BmId = new System.Windows.Forms.NumericUpDown();
            this.cb_LTEC2C3 = new System.Windows.Forms.CheckBox();
            this.lbAntennaSw = new System.Windows.Forms.Label();
            this.cbAntennaSwitch = new System.Windows.Forms.ComboBox();
            this.lbChainSub = new System.Windows.Forms.Label();
            this.cbChain = new System.Windows.Forms.ComboBox();
            this.cbDiversity = new System.Windows.Forms.CheckBox();
            this.label25 = new System.Windows.Forms.Label();
            this.label23 = new System.Windows.Forms.Label();
            this.cbTxBW = new System.Windows.Forms.ComboBox();
            this.cbModemType = new System.Windows.Forms.ComboBox();
            this.label12 = new System.Windows.Forms.Label();
            this.cbChipID = new System.Windows.Forms.ComboBox();
            this.gbReceiver = new System.Windows.Forms.GroupBox();
            this.cbRSSIType = new System.Windows.Forms.ComboBox();
            this.lbSamples = new System.Windows.Forms.Label();
            this.tbNoOfAverages = new System.Windows.Forms.TextBox();
            this.GroupBoxTransmitter = new System.Windows.Forms.GroupBox();
            this.groupBoxRB = new System.Windows.Forms.GroupBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.tbNumRB = new System.Windows.Forms.TextBox();
            this.tbStartRB = new System.Windows.Forms.TextBox();
            this.chkboxMaxPower = new System.Windows.Forms.CheckBox();
            this.label9 = new System.Windows.Forms.Label();
            this.tbPower = new System.Windows.Forms.TextBox();
            this.chkBoxEnableTx = new System.Windows.Forms.CheckBox();
            this.label8 = new System.Windows.Forms.Label();
            this.cbBW = new System.Windows.Forms.ComboBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.ncSingleChannel = new System.Windows.Forms.NumericUpDown();
            this.chkBoxSingleChMode = new System.Windows.Forms.CheckBox();
            this.chkboxChList5 = new System.Windows.Forms.CheckBox();
            this.tbStep5 = new System.Windows.Forms.TextBox();
            this.ncStop5 = new System.Windows.Forms.NumericUpDown();
            this.ncStart5 = new System.Windows.Forms.NumericUpDown();
            this.chkboxChList4 = new System.Windows.Forms.CheckBox();
            this.chkboxChList3 = new System.Windows.Forms.CheckBox();
            this.chkboxChList2 = new System.Windows.Forms.CheckBox();
            this.chkboxChList1 = new System.Windows.Forms.CheckBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.tbStep4 = new System.Windows.Forms.TextBox();
            this.tbStep3 = new System.Windows.Forms.TextBox();
            this.tbStep2 = new System.Windows.Forms.TextBox();
            this.tbStep1 = new System.Windows.Forms.TextBox();
            this.ncStop4 = new System.Windows.Forms.NumericUpDown();
            this.ncStart4 = new System.Windows.Forms.NumericUpDown();
            this.ncStop3 = new System.Windows.Forms.NumericUpDown();
            this.ncStart3 = new System.Windows.Forms.NumericUpDown();
            this.ncStop2 = new System.Windows.Forms.NumericUpDown();
            this.ncStart2 = new System.Windows.Forms.NumericUpDown();
            this.ncStop1 = new System.Windows.Forms.NumericUpDown();
            this.ncStart1 = new System.Windows.Forms.NumericUpDown();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.cbBand = new System.Windows.Forms.ComboBox();
            this.cbMode = new System.Windows.Forms.ComboBox();
            this.chkboxTargetDeviceType = new System.Windows.Forms.CheckBox();
            this.bnCheckPhoneConnected = new System.Windows.Forms.Button();
            this.groupBoxPhoneStatus = new System.Windows.Forms.GroupBox();
            this.label32 = new System.Windows.Forms.Label();
            this.cb_UDTMode = new System.Windows.Forms.CheckBox();
            this.tb_UDTIp = new System.Windows.Forms.TextBox();
            this.label31 = new System.Windows.Forms.Label();
            this.tb_HWID = new System.Windows.Forms.TextBox();
            this.cb_Fusion = new System.Windows.Forms.CheckBox();
            this.tbImei = new System.Windows.Forms.TextBox();
            this.labelPhoneStatus = new System.Windows.Forms.Label();
            this.cbOnlineModeOnExit = new System.Windows.Forms.CheckBox();
            this.gbDataLogOption = new System.Windows.Forms.GroupBox();
            this.tbLogFilePrefix = new System.Windows.Forms.TextBox();
            this.label30 = new System.Windows.Forms.Label();
            this.bnBrowseLogFolder = new System.Windows.Forms.Button();
            this.bnOpenLogFolder = new System.Windows.Forms.Button();
            this.tbLogFileFolder = new System.Windows.Forms.TextBox();
            this.lbLogFileFolder = new System.Windows.Forms.Label();
            this.gbChartOptions = new System.Windows.Forms.GroupBox();
            this.cbTransientCheck = new System.Windows.Forms.CheckBox();
            this.bnSaveChart = new System.Windows.Forms.Button();
            this.label15 = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.tbYmin = new System.Windows.Forms.TextBox();
            this.tbYmax = new System.Windows.Forms.TextBox();
            this.gbLimitTesting = new System.Windows.Forms.GroupBox();
            this.tbLimitExcdRX3 = new System.Windows.Forms.TextBox();
            this.tbDeltaLimitRX3 = new System.Windows.Forms.TextBox();
            this.tbDeltaLimitRX2 = new System.Windows.Forms.TextBox();
            this.tbLimitExcdRX2 = new System.Windows.Forms.TextBox();
            this.tbLimitLineRX3 = new System.Windows.Forms.TextBox();
            this.tbMaxFreqRX3 = new System.Windows.Forms.TextBox();
            this.tbMaxFreqRX2 = new System.Windows.Forms.TextBox();
            this.tbLimitLineRX2 = new System.Windows.Forms.TextBox();
            this.tbMaxChanRX3 = new System.Windows.Forms.TextBox();
            this.label22 = new System.Windows.Forms.Label();
            this.tbMaxDeltaRX2 = new System.Windows.Forms.TextBox();
            this.label28 = new System.Windows.Forms.Label();
            this.tbMaxChanRX2 = new System.Windows.Forms.TextBox();
            this.tbMaxDeltaRX3 = new System.Windows.Forms.TextBox();
            this.label19 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.tbLimitExcdRX1 = new System.Windows.Forms.TextBox();
            this.tbDeltaLimitRX1 = new System.Windows.Forms.TextBox();
            this.tbDeltaLimitRX0 = new System.Windows.Forms.TextBox();
            this.tbLimitExcdRX0 = new System.Windows.Forms.TextBox();
            this.bnBrowseDataFile = new System.Windows.Forms.Button();
            this.tbLimitLineRX1 = new System.Windows.Forms.TextBox();
            this.tbMaxFreqRX1 = new System.Windows.Forms.TextBox();
            this.labelDataFile2 = new System.Windows.Forms.Label();
            this.labelDataFile1 = new System.Windows.Forms.Label();
            this.tbMaxFreqRX0 = new System.Windows.Forms.TextBox();
            this.tbLimitLineRX0 = new System.Windows.Forms.TextBox();
            this.tbParentDataFile = new System.Windows.Forms.TextBox();
            this.tbMaxChanRX1 = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.tbMaxDeltaRX0 = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.tbMaxChanRX0 = new System.Windows.Forms.TextBox();
            this.tbMaxDeltaRX1 = new System.Windows.Forms.TextBox();
            this.radioButtonDeltaLimit = new System.Windows.Forms.RadioButton();
            this.radioButtonLimitLine = new System.Windows.Forms.RadioButton();
            this.radioButtonOff = new System.Windows.Forms.RadioButton();
            this.lbRunInfo = new System.Windows.Forms.Label();
            this.bnAbout = new System.Windows.Forms.Button();
            this.gbCalibrationScan = new System.Windows.Forms.GroupBox();
            this.label24 = new System.Windows.Forms.Label();
            this.cbTEControlType = new System.Windows.Forms.ComboBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.tbCalOffset = new System.Windows.Forms.TextBox();
            this.tbCalPower = new System.Windows.Forms.TextBox();
            this.bnEditPathLoss = new System.Windows.Forms.Button();
            this.bnSetSigGen = new System.Windows.Forms.Button();
            this.label13 = new System.Windows.Forms.Label();
            this.lbCalPower = new System.Windows.Forms.Label();
            this.chkboxCalScan = new System.Windows.Forms.CheckBox();
            this.label20 = new System.Windows.Forms.Label();
            this.label21 = new System.Windows.Forms.Label();
            this.lbTestStatus = new System.Windows.Forms.Label();
            this.ncStartDelay = new System.Windows.Forms.NumericUpDown();
            this.gbMisc = new System.Windows.Forms.GroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.chart1)).BeginInit();
            this.groupBoxUUTConfig.SuspendLayout();
            this.gbWLANCtrls.SuspendLayout();
            this.gbWWAN_ChainCtrl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numeric_BmId)).BeginInit();
            this.gbReceiver.SuspendLayout();
            this.GroupBoxTransmitter.SuspendLayout();
            this.groupBoxRB.SuspendLayout();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ncSingleChannel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart1)).BeginInit();
            this.groupBoxPhoneStatus.SuspendLayout();
            this.gbDataLogOption.SuspendLayout();
            this.gbChartOptions.SuspendLayout();
            this.gbLimitTesting.SuspendLayout();
            this.gbCalibrationScan.SuspendLayout();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ncStartDelay)).BeginInit();
            this.gbMisc.SuspendLayout();
            this.SuspendLayout();
            // 
            // bnRunStop
            // 
            this.bnRunStop.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.bnRunStop.Location = new System.Drawing.Point(954, 12);
            this.bnRunStop.Name = "bnRunStop";
            this.bnRunStop.Size = new System.Drawing.Size(71, 36);
            this.bnRunStop.TabIndex = 0;
            this.bnRunStop.Text = "Run";
            this.bnRunStop.UseVisualStyleBackColor = true;
            this.bnRunStop.Click += new System.EventHandler(this.bnRunStop_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // chart1
            // 
            this.chart1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chart1.BackColor = System.Drawing.SystemColors.Control;
            this.chart1.BorderlineColor = System.Drawing.Color.DarkGray;
            this.chart1.BorderlineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid;
            this.chart1.BorderlineWidth = 2;
            this.chart1.BorderSkin.BackColor = System.Drawing.Color.Transparent;
            chartArea1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            chartArea1.Name = "ChartArea1";
            this.chart1.ChartAreas.Add(chartArea1);
            legend1.Name = "Legend1";
            this.chart1.Legends.Add(legend1);
            this.chart1.Location = new System.Drawing.Point(12, 412);
            this.chart1.Name = "chart1";
            series1.ChartArea = "ChartArea1";
            series1.EmptyPointStyle.Color = System.Drawing.Color.Transparent;
            series1.IsXValueIndexed = true;
            series1.Legend = "Legend1";
            series1.Name = "RX0";
            this.chart1.Series.Add(series1);
            this.chart1.Size = new System.Drawing.Size(996, 440);
            this.chart1.TabIndex = 5;
            this.chart1.Text = "chart1";
            // 
            // groupBoxUUTConfig
            // 
            this.groupBoxUUTConfig.Controls.Add(this.chkbxFTMDaemon);
            this.groupBoxUUTConfig.Controls.Add(this.gbWLANCtrls);
            this.groupBoxUUTConfig.Controls.Add(this.gbWWAN_ChainCtrl);
            this.groupBoxUUTConfig.Controls.Add(this.label25);
            this.groupBoxUUTConfig.Controls.Add(this.label23);
            this.groupBoxUUTConfig.Controls.Add(this.cbTxBW);
            this.groupBoxUUTConfig.Controls.Add(this.cbModemType);
            this.groupBoxUUTConfig.Controls.Add(this.label12);
            this.groupBoxUUTConfig.Controls.Add(this.cbChipID);
            this.groupBoxUUTConfig.Controls.Add(this.gbReceiver);
            this.groupBoxUUTConfig.Controls.Add(this.GroupBoxTransmitter);
            this.groupBoxUUTConfig.Controls.Add(this.label8);
            this.groupBoxUUTConfig.Controls.Add(this.cbBW);
            this.groupBoxUUTConfig.Controls.Add(this.groupBox2);
            this.groupBoxUUTConfig.Controls.Add(this.label2);
            this.groupBoxUUTConfig.Controls.Add(this.label1);
            this.groupBoxUUTConfig.Controls.Add(this.cbBand);
            this.groupBoxUUTConfig.Controls.Add(this.cbMode);
            this.groupBoxUUTConfig.Location = new System.Drawing.Point(372, 12);
            this.groupBoxUUTConfig.Name = "groupBoxUUTConfig";
            this.groupBoxUUTConfig.Size = new System.Drawing.Size(575, 266);
            this.groupBoxUUTConfig.TabIndex = 6;
            this.groupBoxUUTConfig.TabStop = false;
            this.groupBoxUUTConfig.Text = "Unit Under Test Configuration";
            // 
            // chkbxFTMDaemon
            // 
            this.chkbxFTMDaemon.AutoSize = true;
            this.chkbxFTMDaemon.Location = new System.Drawing.Point(77, 175);
            this.chkbxFTMDaemon.Name = "chkbxFTMDaemon";
            this.chkbxFTMDaemon.Size = new System.Drawing.Size(106, 17);
            this.chkbxFTMDaemon.TabIndex = 39;
            this.chkbxFTMDaemon.Text = "ftmdaemon cmds";
            this.chkbxFTMDaemon.UseVisualStyleBackColor = true;
            this.chkbxFTMDaemon.CheckedChanged += new System.EventHandler(this.chkbxFTMDaemon_CheckedChanged);
            // 
            // gbWLANCtrls
            // 
            this.gbWLANCtrls.Controls.Add(this.bnWLANmore);
            this.gbWLANCtrls.Controls.Add(this.label29);
            this.gbWLANCtrls.Controls.Add(this.label26);
            this.gbWLANCtrls.Controls.Add(this.label27);
            this.gbWLANCtrls.Controls.Add(this.chkBxWLANCh0);
            this.gbWLANCtrls.Controls.Add(this.cbMeasMode);
            this.gbWLANCtrls.Controls.Add(this.chkBxWLANCh1);
            this.gbWLANCtrls.Controls.Add(this.lbPhyId);
            this.gbWLANCtrls.Controls.Add(this.cbWLANPhyId);
            this.gbWLANCtrls.Location = new System.Drawing.Point(312, 199);
            this.gbWLANCtrls.Name = "gbWLANCtrls";
            this.gbWLANCtrls.Size = new System.Drawing.Size(254, 58);
            this.gbWLANCtrls.TabIndex = 38;
            this.gbWLANCtrls.TabStop = false;
            this.gbWLANCtrls.Text = "WLAN";
            // 
            // bnWLANmore
            // 
            this.bnWLANmore.FlatAppearance.BorderColor = System.Drawing.Color.DimGray;
            this.bnWLANmore.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bnWLANmore.Location = new System.Drawing.Point(206, 18);
            this.bnWLANmore.Name = "bnWLANmore";
            this.bnWLANmore.Size = new System.Drawing.Size(42, 23);
            this.bnWLANmore.TabIndex = 38;
            this.bnWLANmore.Text = "More";
            this.bnWLANmore.UseVisualStyleBackColor = true;
            this.bnWLANmore.Click += new System.EventHandler(this.bnWLANmore_Click);
            // 
            // label29
            // 
            this.label29.AutoSize = true;
            this.label29.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label29.Location = new System.Drawing.Point(133, 42);
            this.label29.Name = "label29";
            this.label29.Size = new System.Drawing.Size(50, 12);
            this.label29.TabIndex = 37;
            this.label29.Text = "WLAN BW";
            // 
            // label26
            // 
            this.label26.AutoSize = true;
            this.label26.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label26.Location = new System.Drawing.Point(2, 40);
            this.label26.Name = "label26";
            this.label26.Size = new System.Drawing.Size(24, 12);
            this.label26.TabIndex = 34;
            this.label26.Text = "CH0";
            // 
            // label27
            // 
            this.label27.AutoSize = true;
            this.label27.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label27.Location = new System.Drawing.Point(26, 40);
            this.label27.Name = "label27";
            this.label27.Size = new System.Drawing.Size(24, 12);
            this.label27.TabIndex = 35;
            this.label27.Text = "CH1";
            // 
            // chkBxWLANCh0
            // 
            this.chkBxWLANCh0.AutoSize = true;
            this.chkBxWLANCh0.Location = new System.Drawing.Point(10, 21);
            this.chkBxWLANCh0.Name = "chkBxWLANCh0";
            this.chkBxWLANCh0.Size = new System.Drawing.Size(15, 14);
            this.chkBxWLANCh0.TabIndex = 31;
            this.chkBxWLANCh0.UseVisualStyleBackColor = true;
            this.chkBxWLANCh0.CheckedChanged += new System.EventHandler(this.chkBxWLANCh0_CheckedChanged);
            // 
            // cbMeasMode
            // 
            this.cbMeasMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbMeasMode.FormattingEnabled = true;
            this.cbMeasMode.Items.AddRange(new object[] {
            "20MHz",
            "1MHz"});
            this.cbMeasMode.Location = new System.Drawing.Point(127, 19);
            this.cbMeasMode.Name = "cbMeasMode";
            this.cbMeasMode.Size = new System.Drawing.Size(66, 21);
            this.cbMeasMode.TabIndex = 30;
            this.cbMeasMode.SelectedIndexChanged += new System.EventHandler(this.cbMeasMode_SelectedIndexChanged);
            // 
            // chkBxWLANCh1
            // 
            this.chkBxWLANCh1.AutoSize = true;
            this.chkBxWLANCh1.Location = new System.Drawing.Point(31, 21);
            this.chkBxWLANCh1.Name = "chkBxWLANCh1";
            this.chkBxWLANCh1.Size = new System.Drawing.Size(15, 14);
            this.chkBxWLANCh1.TabIndex = 32;
            this.chkBxWLANCh1.UseVisualStyleBackColor = true;
            this.chkBxWLANCh1.CheckedChanged += new System.EventHandler(this.chkBxWLANCh1_CheckedChanged);
            // 
            // lbPhyId
            // 
            this.lbPhyId.AutoSize = true;
            this.lbPhyId.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbPhyId.Location = new System.Drawing.Point(60, 42);
            this.lbPhyId.Name = "lbPhyId";
            this.lbPhyId.Size = new System.Drawing.Size(59, 12);
            this.lbPhyId.TabIndex = 29;
            this.lbPhyId.Text = "WLAN PhyId";
            // 
            // cbWLANPhyId
            // 
            this.cbWLANPhyId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbWLANPhyId.FormattingEnabled = true;
            this.cbWLANPhyId.Items.AddRange(new object[] {
            "PhyA",
            "PhyB"});
            this.cbWLANPhyId.Location = new System.Drawing.Point(53, 19);
            this.cbWLANPhyId.Name = "cbWLANPhyId";
            this.cbWLANPhyId.Size = new System.Drawing.Size(68, 21);
            this.cbWLANPhyId.TabIndex = 28;
            // 
            // gbWWAN_ChainCtrl
            // 
            this.gbWWAN_ChainCtrl.AutoSize = true;
            this.gbWWAN_ChainCtrl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.gbWWAN_ChainCtrl.Controls.Add(this.label_BmId);
            this.gbWWAN_ChainCtrl.Controls.Add(this.numeric_BmId);
            this.gbWWAN_ChainCtrl.Controls.Add(this.cb_LTEC2C3);
            this.gbWWAN_ChainCtrl.Controls.Add(this.lbAntennaSw);
            this.gbWWAN_ChainCtrl.Controls.Add(this.cbAntennaSwitch);
            this.gbWWAN_ChainCtrl.Controls.Add(this.lbChainSub);
            this.gbWWAN_ChainCtrl.Controls.Add(this.cbChain);
            this.gbWWAN_ChainCtrl.Controls.Add(this.cbDiversity);
            this.gbWWAN_ChainCtrl.Location = new System.Drawing.Point(5, 191);
            this.gbWWAN_ChainCtrl.Name = "gbWWAN_ChainCtrl";
            this.gbWWAN_ChainCtrl.Padding = new System.Windows.Forms.Padding(1, 0, 5, 0);
            this.gbWWAN_ChainCtrl.Size = new System.Drawing.Size(300, 71);
            this.gbWWAN_ChainCtrl.TabIndex = 37;
            this.gbWWAN_ChainCtrl.TabStop = false;
            this.gbWWAN_ChainCtrl.Text = "WWAN";
            // 
            // label_BmId
            // 
            this.label_BmId.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left));
            this.label_BmId.AutoSize = true;
            this.label_BmId.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F);
            this.label_BmId.Location = new System.Drawing.Point(248, 42);
            this.label_BmId.Name = "label_BmId";
            this.label_BmId.Size = new System.Drawing.Size(41, 12);
            this.label_BmId.TabIndex = 28;
            this.label_BmId.Text = "Beam ID";
            // 
            // numeric_BmId
            // 
            this.numeric_BmId.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left));
            this.numeric_BmId.Location = new System.Drawing.Point(250, 22);
            this.numeric_BmId.Name = "numeric_BmId";
            this.numeric_BmId.Size = new System.Drawing.Size(42, 20);
            this.numeric_BmId.TabIndex = 27;
            // 
            // cb_LTEC2C3
            // 
            this.cb_LTEC2C3.AutoSize = true;
            this.cb_LTEC2C3.Location = new System.Drawing.Point(6, 38);
            this.cb_LTEC2C3.Name = "cb_LTEC2C3";
            this.cb_LTEC2C3.Size = new System.Drawing.Size(92, 17);
            this.cb_LTEC2C3.TabIndex = 26;
            this.cb_LTEC2C3.Text = "RX2 and RX3";
            this.cb_LTEC2C3.UseVisualStyleBackColor = true;
            this.cb_LTEC2C3.CheckedChanged += new System.EventHandler(this.cb_LTEC2C3_CheckedChanged);
            // 
            // lbAntennaSw
            // 
            this.lbAntennaSw.AutoSize = true;
            this.lbAntennaSw.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbAntennaSw.Location = new System.Drawing.Point(179, 43);
            this.lbAntennaSw.Name = "lbAntennaSw";
            this.lbAntennaSw.Size = new System.Drawing.Size(42, 12);
            this.lbAntennaSw.TabIndex = 25;
            this.lbAntennaSw.Text = "Ant. Sw.";
            // 
            // cbAntennaSwitch
            // 
            this.cbAntennaSwitch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbAntennaSwitch.FormattingEnabled = true;
            this.cbAntennaSwitch.Items.AddRange(new object[] {
            "NoSwitch",
            "A",
            "B",
            "C",
            "D"});
            this.cbAntennaSwitch.Location = new System.Drawing.Point(165, 21);
            this.cbAntennaSwitch.Name = "cbAntennaSwitch";
            this.cbAntennaSwitch.Size = new System.Drawing.Size(80, 21);
            this.cbAntennaSwitch.TabIndex = 24;
            // 
            // lbChainSub
            // 
            this.lbChainSub.AutoSize = true;
            this.lbChainSub.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbChainSub.Location = new System.Drawing.Point(106, 44);
            this.lbChainSub.Name = "lbChainSub";
            this.lbChainSub.Size = new System.Drawing.Size(56, 12);
            this.lbChainSub.TabIndex = 23;
            this.lbChainSub.Text = "Chain/Subs.";
            // 
            // cbChain
            // 
            this.cbChain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbChain.FormattingEnabled = true;
            this.cbChain.Items.AddRange(new object[] {
            "0",
            "1",
            "2"});
            this.cbChain.Location = new System.Drawing.Point(111, 21);
            this.cbChain.Name = "cbChain";
            this.cbChain.Size = new System.Drawing.Size(45, 21);
            this.cbChain.TabIndex = 22;
            // 
            // cbDiversity
            // 
            this.cbDiversity.AutoSize = true;
            this.cbDiversity.Location = new System.Drawing.Point(6, 18);
            this.cbDiversity.Name = "cbDiversity";
            this.cbDiversity.Size = new System.Drawing.Size(96, 17);
            this.cbDiversity.TabIndex = 8;
            this.cbDiversity.Text = "Diversity (RX1)";
            this.cbDiversity.UseVisualStyleBackColor = true;
            // 
            // label25
            // 
            this.label25.AutoSize = true;
            this.label25.Location = new System.Drawing.Point(11, 126);
            this.label25.Name = "label25";
            this.label25.Size = new System.Drawing.Size(59, 13);
            this.label25.TabIndex = 27;
            this.label25.Text = "RF Modem";
            // 
            // label23
            // 
            this.label23.AutoSize = true;
            this.label23.Location = new System.Drawing.Point(13, 103);
            this.label23.Name = "label23";
            this.label23.Size = new System.Drawing.Size(42, 13);
            this.label23.TabIndex = 25;
            this.label23.Text = "TX BW";
            // 
            // cbTxBW
            // 
            this.cbTxBW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbTxBW.FormattingEnabled = true;
            this.cbTxBW.Location = new System.Drawing.Point(76, 99);
            this.cbTxBW.Name = "cbTxBW";
            this.cbTxBW.Size = new System.Drawing.Size(121, 21);
            this.cbTxBW.TabIndex = 24;
            this.cbTxBW.SelectedIndexChanged += new System.EventHandler(this.cbTxBW_SelectedIndexChanged);
            // 
            // cbModemType
            // 
            this.cbModemType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbModemType.DropDownWidth = 160;
            this.cbModemType.FormattingEnabled = true;
            this.cbModemType.Items.AddRange(new object[] {
            "MDM9x45/MSM8996 or earlier",
            "MDM9x55/MSM8998 or later"});
            this.cbModemType.Location = new System.Drawing.Point(76, 124);
            this.cbModemType.Name = "cbModemType";
            this.cbModemType.Size = new System.Drawing.Size(121, 21);
            this.cbModemType.TabIndex = 26;
            this.cbModemType.SelectedIndexChanged += new System.EventHandler(this.cbModemType_SelectedIndexChanged);
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(1, 155);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(73, 13);
            this.label12.TabIndex = 20;
            this.label12.Text = "Conn. Chip ID";
            // 
            // cbChipID
            // 
            this.cbChipID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbChipID.FormattingEnabled = true;
            this.cbChipID.Location = new System.Drawing.Point(76, 150);
            this.cbChipID.Name = "cbChipID";
            this.cbChipID.Size = new System.Drawing.Size(121, 21);
            this.cbChipID.TabIndex = 19;
            this.cbChipID.SelectedIndexChanged += new System.EventHandler(this.cbChipID_SelectedIndexChanged);
            // 
            // gbReceiver
            // 
            this.gbReceiver.Controls.Add(this.cbRSSIType);
            this.gbReceiver.Controls.Add(this.lbSamples);
            this.gbReceiver.Controls.Add(this.tbNoOfAverages);
            this.gbReceiver.Location = new System.Drawing.Point(438, 136);
            this.gbReceiver.Name = "gbReceiver";
            this.gbReceiver.Size = new System.Drawing.Size(131, 65);
            this.gbReceiver.TabIndex = 18;
            this.gbReceiver.TabStop = false;
            this.gbReceiver.Text = "Receiver";
            // 
            // cbRSSIType
            // 
            this.cbRSSIType.FormattingEnabled = true;
            this.cbRSSIType.Items.AddRange(new object[] {
            "Mean",
            "95thPercentile",
            "Max"});
            this.cbRSSIType.Location = new System.Drawing.Point(9, 36);
            this.cbRSSIType.Name = "cbRSSIType";
            this.cbRSSIType.Size = new System.Drawing.Size(110, 21);
            this.cbRSSIType.TabIndex = 19;
            this.cbRSSIType.SelectedIndexChanged += new System.EventHandler(this.cbRSSIType_SelectedIndexChanged);
            // 
            // lbSamples
            // 
            this.lbSamples.AutoSize = true;
            this.lbSamples.Location = new System.Drawing.Point(6, 18);
            this.lbSamples.Name = "lbSamples";
            this.lbSamples.Size = new System.Drawing.Size(76, 13);
            this.lbSamples.TabIndex = 18;
            this.lbSamples.Text = "No of Samples";
            // 
            // tbNoOfAverages
            // 
            this.tbNoOfAverages.Location = new System.Drawing.Point(91, 16);
            this.tbNoOfAverages.Name = "tbNoOfAverages";
            this.tbNoOfAverages.Size = new System.Drawing.Size(28, 20);
            this.tbNoOfAverages.TabIndex = 17;
            this.tbNoOfAverages.Text = "20";
            // 
            // GroupBoxTransmitter
            // 
            this.GroupBoxTransmitter.Controls.Add(this.groupBoxRB);
            this.GroupBoxTransmitter.Controls.Add(this.chkboxMaxPower);
            this.GroupBoxTransmitter.Controls.Add(this.label9);
            this.GroupBoxTransmitter.Controls.Add(this.tbPower);
            this.GroupBoxTransmitter.Controls.Add(this.chkBoxEnableTx);
            this.GroupBoxTransmitter.Location = new System.Drawing.Point(438, 8);
            this.GroupBoxTransmitter.Name = "GroupBoxTransmitter";
            this.GroupBoxTransmitter.Size = new System.Drawing.Size(128, 129);
            this.GroupBoxTransmitter.TabIndex = 7;
            this.GroupBoxTransmitter.TabStop = false;
            this.GroupBoxTransmitter.Text = "Transmitter";
            // 
            // groupBoxRB
            // 
            this.groupBoxRB.Controls.Add(this.label7);
            this.groupBoxRB.Controls.Add(this.label6);
            this.groupBoxRB.Controls.Add(this.tbNumRB);
            this.groupBoxRB.Controls.Add(this.tbStartRB);
            this.groupBoxRB.Location = new System.Drawing.Point(6, 66);
            this.groupBoxRB.Name = "groupBoxRB";
            this.groupBoxRB.Size = new System.Drawing.Size(113, 57);
            this.groupBoxRB.TabIndex = 4;
            this.groupBoxRB.TabStop = false;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(20, 36);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(44, 13);
            this.label7.TabIndex = 26;
            this.label7.Text = "NumRB";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(20, 15);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(44, 13);
            this.label6.TabIndex = 25;
            this.label6.Text = "StartRB";
            // 
            // tbNumRB
            // 
            this.tbNumRB.Location = new System.Drawing.Point(66, 32);
            this.tbNumRB.Name = "tbNumRB";
            this.tbNumRB.Size = new System.Drawing.Size(28, 20);
            this.tbNumRB.TabIndex = 24;
            this.tbNumRB.TextChanged += new System.EventHandler(this.tbNumRB_TextChanged);
            // 
            // tbStartRB
            // 
            this.tbStartRB.BackColor = System.Drawing.SystemColors.Window;
            this.tbStartRB.Location = new System.Drawing.Point(66, 11);
            this.tbStartRB.Name = "tbStartRB";
            this.tbStartRB.Size = new System.Drawing.Size(29, 20);
            this.tbStartRB.TabIndex = 23;
            this.tbStartRB.TextChanged += new System.EventHandler(this.tbStartRB_TextChanged);
            // 
            // chkboxMaxPower
            // 
            this.chkboxMaxPower.AutoSize = true;
            this.chkboxMaxPower.Location = new System.Drawing.Point(77, 21);
            this.chkboxMaxPower.Name = "chkboxMaxPower";
            this.chkboxMaxPower.Size = new System.Drawing.Size(46, 17);
            this.chkboxMaxPower.TabIndex = 3;
            this.chkboxMaxPower.Text = "Max";
            this.chkboxMaxPower.UseVisualStyleBackColor = true;
            this.chkboxMaxPower.CheckedChanged += new System.EventHandler(this.chkboxMaxPower_CheckedChanged);
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(6, 47);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(64, 13);
            this.label9.TabIndex = 2;
            this.label9.Text = "Power(dBm)";
            // 
            // tbPower
            // 
            this.tbPower.Location = new System.Drawing.Point(70, 44);
            this.tbPower.Name = "tbPower";
            this.tbPower.Size = new System.Drawing.Size(30, 20);
            this.tbPower.TabIndex = 1;
            // 
            // chkBoxEnableTx
            // 
            this.chkBoxEnableTx.AutoSize = true;
            this.chkBoxEnableTx.Location = new System.Drawing.Point(12, 21);
            this.chkBoxEnableTx.Name = "chkBoxEnableTx";
            this.chkBoxEnableTx.Size = new System.Drawing.Size(57, 17);
            this.chkBoxEnableTx.TabIndex = 0;
            this.chkBoxEnableTx.Text = "Tx ON";
            this.chkBoxEnableTx.UseVisualStyleBackColor = true;
            this.chkBoxEnableTx.CheckedChanged += new System.EventHandler(this.chkBoxEnableTx_CheckedChanged);
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(13, 78);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(43, 13);
            this.label8.TabIndex = 6;
            this.label8.Text = "RX BW";
            // 
            // cbBW
            // 
            this.cbBW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbBW.FormattingEnabled = true;
            this.cbBW.Location = new System.Drawing.Point(76, 74);
            this.cbBW.Name = "cbBW";
            this.cbBW.Size = new System.Drawing.Size(121, 21);
            this.cbBW.TabIndex = 5;
            this.cbBW.SelectedIndexChanged += new System.EventHandler(this.cbBW_SelectedIndexChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.ncSingleChannel);
            this.groupBox2.Controls.Add(this.chkBoxSingleChMode);
            this.groupBox2.Controls.Add(this.chkboxChList5);
            this.groupBox2.Controls.Add(this.tbStep5);
            this.groupBox2.Controls.Add(this.ncStop5);
            this.groupBox2.Controls.Add(this.ncStart5);
            this.groupBox2.Controls.Add(this.chkboxChList4);
            this.groupBox2.Controls.Add(this.chkboxChList3);
            this.groupBox2.Controls.Add(this.chkboxChList2);
            this.groupBox2.Controls.Add(this.chkboxChList1);
            this.groupBox2.Controls.Add(this.label5);
            this.groupBox2.Controls.Add(this.label4);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Controls.Add(this.tbStep4);
            this.groupBox2.Controls.Add(this.tbStep3);
            this.groupBox2.Controls.Add(this.tbStep2);
            this.groupBox2.Controls.Add(this.tbStep1);
            this.groupBox2.Controls.Add(this.ncStop4);
            this.groupBox2.Controls.Add(this.ncStart4);
            this.groupBox2.Controls.Add(this.ncStop3);
            this.groupBox2.Controls.Add(this.ncStart3);
            this.groupBox2.Controls.Add(this.ncStop2);
            this.groupBox2.Controls.Add(this.ncStart2);
            this.groupBox2.Controls.Add(this.ncStop1);
            this.groupBox2.Controls.Add(this.ncStart1);
            this.groupBox2.Location = new System.Drawing.Point(202, 8);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(228, 190);
            this.groupBox2.TabIndex = 4;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Channel Loop Settings (Downlink channels)";
            // 
            // ncSingleChannel
            // 
            this.ncSingleChannel.Location = new System.Drawing.Point(154, 158);
            this.ncSingleChannel.Name = "ncSingleChannel";
            this.ncSingleChannel.Size = new System.Drawing.Size(57, 20);
            this.ncSingleChannel.TabIndex = 29;
            // 
            // chkBoxSingleChMode
            // 
            this.chkBoxSingleChMode.AutoSize = true;
            this.chkBoxSingleChMode.Location = new System.Drawing.Point(9, 160);
            this.chkBoxSingleChMode.Name = "chkBoxSingleChMode";
            this.chkBoxSingleChMode.Size = new System.Drawing.Size(149, 17);
            this.chkBoxSingleChMode.TabIndex = 28;
            this.chkBoxSingleChMode.Text = "Single Channel Mode Ch :";
            this.chkBoxSingleChMode.UseVisualStyleBackColor = true;
            this.chkBoxSingleChMode.CheckedChanged += new System.EventHandler(this.chkBoxSingleChMode_CheckedChanged);
            // 
            // chkboxChList5
            // 
            this.chkboxChList5.AutoSize = true;
            this.chkboxChList5.Location = new System.Drawing.Point(9, 132);
            this.chkboxChList5.Name = "chkboxChList5";
            this.chkboxChList5.Size = new System.Drawing.Size(15, 14);
            this.chkboxChList5.TabIndex = 27;
            this.chkboxChList5.UseVisualStyleBackColor = true;
            // 
            // tbStep5
            // 
            this.tbStep5.Location = new System.Drawing.Point(179, 129);
            this.tbStep5.Name = "tbStep5";
            this.tbStep5.Size = new System.Drawing.Size(40, 20);
            this.tbStep5.TabIndex = 26;
            // 
            // ncStop5
            // 
            this.ncStop5.Location = new System.Drawing.Point(109, 129);
            this.ncStop5.Name = "ncStop5";
            this.ncStop5.Size = new System.Drawing.Size(64, 20);
            this.ncStop5.TabIndex = 25;
            // 
            // ncStart5
            // 
            this.ncStart5.Location = new System.Drawing.Point(35, 129);
            this.ncStart5.Name = "ncStart5";
            this.ncStart5.Size = new System.Drawing.Size(68, 20);
            this.ncStart5.TabIndex = 24;
            // 
            // chkboxChList4
            // 
            this.chkboxChList4.AutoSize = true;
            this.chkboxChList4.Location = new System.Drawing.Point(9, 109);
            this.chkboxChList4.Name = "chkboxChList4";
            this.chkboxChList4.Size = new System.Drawing.Size(15, 14);
            this.chkboxChList4.TabIndex = 18;
            this.chkboxChList4.UseVisualStyleBackColor = true;
            // 
            // chkboxChList3
            // 
            this.chkboxChList3.AutoSize = true;
            this.chkboxChList3.Location = new System.Drawing.Point(9, 85);
            this.chkboxChList3.Name = "chkboxChList3";
            this.chkboxChList3.Size = new System.Drawing.Size(15, 14);
            this.chkboxChList3.TabIndex = 17;
            this.chkboxChList3.UseVisualStyleBackColor = true;
            // 
            // chkboxChList2
            // 
            this.chkboxChList2.AutoSize = true;
            this.chkboxChList2.Location = new System.Drawing.Point(9, 61);
            this.chkboxChList2.Name = "chkboxChList2";
            this.chkboxChList2.Size = new System.Drawing.Size(15, 14);
            this.chkboxChList2.TabIndex = 16;
            this.chkboxChList2.UseVisualStyleBackColor = true;
            // 
            // chkboxChList1
            // 
            this.chkboxChList1.AutoSize = true;
            this.chkboxChList1.Location = new System.Drawing.Point(9, 35);
            this.chkboxChList1.Name = "chkboxChList1";
            this.chkboxChList1.Size = new System.Drawing.Size(15, 14);
            this.chkboxChList1.TabIndex = 15;
            this.chkboxChList1.UseVisualStyleBackColor = true;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(184, 17);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(29, 13);
            this.label5.TabIndex = 14;
            this.label5.Text = "Step";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(107, 17);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(29, 13);
            this.label4.TabIndex = 13;
            this.label4.Text = "Stop";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(51, 17);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(29, 13);
            this.label3.TabIndex = 12;
            this.label3.Text = "Start";
            // 
            // tbStep4
            // 
            this.tbStep4.Location = new System.Drawing.Point(179, 106);
            this.tbStep4.Name = "tbStep4";
            this.tbStep4.Size = new System.Drawing.Size(40, 20);
            this.tbStep4.TabIndex = 11;
            // 
            // tbStep3
            // 
            this.tbStep3.Location = new System.Drawing.Point(179, 82);
            this.tbStep3.Name = "tbStep3";
            this.tbStep3.Size = new System.Drawing.Size(40, 20);
            this.tbStep3.TabIndex = 10;
            // 
            // tbStep2
            // 
            this.tbStep2.Location = new System.Drawing.Point(179, 58);
            this.tbStep2.Name = "tbStep2";
            this.tbStep2.Size = new System.Drawing.Size(40, 20);
            this.tbStep2.TabIndex = 9;
            // 
            // tbStep1
            // 
            this.tbStep1.Location = new System.Drawing.Point(179, 32);
            this.tbStep1.Name = "tbStep1";
            this.tbStep1.Size = new System.Drawing.Size(40, 20);
            this.tbStep1.TabIndex = 8;
            // 
            // ncStop4
            // 
            this.ncStop4.Location = new System.Drawing.Point(109, 106);
            this.ncStop4.Name = "ncStop4";
            this.ncStop4.Size = new System.Drawing.Size(64, 20);
            this.ncStop4.TabIndex = 7;
            // 
            // ncStart4
            // 
            this.ncStart4.Location = new System.Drawing.Point(35, 106);
            this.ncStart4.Name = "ncStart4";
            this.ncStart4.Size = new System.Drawing.Size(68, 20);
            this.ncStart4.TabIndex = 6;
            // 
            // ncStop3
            // 
            this.ncStop3.Location = new System.Drawing.Point(109, 82);
            this.ncStop3.Name = "ncStop3";
            this.ncStop3.Size = new System.Drawing.Size(64, 20);
            this.ncStop3.TabIndex = 5;
            // 
            // ncStart3
            // 
            this.ncStart3.Location = new System.Drawing.Point(35, 82);
            this.ncStart3.Name = "ncStart3";
            this.ncStart3.Size = new System.Drawing.Size(68, 20);
            this.ncStart3.TabIndex = 4;
            // 
            // ncStop2
            // 
            this.ncStop2.Location = new System.Drawing.Point(109, 58);
            this.ncStop2.Name = "ncStop2";
            this.ncStop2.Size = new System.Drawing.Size(64, 20);
            this.ncStop2.TabIndex = 3;
            // 
            // ncStart2
            // 
            this.ncStart2.Location = new System.Drawing.Point(35, 58);
            this.ncStart2.Name = "ncStart2";
            this.ncStart2.Size = new System.Drawing.Size(68, 20);
            this.ncStart2.TabIndex = 2;
            // 
            // ncStop1
            // 
            this.ncStop1.Location = new System.Drawing.Point(109, 32);
            this.ncStop1.Name = "ncStop1";
            this.ncStop1.Size = new System.Drawing.Size(64, 20);
            this.ncStop1.TabIndex = 1;
            // 
            // ncStart1
            // 
            this.ncStart1.Location = new System.Drawing.Point(35, 32);
            this.ncStart1.Name = "ncStart1";
            this.ncStart1.Size = new System.Drawing.Size(68, 20);
            this.ncStart1.TabIndex = 0;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(13, 52);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(32, 13);
            this.label2.TabIndex = 3;
            this.label2.Text = "Band";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(13, 28);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(34, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "Mode";
            // 
            // cbBand
            // 
            this.cbBand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbBand.FormattingEnabled = true;
            this.cbBand.Location = new System.Drawing.Point(76, 49);
            this.cbBand.Name = "cbBand";
            this.cbBand.Size = new System.Drawing.Size(121, 21);
            this.cbBand.TabIndex = 1;
            this.cbBand.SelectedIndexChanged += new System.EventHandler(this.cbBand_SelectedIndexChanged);
            // 
            // cbMode
            // 
            this.cbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbMode.FormattingEnabled = true;
            this.cbMode.Location = new System.Drawing.Point(76, 24);
            this.cbMode.Name = "cbMode";
            this.cbMode.Size = new System.Drawing.Size(121, 21);
            this.cbMode.TabIndex = 0;
            this.cbMode.SelectedIndexChanged += new System.EventHandler(this.cbMode_SelectedIndexChanged);
            // 
            // chkboxTargetDeviceType
            // 
            this.chkboxTargetDeviceType.AutoSize = true;
            this.chkboxTargetDeviceType.Location = new System.Drawing.Point(20, 92);
            this.chkboxTargetDeviceType.Name = "chkboxTargetDeviceType";
            this.chkboxTargetDeviceType.Size = new System.Drawing.Size(83, 17);
            this.chkboxTargetDeviceType.TabIndex = 21;
            this.chkboxTargetDeviceType.Text = "APQ device";
            this.chkboxTargetDeviceType.UseVisualStyleBackColor = true;
            this.chkboxTargetDeviceType.CheckedChanged += new System.EventHandler(this.chkboxTargetDeviceType_CheckedChanged);
            // 
            // bnCheckPhoneConnected
            // 
            this.bnCheckPhoneConnected.FlatAppearance.BorderColor = System.Drawing.Color.Silver;
            this.bnCheckPhoneConnected.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bnCheckPhoneConnected.Location = new System.Drawing.Point(31, 14);
            this.bnCheckPhoneConnected.Name = "bnCheckPhoneConnected";
            this.bnCheckPhoneConnected.Size = new System.Drawing.Size(139, 24);
            this.bnCheckPhoneConnected.TabIndex = 7;
            this.bnCheckPhoneConnected.Text = "CHECK PHONE CONN.";
            this.bnCheckPhoneConnected.UseVisualStyleBackColor = true;
            this.bnCheckPhoneConnected.Click += new System.EventHandler(this.bnCheckPhoneConnected_Click);
            // 
            // groupBoxPhoneStatus
            // 
            this.groupBoxPhoneStatus.BackColor = System.Drawing.SystemColors.Control;
            this.groupBoxPhoneStatus.Controls.Add(this.label32);
            this.groupBoxPhoneStatus.Controls.Add(this.cb_UDTMode);
            this.groupBoxPhoneStatus.Controls.Add(this.tb_UDTIp);
            this.groupBoxPhoneStatus.Controls.Add(this.label31);
            this.groupBoxPhoneStatus.Controls.Add(this.tb_HWID);
            this.groupBoxPhoneStatus.Controls.Add(this.cb_Fusion);
            this.groupBoxPhoneStatus.Controls.Add(this.tbImei);
            this.groupBoxPhoneStatus.Controls.Add(this.labelPhoneStatus);
            this.groupBoxPhoneStatus.Controls.Add(this.bnCheckPhoneConnected);
            this.groupBoxPhoneStatus.Controls.Add(this.chkboxTargetDeviceType);
            this.groupBoxPhoneStatus.Location = new System.Drawing.Point(12, 12);
            this.groupBoxPhoneStatus.Name = "groupBoxPhoneStatus";
            this.groupBoxPhoneStatus.Size = new System.Drawing.Size(187, 175);
            this.groupBoxPhoneStatus.TabIndex = 8;
            this.groupBoxPhoneStatus.TabStop = false;
            this.groupBoxPhoneStatus.Text = "Connection Status";
            // 
            // label32
            // 
            this.label32.AutoSize = true;
            this.label32.Location = new System.Drawing.Point(73, 143);
            this.label32.Name = "label32";
            this.label32.Size = new System.Drawing.Size(20, 13);
            this.label32.TabIndex = 27;
            this.label32.Text = "IP:";
            // 
            // cb_UDTMode
            // 
            this.cb_UDTMode.AutoSize = true;
            this.cb_UDTMode.Location = new System.Drawing.Point(20, 142);
            this.cb_UDTMode.Name = "cb_UDTMode";
            this.cb_UDTMode.Size = new System.Drawing.Size(49, 17);
            this.cb_UDTMode.TabIndex = 26;
            this.cb_UDTMode.Text = "UDT";
            this.cb_UDTMode.UseVisualStyleBackColor = true;
            this.cb_UDTMode.CheckedChanged += new System.EventHandler(this.cb_UDTMode_CheckedChanged);
            // 
            // tb_UDTIp
            // 
            this.tb_UDTIp.Location = new System.Drawing.Point(93, 140);
            this.tb_UDTIp.Name = "tb_UDTIp";
            this.tb_UDTIp.Size = new System.Drawing.Size(85, 20);
            this.tb_UDTIp.TabIndex = 25;
            this.tb_UDTIp.TextChanged += new System.EventHandler(this.tb_UDTIp_TextChanged);
            // 
            // label31
            // 
            this.label31.AutoSize = true;
            this.label31.Location = new System.Drawing.Point(122, 100);
            this.label31.Name = "label31";
            this.label31.Size = new System.Drawing.Size(37, 13);
            this.label31.TabIndex = 24;
            this.label31.Text = "HWID";
            // 
            // tb_HWID
            // 
            this.tb_HWID.Location = new System.Drawing.Point(110, 115);
            this.tb_HWID.Name = "tb_HWID";
            this.tb_HWID.Size = new System.Drawing.Size(66, 20);
            this.tb_HWID.TabIndex = 23;
            this.tb_HWID.Text = "2640,1969";
            // 
            // cb_Fusion
            // 
            this.cb_Fusion.AutoSize = true;
            this.cb_Fusion.Location = new System.Drawing.Point(20, 117);
            this.cb_Fusion.Name = "cb_Fusion";
            this.cb_Fusion.Size = new System.Drawing.Size(94, 17);
            this.cb_Fusion.TabIndex = 22;
            this.cb_Fusion.Text = "Fusion Device";
            this.cb_Fusion.UseVisualStyleBackColor = true;
            this.cb_Fusion.CheckedChanged += new System.EventHandler(this.cb_Fusion_CheckedChanged);
            // 
            // tbImei
            // 
            this.tbImei.BackColor = System.Drawing.SystemColors.ControlLight;
            this.tbImei.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.tbImei.Location = new System.Drawing.Point(20, 68);
            this.tbImei.Name = "tbImei";
            this.tbImei.ReadOnly = true;
            this.tbImei.Size = new System.Drawing.Size(158, 13);
            this.tbImei.TabIndex = 11;
            // 
            // labelPhoneStatus
            // 
            this.labelPhoneStatus.BackColor = System.Drawing.SystemColors.ControlLight;
            this.labelPhoneStatus.Location = new System.Drawing.Point(20, 41);
            this.labelPhoneStatus.Name = "labelPhoneStatus";
            this.labelPhoneStatus.Size = new System.Drawing.Size(158, 26);
            this.labelPhoneStatus.TabIndex = 8;
            this.labelPhoneStatus.Text = "    ";
            // 
            // cbOnlineModeOnExit
            // 
            this.cbOnlineModeOnExit.AutoSize = true;
            this.cbOnlineModeOnExit.Location = new System.Drawing.Point(957, 166);
            this.cbOnlineModeOnExit.Name = "cbOnlineModeOnExit";
            this.cbOnlineModeOnExit.Size = new System.Drawing.Size(80, 56);
            this.cbOnlineModeOnExit.TabIndex = 10;
            this.cbOnlineModeOnExit.Text = "Set device \r\nto online \r\nmode on\r\ntool exit";
            this.cbOnlineModeOnExit.UseVisualStyleBackColor = true;
            // 
            // gbDataLogOption
            // 
            this.gbDataLogOption.Controls.Add(this.tbLogFilePrefix);
            this.gbDataLogOption.Controls.Add(this.label30);
            this.gbDataLogOption.Controls.Add(this.bnBrowseLogFolder);
            this.gbDataLogOption.Controls.Add(this.bnOpenLogFolder);
            this.gbDataLogOption.Controls.Add(this.tbLogFileFolder);
            this.gbDataLogOption.Controls.Add(this.lbLogFileFolder);
            this.gbDataLogOption.Location = new System.Drawing.Point(12, 193);
            this.gbDataLogOption.Name = "gbDataLogOption";
            this.gbDataLogOption.Size = new System.Drawing.Size(187, 102);
            this.gbDataLogOption.TabIndex = 9;
            this.gbDataLogOption.TabStop = false;
            this.gbDataLogOption.Text = "Data Log Option";
            // 
            // tbLogFilePrefix
            // 
            this.tbLogFilePrefix.Location = new System.Drawing.Point(70, 43);
            this.tbLogFilePrefix.Name = "tbLogFilePrefix";
            this.tbLogFilePrefix.Size = new System.Drawing.Size(91, 20);
            this.tbLogFilePrefix.TabIndex = 6;
            this.tbLogFilePrefix.TextChanged += new System.EventHandler(this.tbLogFilePrefix_TextChanged);
            // 
            // label30
            // 
            this.label30.AutoSize = true;
            this.label30.Location = new System.Drawing.Point(4, 51);
            this.label30.Name = "label30";
            this.label30.Size = new System.Drawing.Size(67, 13);
            this.label30.TabIndex = 5;
            this.label30.Text = "LogFilePrefix";
            // 
            // bnBrowseLogFolder
            // 
            this.bnBrowseLogFolder.Location = new System.Drawing.Point(164, 23);
            this.bnBrowseLogFolder.Name = "bnBrowseLogFolder";
            this.bnBrowseLogFolder.Size = new System.Drawing.Size(17, 20);
            this.bnBrowseLogFolder.TabIndex = 3;
            this.bnBrowseLogFolder.UseVisualStyleBackColor = true;
            this.bnBrowseLogFolder.Click += new System.EventHandler(this.bnBrowseLogFolder_Click);
            // 
            // bnOpenLogFolder
            // 
            this.bnOpenLogFolder.FlatAppearance.BorderColor = System.Drawing.Color.Silver;
            this.bnOpenLogFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bnOpenLogFolder.Location = new System.Drawing.Point(40, 70);
            this.bnOpenLogFolder.Name = "bnOpenLogFolder";
            this.bnOpenLogFolder.Size = new System.Drawing.Size(118, 25);
            this.bnOpenLogFolder.TabIndex = 2;
            this.bnOpenLogFolder.Text = "Open Log Folder";
            this.bnOpenLogFolder.UseVisualStyleBackColor = true;
            this.bnOpenLogFolder.Click += new System.EventHandler(this.bnOpenLogFolder_Click);
            // 
            // tbLogFileFolder
            // 
            this.tbLogFileFolder.Location = new System.Drawing.Point(70, 23);
            this.tbLogFileFolder.Name = "tbLogFileFolder";
            this.tbLogFileFolder.Size = new System.Drawing.Size(91, 20);
            this.tbLogFileFolder.TabIndex = 1;
            // 
            // lbLogFileFolder
            // 
            this.lbLogFileFolder.AutoSize = true;
            this.lbLogFileFolder.Location = new System.Drawing.Point(4, 26);
            this.lbLogFileFolder.Name = "lbLogFileFolder";
            this.lbLogFileFolder.Size = new System.Drawing.Size(57, 13);
            this.lbLogFileFolder.TabIndex = 0;
            this.lbLogFileFolder.Text = "Log Folder";
            // 
            // gbChartOptions
            // 
            this.gbChartOptions.Controls.Add(this.cbTransientCheck);
            this.gbChartOptions.Controls.Add(this.bnSaveChart);
            this.gbChartOptions.Controls.Add(this.label15);
            this.gbChartOptions.Controls.Add(this.label14);
            this.gbChartOptions.Controls.Add(this.tbYmin);
            this.gbChartOptions.Controls.Add(this.tbYmax);
            this.gbChartOptions.Location = new System.Drawing.Point(12, 301);
            this.gbChartOptions.Name = "gbChartOptions";
            this.gbChartOptions.Size = new System.Drawing.Size(187, 101);
            this.gbChartOptions.TabIndex = 10;
            this.gbChartOptions.TabStop = false;
            this.gbChartOptions.Text = "Chart Options";
            // 
            // cbTransientCheck
            // 
            this.cbTransientCheck.AutoSize = true;
            this.cbTransientCheck.Location = new System.Drawing.Point(20, 21);
            this.cbTransientCheck.Name = "cbTransientCheck";
            this.cbTransientCheck.Size = new System.Drawing.Size(145, 17);
            this.cbTransientCheck.TabIndex = 24;
            this.cbTransientCheck.Text = "Mark Transients on Chart";
            this.cbTransientCheck.UseVisualStyleBackColor = true;
            this.cbTransientCheck.CheckedChanged += new System.EventHandler(this.cbTransientCheck_CheckedChanged);
            // 
            // bnSaveChart
            // 
            this.bnSaveChart.FlatAppearance.BorderColor = System.Drawing.Color.Silver;
            this.bnSaveChart.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bnSaveChart.Location = new System.Drawing.Point(95, 63);
            this.bnSaveChart.Name = "bnSaveChart";
            this.bnSaveChart.Size = new System.Drawing.Size(75, 23);
            this.bnSaveChart.TabIndex = 23;
            this.bnSaveChart.Text = "Save Chart";
            this.bnSaveChart.UseVisualStyleBackColor = true;
            this.bnSaveChart.Click += new System.EventHandler(this.bnSaveChart_Click);
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(14, 50);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(37, 13);
            this.label15.TabIndex = 1;
            this.label15.Text = "Y Max";
            // 
            // label14
            // 
            this.label14.AutoSize = true;
            this.label14.Location = new System.Drawing.Point(14, 72);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(34, 13);
            this.label14.TabIndex = 0;
            this.label14.Text = "Y Min";
            // 
            // tbYmin
            // 
            this.tbYmin.Location = new System.Drawing.Point(51, 68);
            this.tbYmin.Name = "tbYmin";
            this.tbYmin.Size = new System.Drawing.Size(30, 20);
            this.tbYmin.TabIndex = 18;
            this.tbYmin.Text = "-120";
            this.tbYmin.TextChanged += new System.EventHandler(this.tbYmin_TextChanged);
            // 
            // tbYmax
            // 
            this.tbYmax.Location = new System.Drawing.Point(51, 46);
            this.tbYmax.Name = "tbYmax";
            this.tbYmax.Size = new System.Drawing.Size(30, 20);
            this.tbYmax.TabIndex = 17;
            this.tbYmax.Text = "-60";
            this.tbYmax.TextChanged += new System.EventHandler(this.tbYmax_TextChanged);
            // 
            // gbLimitTesting
            // 
            this.gbLimitTesting.Controls.Add(this.tbLimitExcdRX3);
            this.gbLimitTesting.Controls.Add(this.tbDeltaLimitRX3);
            this.gbLimitTesting.Controls.Add(this.tbDeltaLimitRX2);
            this.gbLimitTesting.Controls.Add(this.tbLimitExcdRX2);
            this.gbLimitTesting.Controls.Add(this.tbLimitLineRX3);
            this.gbLimitTesting.Controls.Add(this.tbMaxFreqRX3);
            this.gbLimitTesting.Controls.Add(this.tbMaxFreqRX2);
            this.gbLimitTesting.Controls.Add(this.tbLimitLineRX2);
            this.gbLimitTesting.Controls.Add(this.tbMaxChanRX3);
            this.gbLimitTesting.Controls.Add(this.label22);
            this.gbLimitTesting.Controls.Add(this.tbMaxDeltaRX2);
            this.gbLimitTesting.Controls.Add(this.label28);
            this.gbLimitTesting.Controls.Add(this.tbMaxChanRX2);
            this.gbLimitTesting.Controls.Add(this.tbMaxDeltaRX3);
            this.gbLimitTesting.Controls.Add(this.label19);
            this.gbLimitTesting.Controls.Add(this.label18);
            this.gbLimitTesting.Controls.Add(this.label17);
            this.gbLimitTesting.Controls.Add(this.label16);
            this.gbLimitTesting.Controls.Add(this.tbLimitExcdRX1);
            this.gbLimitTesting.Controls.Add(this.tbDeltaLimitRX1);
            this.gbLimitTesting.Controls.Add(this.tbDeltaLimitRX0);
            this.gbLimitTesting.Controls.Add(this.tbLimitExcdRX0);
            this.gbLimitTesting.Controls.Add(this.bnBrowseDataFile);
            this.gbLimitTesting.Controls.Add(this.tbLimitLineRX1);
            this.gbLimitTesting.Controls.Add(this.tbMaxFreqRX1);
            this.gbLimitTesting.Controls.Add(this.labelDataFile2);
            this.gbLimitTesting.Controls.Add(this.labelDataFile1);
            this.gbLimitTesting.Controls.Add(this.tbMaxFreqRX0);
            this.gbLimitTesting.Controls.Add(this.tbLimitLineRX0);
            this.gbLimitTesting.Controls.Add(this.tbParentDataFile);
            this.gbLimitTesting.Controls.Add(this.tbMaxChanRX1);
            this.gbLimitTesting.Controls.Add(this.label11);
            this.gbLimitTesting.Controls.Add(this.tbMaxDeltaRX0);
            this.gbLimitTesting.Controls.Add(this.label10);
            this.gbLimitTesting.Controls.Add(this.tbMaxChanRX0);
            this.gbLimitTesting.Controls.Add(this.tbMaxDeltaRX1);
            this.gbLimitTesting.Controls.Add(this.radioButtonDeltaLimit);
            this.gbLimitTesting.Controls.Add(this.radioButtonLimitLine);
            this.gbLimitTesting.Controls.Add(this.radioButtonOff);
            this.gbLimitTesting.Location = new System.Drawing.Point(205, 277);
            this.gbLimitTesting.Name = "gbLimitTesting";
            this.gbLimitTesting.Size = new System.Drawing.Size(742, 129);
            this.gbLimitTesting.TabIndex = 11;
            this.gbLimitTesting.TabStop = false;
            this.gbLimitTesting.Text = "Limit Testing";
            // 
            // tbLimitExcdRX3
            // 
            this.tbLimitExcdRX3.Enabled = false;
            this.tbLimitExcdRX3.Location = new System.Drawing.Point(448, 101);
            this.tbLimitExcdRX3.Name = "tbLimitExcdRX3";
            this.tbLimitExcdRX3.Size = new System.Drawing.Size(42, 20);
            this.tbLimitExcdRX3.TabIndex = 43;
            // 
            // tbDeltaLimitRX3
            // 
            this.tbDeltaLimitRX3.Location = new System.Drawing.Point(213, 101);
            this.tbDeltaLimitRX3.Name = "tbDeltaLimitRX3";
            this.tbDeltaLimitRX3.Size = new System.Drawing.Size(34, 20);
            this.tbDeltaLimitRX3.TabIndex = 36;
            this.tbDeltaLimitRX3.Text = "2.0";
            // 
            // tbDeltaLimitRX2
            // 
            this.tbDeltaLimitRX2.Location = new System.Drawing.Point(213, 81);
            this.tbDeltaLimitRX2.Name = "tbDeltaLimitRX2";
            this.tbDeltaLimitRX2.Size = new System.Drawing.Size(34, 20);
            this.tbDeltaLimitRX2.TabIndex = 35;
            this.tbDeltaLimitRX2.Text = "2.0";
            // 
            // tbLimitExcdRX2
            // 
            this.tbLimitExcdRX2.Enabled = false;
            this.tbLimitExcdRX2.Location = new System.Drawing.Point(448, 81);
            this.tbLimitExcdRX2.Name = "tbLimitExcdRX2";
            this.tbLimitExcdRX2.Size = new System.Drawing.Size(42, 20);
            this.tbLimitExcdRX2.TabIndex = 42;
            // 
            // tbLimitLineRX3
            // 
            this.tbLimitLineRX3.Location = new System.Drawing.Point(123, 102);
            this.tbLimitLineRX3.Name = "tbLimitLineRX3";
            this.tbLimitLineRX3.Size = new System.Drawing.Size(34, 20);
            this.tbLimitLineRX3.TabIndex = 33;
            this.tbLimitLineRX3.Text = "-96";
            // 
            // tbMaxFreqRX3
            // 
            this.tbMaxFreqRX3.Enabled = false;
            this.tbMaxFreqRX3.Location = new System.Drawing.Point(375, 101);
            this.tbMaxFreqRX3.Name = "tbMaxFreqRX3";
            this.tbMaxFreqRX3.Size = new System.Drawing.Size(42, 20);
            this.tbMaxFreqRX3.TabIndex = 41;
            // 
            // tbMaxFreqRX2
            // 
            this.tbMaxFreqRX2.Enabled = false;
            this.tbMaxFreqRX2.Location = new System.Drawing.Point(374, 81);
            this.tbMaxFreqRX2.Name = "tbMaxFreqRX2";
            this.tbMaxFreqRX2.Size = new System.Drawing.Size(43, 20);
            this.tbMaxFreqRX2.TabIndex = 40;
            // 
            // tbLimitLineRX2
            // 
            this.tbLimitLineRX2.Location = new System.Drawing.Point(123, 83);
            this.tbLimitLineRX2.Name = "tbLimitLineRX2";
            this.tbLimitLineRX2.Size = new System.Drawing.Size(34, 20);
            this.tbLimitLineRX2.TabIndex = 32;
            this.tbLimitLineRX2.Text = "-96";
            // 
            // tbMaxChanRX3
            // 
            this.tbMaxChanRX3.Enabled = false;
            this.tbMaxChanRX3.Location = new System.Drawing.Point(325, 101);
            this.tbMaxChanRX3.Name = "tbMaxChanRX3";
            this.tbMaxChanRX3.Size = new System.Drawing.Size(43, 20);
            this.tbMaxChanRX3.TabIndex = 39;
            // 
            // label22
            // 
            this.label22.AutoSize = true;
            this.label22.Location = new System.Drawing.Point(12, 105);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(28, 13);
            this.label22.TabIndex = 31;
            this.label22.Text = "RX3";
            // 
            // tbMaxDeltaRX2
            // 
            this.tbMaxDeltaRX2.Enabled = false;
            this.tbMaxDeltaRX2.Location = new System.Drawing.Point(277, 81);
            this.tbMaxDeltaRX2.Name = "tbMaxDeltaRX2";
            this.tbMaxDeltaRX2.Size = new System.Drawing.Size(46, 20);
            this.tbMaxDeltaRX2.TabIndex = 34;
            // 
            // label28
            // 
            this.label28.AutoSize = true;
            this.label28.Location = new System.Drawing.Point(12, 86);
            this.label28.Name = "label28";
            this.label28.Size = new System.Drawing.Size(28, 13);
            this.label28.TabIndex = 30;
            this.label28.Text = "RX2";
            // 
            // tbMaxChanRX2
            // 
            this.tbMaxChanRX2.Enabled = false;
            this.tbMaxChanRX2.Location = new System.Drawing.Point(325, 81);
            this.tbMaxChanRX2.Name = "tbMaxChanRX2";
            this.tbMaxChanRX2.Size = new System.Drawing.Size(43, 20);
            this.tbMaxChanRX2.TabIndex = 38;
            // 
            // tbMaxDeltaRX3
            // 
            this.tbMaxDeltaRX3.Enabled = false;
            this.tbMaxDeltaRX3.Location = new System.Drawing.Point(277, 101);
            this.tbMaxDeltaRX3.Name = "tbMaxDeltaRX3";
            this.tbMaxDeltaRX3.Size = new System.Drawing.Size(46, 20);
            this.tbMaxDeltaRX3.TabIndex = 37;
            // 
            // label19
            // 
            this.label19.AutoSize = true;
            this.label19.Enabled = false;
            this.label19.Location = new System.Drawing.Point(434, 18);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(85, 13);
            this.label19.TabIndex = 29;
            this.label19.Text = "Limit Exceeded?";
            // 
            // label18
            // 
            this.label18.AutoSize = true;
            this.label18.Enabled = false;
            this.label18.Location = new System.Drawing.Point(370, 18);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(57, 13);
            this.label18.TabIndex = 28;
            this.label18.Text = "Frequency";
            // 
            // label17
            // 
            this.label17.AutoSize = true;
            this.label17.Enabled = false;
            this.label17.Location = new System.Drawing.Point(322, 18);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(46, 13);
            this.label17.TabIndex = 27;
            this.label17.Text = "Channel";
            // 
            // label16
            // 
            this.label16.AutoSize = true;
            this.label16.Enabled = false;
            this.label16.Location = new System.Drawing.Point(272, 18);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(52, 13);
            this.label16.TabIndex = 26;
            this.label16.Text = "MaxDelta";
            // 
            // tbLimitExcdRX1
            // 
            this.tbLimitExcdRX1.Enabled = false;
            this.tbLimitExcdRX1.Location = new System.Drawing.Point(448, 59);
            this.tbLimitExcdRX1.Name = "tbLimitExcdRX1";
            this.tbLimitExcdRX1.Size = new System.Drawing.Size(42, 20);
            this.tbLimitExcdRX1.TabIndex = 25;
            // 
            // tbDeltaLimitRX1
            // 
            this.tbDeltaLimitRX1.Location = new System.Drawing.Point(213, 59);
            this.tbDeltaLimitRX1.Name = "tbDeltaLimitRX1";
            this.tbDeltaLimitRX1.Size = new System.Drawing.Size(34, 20);
            this.tbDeltaLimitRX1.TabIndex = 18;
            this.tbDeltaLimitRX1.Text = "2.0";
            // 
            // tbDeltaLimitRX0
            // 
            this.tbDeltaLimitRX0.Location = new System.Drawing.Point(213, 39);
            this.tbDeltaLimitRX0.Name = "tbDeltaLimitRX0";
            this.tbDeltaLimitRX0.Size = new System.Drawing.Size(34, 20);
            this.tbDeltaLimitRX0.TabIndex = 17;
            this.tbDeltaLimitRX0.Text = "2.0";
            // 
            // tbLimitExcdRX0
            // 
            this.tbLimitExcdRX0.Enabled = false;
            this.tbLimitExcdRX0.Location = new System.Drawing.Point(448, 39);
            this.tbLimitExcdRX0.Name = "tbLimitExcdRX0";
            this.tbLimitExcdRX0.Size = new System.Drawing.Size(42, 20);
            this.tbLimitExcdRX0.TabIndex = 24;
            // 
            // bnBrowseDataFile
            // 
            this.bnBrowseDataFile.FlatAppearance.BorderColor = System.Drawing.Color.DimGray;
            this.bnBrowseDataFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bnBrowseDataFile.Location = new System.Drawing.Point(679, 47);
            this.bnBrowseDataFile.Name = "bnBrowseDataFile";
            this.bnBrowseDataFile.Size = new System.Drawing.Size(57, 22);
            this.bnBrowseDataFile.TabIndex = 15;
            this.bnBrowseDataFile.Text = "Browse";
            this.bnBrowseDataFile.UseVisualStyleBackColor = true;
            this.bnBrowseDataFile.Click += new System.EventHandler(this.bnBrowseDataFile_Click);
            // 
            // tbLimitLineRX1
            // 
            this.tbLimitLineRX1.Location = new System.Drawing.Point(123, 60);
            this.tbLimitLineRX1.Name = "tbLimitLineRX1";
            this.tbLimitLineRX1.Size = new System.Drawing.Size(34, 20);
            this.tbLimitLineRX1.TabIndex = 6;
            this.tbLimitLineRX1.Text = "-96";
            // 
            // tbMaxFreqRX1
            // 
            this.tbMaxFreqRX1.Enabled = false;
            this.tbMaxFreqRX1.Location = new System.Drawing.Point(375, 59);
            this.tbMaxFreqRX1.Name = "tbMaxFreqRX1";
            this.tbMaxFreqRX1.Size = new System.Drawing.Size(42, 20);
            this.tbMaxFreqRX1.TabIndex = 23;
            // 
            // labelDataFile2
            // 
            this.labelDataFile2.AutoSize = true;
            this.labelDataFile2.Location = new System.Drawing.Point(529, 33);
            this.labelDataFile2.Name = "labelDataFile2";
            this.labelDataFile2.Size = new System.Drawing.Size(184, 13);
            this.labelDataFile2.TabIndex = 14;
            this.labelDataFile2.Text = "(Provide full path if not in Data Folder)";
            // 
            // labelDataFile1
            // 
            this.labelDataFile1.AutoSize = true;
            this.labelDataFile1.Location = new System.Drawing.Point(568, 19);
            this.labelDataFile1.Name = "labelDataFile1";
            this.labelDataFile1.Size = new System.Drawing.Size(83, 13);
            this.labelDataFile1.TabIndex = 13;
            this.labelDataFile1.Text = "Parent Data File";
            // 
            // tbMaxFreqRX0
            // 
            this.tbMaxFreqRX0.Enabled = false;
            this.tbMaxFreqRX0.Location = new System.Drawing.Point(374, 39);
            this.tbMaxFreqRX0.Name = "tbMaxFreqRX0";
            this.tbMaxFreqRX0.Size = new System.Drawing.Size(43, 20);
            this.tbMaxFreqRX0.TabIndex = 22;
            // 
            // tbLimitLineRX0
            // 
            this.tbLimitLineRX0.Location = new System.Drawing.Point(123, 41);
            this.tbLimitLineRX0.Name = "tbLimitLineRX0";
            this.tbLimitLineRX0.Size = new System.Drawing.Size(34, 20);
            this.tbLimitLineRX0.TabIndex = 5;
            this.tbLimitLineRX0.Text = "-96";
            // 
            // tbParentDataFile
            // 
            this.tbParentDataFile.Location = new System.Drawing.Point(532, 49);
            this.tbParentDataFile.Name = "tbParentDataFile";
            this.tbParentDataFile.Size = new System.Drawing.Size(141, 20);
            this.tbParentDataFile.TabIndex = 12;
            // 
            // tbMaxChanRX1
            // 
            this.tbMaxChanRX1.Enabled = false;
            this.tbMaxChanRX1.Location = new System.Drawing.Point(325, 59);
            this.tbMaxChanRX1.Name = "tbMaxChanRX1";
            this.tbMaxChanRX1.Size = new System.Drawing.Size(43, 20);
            this.tbMaxChanRX1.TabIndex = 21;
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(12, 63);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(71, 13);
            this.label11.TabIndex = 4;
            this.label11.Text = "Diversity RX1";
            // 
            // tbMaxDeltaRX0
            // 
            this.tbMaxDeltaRX0.Enabled = false;
            this.tbMaxDeltaRX0.Location = new System.Drawing.Point(277, 39);
            this.tbMaxDeltaRX0.Name = "tbMaxDeltaRX0";
            this.tbMaxDeltaRX0.Size = new System.Drawing.Size(46, 20);
            this.tbMaxDeltaRX0.TabIndex = 16;
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(12, 44);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(65, 13);
            this.label10.TabIndex = 3;
            this.label10.Text = "Primary RX0";
            // 
            // tbMaxChanRX0
            // 
            this.tbMaxChanRX0.Enabled = false;
            this.tbMaxChanRX0.Location = new System.Drawing.Point(325, 39);
            this.tbMaxChanRX0.Name = "tbMaxChanRX0";
            this.tbMaxChanRX0.Size = new System.Drawing.Size(43, 20);
            this.tbMaxChanRX0.TabIndex = 20;
            // 
            // tbMaxDeltaRX1
            // 
            this.tbMaxDeltaRX1.Enabled = false;
            this.tbMaxDeltaRX1.Location = new System.Drawing.Point(277, 59);
            this.tbMaxDeltaRX1.Name = "tbMaxDeltaRX1";
            this.tbMaxDeltaRX1.Size = new System.Drawing.Size(46, 20);
            this.tbMaxDeltaRX1.TabIndex = 19;
            // 
            // radioButtonDeltaLimit
            // 
            this.radioButtonDeltaLimit.AutoSize = true;
            this.radioButtonDeltaLimit.Location = new System.Drawing.Point(196, 7);
            this.radioButtonDeltaLimit.Name = "radioButtonDeltaLimit";
            this.radioButtonDeltaLimit.Size = new System.Drawing.Size(77, 30);
            this.radioButtonDeltaLimit.TabIndex = 2;
            this.radioButtonDeltaLimit.TabStop = true;
            this.radioButtonDeltaLimit.Text = "Delta Limit \r\nwrt Parent";
            this.radioButtonDeltaLimit.UseVisualStyleBackColor = true;
            this.radioButtonDeltaLimit.CheckedChanged += new System.EventHandler(this.radioButtonDeltaLimit_CheckedChanged);
            // 
            // radioButtonLimitLine
            // 
            this.radioButtonLimitLine.AutoSize = true;
            this.radioButtonLimitLine.Location = new System.Drawing.Point(108, 14);
            this.radioButtonLimitLine.Name = "radioButtonLimitLine";
            this.radioButtonLimitLine.Size = new System.Drawing.Size(69, 17);
            this.radioButtonLimitLine.TabIndex = 1;
            this.radioButtonLimitLine.TabStop = true;
            this.radioButtonLimitLine.Text = "Limit Line";
            this.radioButtonLimitLine.UseVisualStyleBackColor = true;
            this.radioButtonLimitLine.CheckedChanged += new System.EventHandler(this.radioButtonLimitLine_CheckedChanged);
            // 
            // radioButtonOff
            // 
            this.radioButtonOff.AutoSize = true;
            this.radioButtonOff.Location = new System.Drawing.Point(23, 14);
            this.radioButtonOff.Name = "radioButtonOff";
            this.radioButtonOff.Size = new System.Drawing.Size(39, 17);
            this.radioButtonOff.TabIndex = 0;
            this.radioButtonOff.TabStop = true;
            this.radioButtonOff.Text = "Off";
            this.radioButtonOff.UseVisualStyleBackColor = true;
            // 
            // lbRunInfo
            // 
            this.lbRunInfo.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom));
            this.lbRunInfo.AutoSize = true;
            this.lbRunInfo.Location = new System.Drawing.Point(369, 874);
            this.lbRunInfo.Name = "lbRunInfo";
            this.lbRunInfo.Size = new System.Drawing.Size(10, 13);
            this.lbRunInfo.TabIndex = 16;
            this.lbRunInfo.Text = ".";
            // 
            // bnAbout
            // 
            this.bnAbout.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.bnAbout.FlatAppearance.BorderColor = System.Drawing.Color.Silver;
            this.bnAbout.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bnAbout.Location = new System.Drawing.Point(954, 58);
            this.bnAbout.Name = "bnAbout";
            this.bnAbout.Size = new System.Drawing.Size(71, 28);
            this.bnAbout.TabIndex = 17;
            this.bnAbout.Text = "About";
            this.bnAbout.UseVisualStyleBackColor = true;
            this.bnAbout.Click += new System.EventHandler(this.bnAbout_Click);
            // 
            // gbCalibrationScan
            // 
            this.gbCalibrationScan.Controls.Add(this.label24);
            this.gbCalibrationScan.Controls.Add(this.cbTEControlType);
            this.gbCalibrationScan.Controls.Add(this.groupBox1);
            this.gbCalibrationScan.Controls.Add(this.chkboxCalScan);
            this.gbCalibrationScan.Location = new System.Drawing.Point(205, 12);
            this.gbCalibrationScan.Name = "gbCalibrationScan";
            this.gbCalibrationScan.Size = new System.Drawing.Size(161, 201);
            this.gbCalibrationScan.TabIndex = 18;
            this.gbCalibrationScan.TabStop = false;
            // 
            // label24
            // 
            this.label24.AutoSize = true;
            this.label24.Location = new System.Drawing.Point(1, 40);
            this.label24.Name = "label24";
            this.label24.Size = new System.Drawing.Size(78, 13);
            this.label24.TabIndex = 27;
            this.label24.Text = "SigGen Control";
            // 
            // cbTEControlType
            // 
            this.cbTEControlType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbTEControlType.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cbTEControlType.FormattingEnabled = true;
            this.cbTEControlType.Items.AddRange(new object[] {
            "Default",
            "Automated",
            "Manual",
            "Prompted"});
            this.cbTEControlType.Location = new System.Drawing.Point(81, 36);
            this.cbTEControlType.Name = "cbTEControlType";
            this.cbTEControlType.Size = new System.Drawing.Size(74, 21);
            this.cbTEControlType.TabIndex = 26;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.tbCalOffset);
            this.groupBox1.Controls.Add(this.tbCalPower);
            this.groupBox1.Controls.Add(this.bnEditPathLoss);
            this.groupBox1.Controls.Add(this.bnSetSigGen);
            this.groupBox1.Controls.Add(this.label13);
            this.groupBox1.Controls.Add(this.lbCalPower);
            this.groupBox1.Location = new System.Drawing.Point(6, 55);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(149, 143);
            this.groupBox1.TabIndex = 7;
            this.groupBox1.TabStop = false;
            // 
            // tbCalOffset
            // 
            this.tbCalOffset.Location = new System.Drawing.Point(82, 49);
            this.tbCalOffset.Name = "tbCalOffset";
            this.tbCalOffset.Size = new System.Drawing.Size(51, 20);
            this.tbCalOffset.TabIndex = 27;
            this.tbCalOffset.Text = "200";
            // 
            // tbCalPower
            // 
            this.tbCalPower.Location = new System.Drawing.Point(82, 20);
            this.tbCalPower.Name = "tbCalPower";
            this.tbCalPower.Size = new System.Drawing.Size(51, 20);
            this.tbCalPower.TabIndex = 26;
            this.tbCalPower.Text = "-85";
            // 
            // bnEditPathLoss
            // 
            this.bnEditPathLoss.FlatAppearance.BorderColor = System.Drawing.Color.Silver;
            this.bnEditPathLoss.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bnEditPathLoss.Location = new System.Drawing.Point(28, 114);
            this.bnEditPathLoss.Name = "bnEditPathLoss";
            this.bnEditPathLoss.Size = new System.Drawing.Size(93, 23);
            this.bnEditPathLoss.TabIndex = 12;
            this.bnEditPathLoss.Text = "Set Path Loss";
            this.bnEditPathLoss.UseVisualStyleBackColor = true;
            this.bnEditPathLoss.Click += new System.EventHandler(this.bnEditPathLoss_Click);
            // 
            // bnSetSigGen
            // 
            this.bnSetSigGen.FlatAppearance.BorderColor = System.Drawing.Color.Silver;
            this.bnSetSigGen.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bnSetSigGen.Location = new System.Drawing.Point(28, 79);
            this.bnSetSigGen.Name = "bnSetSigGen";
            this.bnSetSigGen.Size = new System.Drawing.Size(93, 23);
            this.bnSetSigGen.TabIndex = 11;
            this.bnSetSigGen.Text = "Equip Config";
            this.bnSetSigGen.UseVisualStyleBackColor = true;
            this.bnSetSigGen.Click += new System.EventHandler(this.bnSetSigGen_Click);
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(9, 52);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(63, 13);
            this.label13.TabIndex = 10;
            this.label13.Text = "Offset (kHz)";
            // 
            // lbCalPower
            // 
            this.lbCalPower.AutoSize = true;
            this.lbCalPower.Location = new System.Drawing.Point(7, 16);
            this.lbCalPower.Name = "lbCalPower";
            this.lbCalPower.Size = new System.Drawing.Size(69, 26);
            this.lbCalPower.TabIndex = 8;
            this.lbCalPower.Text = "Power Level \r\n      (dBm)";
            // 
            // chkboxCalScan
            // 
            this.chkboxCalScan.AutoSize = true;
            this.chkboxCalScan.Location = new System.Drawing.Point(6, 16);
            this.chkboxCalScan.Name = "chkboxCalScan";
            this.chkboxCalScan.Size = new System.Drawing.Size(71, 17);
            this.chkboxCalScan.TabIndex = 0;
            this.chkboxCalScan.Text = "Cal Mode";
            this.chkboxCalScan.UseVisualStyleBackColor = true;
            // 
            // label20
            // 
            this.label20.AutoSize = true;
            this.label20.Location = new System.Drawing.Point(1, 41);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(70, 13);
            this.label20.TabIndex = 19;
            this.label20.Text = "Start Delay(s)";
            // 
            // label21
            // 
            this.label21.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label21.AutoSize = true;
            this.label21.Location = new System.Drawing.Point(49, 874);
            this.label21.Name = "label21";
            this.label21.Size = new System.Drawing.Size(64, 13);
            this.label21.TabIndex = 21;
            this.label21.Text = "Test Status:";
            // 
            // lbTestStatus
            // 
            this.lbTestStatus.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lbTestStatus.AutoSize = true;
            this.lbTestStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbTestStatus.Location = new System.Drawing.Point(108, 874);
            this.lbTestStatus.Name = "lbTestStatus";
            this.lbTestStatus.Size = new System.Drawing.Size(84, 13);
            this.lbTestStatus.TabIndex = 22;
            this.lbTestStatus.Text = "Test not running";
            // 
            // ncStartDelay
            // 
            this.ncStartDelay.Location = new System.Drawing.Point(15, 18);
            this.ncStartDelay.Maximum = new decimal(new int[] {
            5000,
            0,
            0,
            0});
            this.ncStartDelay.Name = "ncStartDelay";
            this.ncStartDelay.Size = new System.Drawing.Size(39, 20);
            this.ncStartDelay.TabIndex = 23;
            // 
            // gbMisc
            // 
            this.gbMisc.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.gbMisc.Controls.Add(this.ncStartDelay);
            this.gbMisc.Controls.Add(this.label20);
            this.gbMisc.Location = new System.Drawing.Point(953, 92);
            this.gbMisc.Name = "gbMisc";
            this.gbMisc.Size = new System.Drawing.Size(72, 57);
            this.gbMisc.TabIndex = 23;
            this.gbMisc.TabStop = false;
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1037, 889);
            this.Controls.Add(this.gbMisc);
            this.Controls.Add(this.lbTestStatus);
            this.Controls.Add(this.label21);
            this.Controls.Add(this.gbCalibrationScan);
            this.Controls.Add(this.cbOnlineModeOnExit);
            this.Controls.Add(this.bnAbout);
            this.Controls.Add(this.lbRunInfo);
            this.Controls.Add(this.gbLimitTesting);
            this.Controls.Add(this.gbChartOptions);
            this.Controls.Add(this.gbDataLogOption);
            this.Controls.Add(this.groupBoxPhoneStatus);
            this.Controls.Add(this.groupBoxUUTConfig);
            this.Controls.Add(this.chart1);
            this.Controls.Add(this.bnRunStop);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "MainForm";
            this.Text = "QDART Noise Profiling Tool (Proprietary to Talvavan Technologies)";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
            this.Load += new System.EventHandler(this.MainForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.chart1)).EndInit();
            this.groupBoxUUTConfig.ResumeLayout(false);
            this.groupBoxUUTConfig.PerformLayout();
            this.gbWLANCtrls.ResumeLayout(false);
            this.gbWLANCtrls.PerformLayout();
            this.gbWWAN_ChainCtrl.ResumeLayout(false);
            this.gbWWAN_ChainCtrl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numeric_BmId)).EndInit();
            this.gbReceiver.ResumeLayout(false);
            this.gbReceiver.PerformLayout();
            this.GroupBoxTransmitter.ResumeLayout(false);
            this.GroupBoxTransmitter.PerformLayout();
            this.groupBoxRB.ResumeLayout(false);
            this.groupBoxRB.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ncSingleChannel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStop1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ncStart1)).EndInit();
            this.groupBoxPhoneStatus.ResumeLayout(false);
            this.groupBoxPhoneStatus.PerformLayout();
            this.gbDataLogOption.ResumeLayout(false);
            this.gbDataLogOption.PerformLayout();
            this.gbChartOptions.ResumeLayout(false);
            this.gbChartOptions.PerformLayout();
            this.gbLimitTesting.ResumeLayout(false);
            this.gbLimitTesting.PerformLayout();
            this.gbCalibrationScan.ResumeLayout(false);
            this.gbCalibrationScan.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ncStartDelay)).EndInit();
            this.gbMisc.ResumeLayout(false);
            this.gbMisc.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button bnRunStop;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.DataVisualization.Charting.Chart chart1;
        private System.Windows.Forms.GroupBox groupBoxUUTConfig;
        private System.Windows.Forms.CheckBox chkbxFTMDaemon;
        private System.Windows.Forms.GroupBox gbWLANCtrls;
        private System.Windows.Forms.Button bnWLANmore;
        private System.Windows.Forms.Label label29;
        private System.Windows.Forms.Label label26;
        private System.Windows.Forms.Label label27;
        private System.Windows.Forms.CheckBox chkBxWLANCh0;
        private System.Windows.Forms.ComboBox cbMeasMode;
        private System.Windows.Forms.CheckBox chkBxWLANCh1;
        private System.Windows.Forms.Label lbPhyId;
        private System.Windows.Forms.ComboBox cbWLANPhyId;
        private System.Windows.Forms.GroupBox gbWWAN_ChainCtrl;
        private System.Windows.Forms.Label label_BmId;
        private System.Windows.Forms.NumericUpDown numeric_BmId;
        private System.Windows.Forms.CheckBox cb_LTEC2C3;
        private System.Windows.Forms.Label lbAntennaSw;
        private System.Windows.Forms.ComboBox cbAntennaSwitch;
        private System.Windows.Forms.Label lbChainSub;
        private System.Windows.Forms.ComboBox cbChain;
        private System.Windows.Forms.CheckBox cbDiversity;
        private System.Windows.Forms.Label label25;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.ComboBox cbTxBW;
        private System.Windows.Forms.ComboBox cbModemType;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.ComboBox cbChipID;
        private System.Windows.Forms.GroupBox gbReceiver;
        private System.Windows.Forms.ComboBox cbRSSIType;
        private System.Windows.Forms.Label lbSamples;
        private System.Windows.Forms.TextBox tbNoOfAverages;
        private System.Windows.Forms.GroupBox GroupBoxTransmitter;
        private System.Windows.Forms.GroupBox groupBoxRB;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox tbNumRB;
        private System.Windows.Forms.TextBox tbStartRB;
        private System.Windows.Forms.CheckBox chkboxMaxPower;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.TextBox tbPower;
        private System.Windows.Forms.CheckBox chkBoxEnableTx;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.ComboBox cbBW;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.NumericUpDown ncSingleChannel;
        private System.Windows.Forms.CheckBox chkBoxSingleChMode;
        private System.Windows.Forms.CheckBox chkboxChList5;
        private System.Windows.Forms.TextBox tbStep5;
        private System.Windows.Forms.NumericUpDown ncStop5;
        private System.Windows.Forms.NumericUpDown ncStart5;
        private System.Windows.Forms.CheckBox chkboxChList4;
        private System.Windows.Forms.CheckBox chkboxChList3;
        private System.Windows.Forms.CheckBox chkboxChList2;
        private System.Windows.Forms.CheckBox chkboxChList1;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox tbStep4;
        private System.Windows.Forms.TextBox tbStep3;
        private System.Windows.Forms.TextBox tbStep2;
        private System.Windows.Forms.TextBox tbStep1;
        private System.Windows.Forms.NumericUpDown ncStop4;
        private System.Windows.Forms.NumericUpDown ncStart4;
        private System.Windows.Forms.NumericUpDown ncStop3;
        private System.Windows.Forms.NumericUpDown ncStart3;
        private System.Windows.Forms.NumericUpDown ncStop2;
        private System.Windows.Forms.NumericUpDown ncStart2;
        private System.Windows.Forms.NumericUpDown ncStop1;
        private System.Windows.Forms.NumericUpDown ncStart1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbBand;
        private System.Windows.Forms.ComboBox cbMode;
        private System.Windows.Forms.CheckBox chkboxTargetDeviceType;
        private System.Windows.Forms.Button bnCheckPhoneConnected;
        private System.Windows.Forms.GroupBox groupBoxPhoneStatus;
        private System.Windows.Forms.Label label32;
        private System.Windows.Forms.CheckBox cb_UDTMode;
        private System.Windows.Forms.TextBox tb_UDTIp;
        private System.Windows.Forms.Label label31;
        private System.Windows.Forms.TextBox tb_HWID;
        private System.Windows.Forms.CheckBox cb_Fusion;
        private System.Windows.Forms.TextBox tbImei;
        private System.Windows.Forms.Label labelPhoneStatus;
        private System.Windows.Forms.CheckBox cbOnlineModeOnExit;
        private System.Windows.Forms.GroupBox gbDataLogOption;
        private System.Windows.Forms.TextBox tbLogFilePrefix;
        private System.Windows.Forms.Label label30;
        private System.Windows.Forms.Button bnBrowseLogFolder;
        private System.Windows.Forms.Button bnOpenLogFolder;
        private System.Windows.Forms.TextBox tbLogFileFolder;
        private System.Windows.Forms.Label lbLogFileFolder;
        private System.Windows.Forms.GroupBox gbChartOptions;
        private System.Windows.Forms.CheckBox cbTransientCheck;
        private System.Windows.Forms.Button bnSaveChart;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.TextBox tbYmin;
        private System.Windows.Forms.TextBox tbYmax;
        private System.Windows.Forms.GroupBox gbLimitTesting;
        private System.Windows.Forms.TextBox tbLimitExcdRX3;
        private System.Windows.Forms.TextBox tbDeltaLimitRX3;
        private System.Windows.Forms.TextBox tbDeltaLimitRX2;
        private System.Windows.Forms.TextBox tbLimitExcdRX2;
        private System.Windows.Forms.TextBox tbLimitLineRX3;
        private System.Windows.Forms.TextBox tbMaxFreqRX3;
        private System.Windows.Forms.TextBox tbMaxFreqRX2;
        private System.Windows.Forms.TextBox tbLimitLineRX2;
        private System.Windows.Forms.TextBox tbMaxChanRX3;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.TextBox tbMaxDeltaRX2;
        private System.Windows.Forms.Label label28;
        private System.Windows.Forms.TextBox tbMaxChanRX2;
        private System.Windows.Forms.TextBox tbMaxDeltaRX3;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.TextBox tbLimitExcdRX1;
        private System.Windows.Forms.TextBox tbDeltaLimitRX1;
        private System.Windows.Forms.TextBox tbDeltaLimitRX0;
        private System.Windows.Forms.TextBox tbLimitExcdRX0;
        private System.Windows.Forms.Button bnBrowseDataFile;
        private System.Windows.Forms.TextBox tbLimitLineRX1;
        private System.Windows.Forms.TextBox tbMaxFreqRX1;
        private System.Windows.Forms.Label labelDataFile2;
        private System.Windows.Forms.Label labelDataFile1;
        private System.Windows.Forms.TextBox tbMaxFreqRX0;
        private System.Windows.Forms.TextBox tbLimitLineRX0;
        private System.Windows.Forms.TextBox tbParentDataFile;
        private System.Windows.Forms.TextBox tbMaxChanRX1;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.TextBox tbMaxDeltaRX0;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.TextBox tbMaxChanRX0;
        private System.Windows.Forms.TextBox tbMaxDeltaRX1;
        private System.Windows.Forms.RadioButton radioButtonDeltaLimit;
        private System.Windows.Forms.RadioButton radioButtonLimitLine;
        private System.Windows.Forms.RadioButton radioButtonOff;
        private System.Windows.Forms.Label lbRunInfo;
        private System.Windows.Forms.Button bnAbout;
        private System.Windows.Forms.GroupBox gbCalibrationScan;
        private System.Windows.Forms.Label label24;
        private System.Windows.Forms.ComboBox cbTEControlType;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.TextBox tbCalOffset;
        private System.Windows.Forms.TextBox tbCalPower;
        private System.Windows.Forms.Button bnEditPathLoss;
        private System.Windows.Forms.Button bnSetSigGen;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label lbCalPower;
        private System.Windows.Forms.CheckBox chkboxCalScan;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.Label label21;
        private System.Windows.Forms.Label lbTestStatus;
        private System.Windows.Forms.NumericUpDown ncStartDelay;
        private System.Windows.Forms.GroupBox gbMisc;
    }
}
