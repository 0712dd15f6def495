/*
 * Hosts a WPF test plan control inside this plug-in's WinForms panel and passes the control's open
 * and run requests on to the host as plug-in events. On load, an ElementHost filling the panel is
 * created, the control is built, its two delegates are wired to OpenQSPRTree and RunQSPRTree, and
 * it becomes the host's child. Closing and panelPlugin_Move use fields set during Load.
 */
using System;
using System.Windows.Forms;

using QC.QTMInterface;
using TestPlanPlugin;
using System.Windows.Forms.Integration;

namespace TestPlanPluginWrapper
{
	public partial class PluginWrapper : TTDPlugIn
	{
        /// <summary>
        /// Both fields are null until PluginWrapper_Load assigns them.
        /// </summary>
        TestPlanPlugin.TestPlanPlugin Plugin = null;
        ElementHost Host = null;

		public PluginWrapper()
		{
			InitializeComponent();
		}

        private void PluginWrapper_Load(object sender, EventArgs e)
        {
            Host = new ElementHost();
            Host.Dock = System.Windows.Forms.DockStyle.Fill;
            panelPlugin.Controls.Add(Host);

            Plugin = new TestPlanPlugin.TestPlanPlugin();
            Plugin.OpenTreeDelegate += new TestPlanPlugin.OpenTreeDelegateType(OpenQSPRTree);
            Plugin.RunTreeDelegate += new TestPlanPlugin.RunTreeDelegateType(RunQSPRTree);
            Host.Child = Plugin;
        }

		public override string Caption
		{
            get { return "NPT Test Plan Plugin"; }
		}

        public override bool Closing()
        {
            // Whether the host may close is left to the plugin control's answer.
            return Plugin.Closing();
        }

        private void panelPlugin_Move(object sender, EventArgs e)
        {
            Host.Refresh();
        }

        public void OpenQSPRTree(string Tree)
        {
            TTDPluginEventArgs e = new TTDPluginEventArgs();
            e.MessageCategory = CallbackCategory.Fail;
            // The host gets the tree string as the message under the key "Open".
            e.Message = Tree;
            e.Key = "Open";
            OnTTDPluginHandler(this, e);
        }

        public void RunQSPRTree()
        {
            RunTreeInfo info = new RunTreeInfo();
            // The serial number is left empty, and the RunTreeInfo object itself is sent as the
            // event message.
            info.UUT_SN = "";
            TTDPluginEventArgs e = new TTDPluginEventArgs();
            e.Key = "Run Tree";
            e.Message = info;
            e.MessageCategory = CallbackCategory.Fail;

            OnTTDPluginHandler(this, e);
        }
	}
}
