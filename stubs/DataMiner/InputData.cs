// Stand-in for the suite-log data engine's input structures (RALNOZA.CTDS.DM): what a suite log
// holds once read, unit by unit, test by test and run by run.
using System.Collections.Generic;

namespace RALNOZA.CTDS.DM.DataStructures.InputDataStructure
{
    public class InputData
    {
        /// <summary>
        /// One entry per suite log read, numbered from 0 in the order read.
        /// </summary>
        public Dictionary<int, UnitInformation> UnitInfoDict = new Dictionary<int, UnitInformation>();
        public Dictionary<string, TestInformation> TestInfoDict = new Dictionary<string, TestInformation>();
    }

    public class UnitInformation
    {
        public string SerialNumber;
    }

    public class TestInformation
    {
        public List<TestRunInformation> TestRunsList = new List<TestRunInformation>();
    }

    public class TestRunInformation
    {
        public string DataSetName;
        public Dictionary<string, ParamInfo> ParamsDict = new Dictionary<string, ParamInfo>();
    }

    /// <summary>
    /// A numeric value is held in Val with StrVal left null; any other value is held in StrVal.
    /// </summary>
    public class ParamInfo
    {
        public string StrVal;
        public double Val;

        internal string Text
        {
            get { return !string.IsNullOrEmpty(StrVal) ? StrVal : Val.ToString(); }
        }
    }
}
