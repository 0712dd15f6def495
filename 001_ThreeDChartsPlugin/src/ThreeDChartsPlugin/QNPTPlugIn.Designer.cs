namespace ThreeDChartsPlugin
{
    partial class QNPTPlugIn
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
	        this.IQCaptureTab = new System.Windows.Forms.TabControl();
	        this.tabPage1 = new System.Windows.Forms.TabPage();
	        this.chart3DPlugin = new RALNOZA.ThreeDChartsPlugin.Chart3DPlugin();
	        this.tabPage2 = new System.Windows.Forms.TabPage();
	        this.elementHost1 = new System.Windows.Forms.Integration.ElementHost();
	        this.iqCaptureControl = new IQCaptureControl.IQCaptureControl();
	        this.IQCaptureTab.SuspendLayout();
	        this.tabPage1.SuspendLayout();
	        this.tabPage2.SuspendLayout();
	        this.SuspendLayout();
	        // 
	        // IQCaptureTab
	        // 
	        this.IQCaptureTab.Controls.Add(this.tabPage1);
	        this.IQCaptureTab.Controls.Add(this.tabPage2);
	        this.IQCaptureTab.Dock = System.Windows.Forms.DockStyle.Fill;
	        this.IQCaptureTab.ItemSize = new System.Drawing.Size(42, 18);
	        this.IQCaptureTab.Location = new System.Drawing.Point(0, 0);
	        this.IQCaptureTab.Name = "IQCaptureTab";
	        this.IQCaptureTab.SelectedIndex = 0;
	        this.IQCaptureTab.Size = new System.Drawing.Size(1131, 636);
	        this.IQCaptureTab.TabIndex = 0;
	        // 
	        // tabPage1
	        // 
	        this.tabPage1.Controls.Add(this.chart3DPlugin);
	        this.tabPage1.Location = new System.Drawing.Point(4, 22);
	        this.tabPage1.Name = "tabPage1";
	        this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
	        this.tabPage1.Size = new System.Drawing.Size(1123, 610);
	        this.tabPage1.TabIndex = 0;
	        this.tabPage1.Text = "3D";
	        this.tabPage1.UseVisualStyleBackColor = true;
	        // 
	        // chart3DPlugin
	        // 
	        this.chart3DPlugin.Dock = System.Windows.Forms.DockStyle.Fill;
	        this.chart3DPlugin.Location = new System.Drawing.Point(3, 3);
	        this.chart3DPlugin.Name = "chart3DPlugin";
	        this.chart3DPlugin.Size = new System.Drawing.Size(1117, 604);
	        this.chart3DPlugin.TabIndex = 0;
	        // 
	        // tabPage2
	        // 
	        this.tabPage2.Controls.Add(this.elementHost1);
	        this.tabPage2.Location = new System.Drawing.Point(4, 22);
	        this.tabPage2.Name = "tabPage2";
	        this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
	        this.tabPage2.Size = new System.Drawing.Size(1123, 610);
	        this.tabPage2.TabIndex = 1;
	        this.tabPage2.Text = "IQCapture";
	        this.tabPage2.UseVisualStyleBackColor = true;
	        // 
	        // elementHost1
	        // 
	        this.elementHost1.Dock = System.Windows.Forms.DockStyle.Fill;
	        this.elementHost1.Location = new System.Drawing.Point(3, 3);
	        this.elementHost1.Name = "elementHost1";
	        this.elementHost1.Size = new System.Drawing.Size(1117, 604);
	        this.elementHost1.TabIndex = 0;
	        this.elementHost1.Text = "elementHost1";
	        this.elementHost1.Child = this.iqCaptureControl;
	        // 
	        // QNPTPlugIn
	        // 
	        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
	        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
	        this.Controls.Add(this.IQCaptureTab);
	        this.Name = "QNPTPlugIn";
	        this.Size = new System.Drawing.Size(1131, 636);
	        this.IQCaptureTab.ResumeLayout(false);
	        this.tabPage1.ResumeLayout(false);
	        this.tabPage2.ResumeLayout(false);
	        this.ResumeLayout(false);

        }

        #endregion

	    private System.Windows.Forms.TabControl IQCaptureTab;
	    private System.Windows.Forms.TabPage tabPage1;
	    private RALNOZA.ThreeDChartsPlugin.Chart3DPlugin chart3DPlugin;
	    private System.Windows.Forms.TabPage tabPage2;
	    private System.Windows.Forms.Integration.ElementHost elementHost1;
	    private IQCaptureControl.IQCaptureControl iqCaptureControl;
    }
}
