// Part of the stand-in for the suite-log data engine (RALNOZA.CTDS.DM) and the QSPR converter:
// reads a suite log in this stand-in's own plain form:
//   <SuiteLog SerialNumber="SN0001">
//     <Test Name="MultiRadioNoiseProfiler">
//       <Run DataSet="MEASUREMENTS: Noise Profiler">
//         <Param Name="Vic_Chan_DLFreq" Value="1930" />
//       </Run>
//     </Test>
//   </SuiteLog>
// Values that read as numbers (invariant culture) are numeric; all others are text.
using System.Globalization;
using System.Xml.Linq;
using RALNOZA.CTDS.DM.DataStructures.InputDataStructure;

namespace RALNOZA.CTDS.DM.ApplicationsManager
{
    internal static class SuiteLogFile
    {
        /// <summary>
        /// Adds the log's unit and its tests' runs to data; runs of a test already present are
        /// appended after the earlier ones.
        /// </summary>
        internal static void Read(string path, InputData data)
        {
            XElement log = XDocument.Load(path).Root;
            data.UnitInfoDict.Add(data.UnitInfoDict.Count, new UnitInformation { SerialNumber = (string)log.Attribute("SerialNumber") });
            foreach (XElement test in log.Elements("Test"))
            {
                string name = (string)test.Attribute("Name");
                TestInformation info;
                if (!data.TestInfoDict.TryGetValue(name, out info))
                {
                    info = new TestInformation();
                    data.TestInfoDict.Add(name, info);
                }
                foreach (XElement run in test.Elements("Run"))
                {
                    TestRunInformation runInfo = new TestRunInformation { DataSetName = (string)run.Attribute("DataSet") ?? "" };
                    foreach (XElement param in run.Elements("Param"))
                    {
                        string value = (string)param.Attribute("Value") ?? "";
                        ParamInfo paramInfo = new ParamInfo();
                        if (!double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out paramInfo.Val))
                        {
                            paramInfo.StrVal = value;
                        }
                        runInfo.ParamsDict[(string)param.Attribute("Name")] = paramInfo;
                    }
                    info.TestRunsList.Add(runInfo);
                }
            }
        }
    }
}
