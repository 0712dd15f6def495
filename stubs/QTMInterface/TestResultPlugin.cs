// Stand-in for the test-manager host's plug-in interface (QC.QTMInterface): the base class a
// test-result or test-tree plug-in derives from and the message and configuration types the
// host and the plug-in hand each other.
// The host itself is not part of this project; this only lets a plug-in be built and driven.
using System;
using System.Collections;
using System.Windows.Forms;

namespace QC.QTMInterface
{
    /// <summary>
    /// A test-result plug-in is a control the host shows; the host reads its caption, forwards
    /// its menu commands and test messages, and saves and restores its configuration.
    /// </summary>
    public abstract class TestResultPlugin : UserControl
    {
        public abstract string Caption { get; }

        public abstract bool MenuMessages(string MenuMessage);

        public abstract void OnMsg(ArrayList mList);

        public abstract ConfigInfo PlugInConfigInfo { get; set; }
    }

    /// <summary>
    /// A test-tree plug-in is a control the host shows; it sends its requests to the host through
    /// OnTTDPluginHandler, which passes them on to whoever subscribed to TTDPluginHandler.
    /// </summary>
    public abstract class TTDPlugIn : UserControl
    {
        public event EventHandler<TTDPluginEventArgs> TTDPluginHandler;

        public abstract string Caption { get; }

        public abstract bool Closing();

        protected void OnTTDPluginHandler(object sender, TTDPluginEventArgs e)
        {
            if (TTDPluginHandler != null)
                TTDPluginHandler(sender, e);
        }
    }

    /// <summary>
    /// One request to the host: Key names it, Message carries its argument.
    /// </summary>
    public class TTDPluginEventArgs : EventArgs
    {
        public CallbackCategory MessageCategory { get; set; }
        public object Message { get; set; }
        public string Key { get; set; }
    }

    public enum CallbackCategory
    {
        Fail
    }

    /// <summary>
    /// What a "Run Tree" request runs the tree for.
    /// </summary>
    public class RunTreeInfo
    {
        public string UUT_SN { get; set; }
    }

    /// <summary>
    /// A plug-in's saved configuration: parallel lists of names and values.
    /// </summary>
    public class ConfigInfo
    {
        public string PlugInName { get; set; }
        public ArrayList PlugInConfigNames { get; set; }
        public ArrayList PlugInConfigValues { get; set; }
    }

    /// <summary>
    /// One message the host sends while a test runs.
    /// </summary>
    public class MsgData
    {
        public TestMsgType msgType;
        public string ErrorCode;
        public string TestFullPath;
    }

    public enum TestMsgType
    {
        SUITE_START,
        SUITE_END,
        NODE_START_EXEC_DETAIL,
        NODE_SKIP_EXEC,
        NODE_SKIP_EXEC_DETIAL,
        RECORD_TEST_DETAIL,
        SCENE_CHANGE_DETAIL,
        QTM_CLOSING,
        FINALIZE_PLUGIN,
        CONTROL_PLUGIN
    }
}
