namespace TestPlanPluginWrapper
{
	partial class PluginWrapper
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
            this.panelPlugin = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // panelPlugin
            // 
            this.panelPlugin.AutoSize = true;
            this.panelPlugin.BackColor = System.Drawing.SystemColors.Control;
            this.panelPlugin.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelPlugin.Location = new System.Drawing.Point(0, 0);
            this.panelPlugin.Margin = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.panelPlugin.Name = "panelPlugin";
            this.panelPlugin.Size = new System.Drawing.Size(200, 500);
            this.panelPlugin.TabIndex = 0;
            this.panelPlugin.Move += new System.EventHandler(this.panelPlugin_Move);
            // 
            // PluginWrapper
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoScrollMinSize = new System.Drawing.Size(200, 500);
            this.AutoSize = true;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.panelPlugin);
            this.Margin = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.Name = "PluginWrapper";
            this.Size = new System.Drawing.Size(200, 500);
			this.Load += new System.EventHandler(PluginWrapper_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
		}

		#endregion
		internal System.Windows.Forms.Panel panelPlugin;
	}
}
