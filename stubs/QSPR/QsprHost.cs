// Stand-in for the QSPR host program's API (namespace QSPR) that 005's "Test plan" tab reads:
// the host's bin folder, its open project and run list, and its progress signals. The host
// itself is not rebuilt; this holds one plain project in the program's folder.
using System;
using System.Collections.Generic;

namespace QSPR
{
    public static class QsprData
    {
        static readonly QsprProject project = new QsprProject { Path = AppDomain.CurrentDomain.BaseDirectory };
        static readonly List<string> runList = new List<string>();

        /// <summary>
        /// The folder the host runs from, ending in a separator.
        /// </summary>
        public static string GetQsprBinFolder()
        {
            return AppDomain.CurrentDomain.BaseDirectory;
        }

        public static object GetProject()
        {
            return project;
        }

        public static List<string> GetRunList()
        {
            return runList;
        }

        /// <summary>
        /// The tree menu the host shows; the last id set.
        /// </summary>
        public static string ActiveTreeMenuId { get; private set; }

        public static void SetActiveTreeMenuId(string id)
        {
            ActiveTreeMenuId = id;
        }

        /// <summary>
        /// The host's table of maximum Tx power per technology and bandwidth; this host has none.
        /// </summary>
        public static IEnumerable<Qspr3GppNrRfBwSsb> GetMaxTxPower()
        {
            return new List<Qspr3GppNrRfBwSsb>();
        }
    }

    /// <summary>
    /// The settings of a QSPR project that the test plan tab reads and writes back.
    /// </summary>
    public class QsprProject
    {
        public string Path { get; set; }
        public string OutputFileNameTestPlan { get; set; }
        public string TestPlanName { get; set; }
        public string DeviceName { get; set; }
        public string TestPlanRFCardName { get; set; }
        public string HWId { get; set; }
        public int DeviceType { get; set; }
        public int DevicePowerType { get; set; }
        public int MeasAveragingType { get; set; }
        public int UlCa { get; set; }
        public int DlCa { get; set; }
        public int AggCount { get; set; }
        public int TECH { get; set; }
        public int VictimStartRBs { get; set; }
        public int VictimNumRBs { get; set; }
        public double Voltage { get; set; }
        public bool VicTxState { get; set; }
        public bool JammerScan { get; set; }
        public bool MultiSimIdle { get; set; }
    }

    /// <summary>
    /// A project opened in binding mode.
    /// </summary>
    public class BLQsprProject
    {
    }

    public enum QsprMessageCodes
    {
        Info
    }

    /// <summary>
    /// One row of the host's maximum Tx power table.
    /// </summary>
    public class Qspr3GppNrRfBwSsb
    {
        public string m_TechType;
        public string m_IsSSBonBW;
    }

    public static class NPTResources
    {
        public static void LoadAllResources()
        {
        }
    }

    /// <summary>
    /// The host's progress signals for a project; this host sends none.
    /// </summary>
    public class ProgressSignalHandler
    {
        public enum SignalType
        {
            Invalid
        }

        public delegate void ProgressSignalDelegate(SignalType status, string message, string path);

        public static event ProgressSignalDelegate ProgressSignalReceived;

        public ProgressSignalHandler(object project, object lockObject)
        {
        }
    }
}

namespace TestPlanTree
{
    /// <summary>
    /// The host's test plan tree menu: where its tree file, history and templates lie, and the
    /// plan data last handed to it.
    /// </summary>
    public class TestPlanTreeMenu
    {
        public TestPlanTreeMenu(object runList)
        {
        }

        public string Filename { get; set; }
        public string HistoryPath { get; set; }
        public string TemplatePath { get; set; }
        public string XTTConvercerExe { get; set; }
        public object Data { get; set; }
    }
}
