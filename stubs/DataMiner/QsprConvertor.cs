// Stand-in for the QSPR suite-log converter (RALNOZA.CorpTest.Libraries.QsprSchemaLibrary):
// flattens the numeric values of chosen parameters of chosen tests into rows of ParameterName
// and NumValue, in log order.
using System;
using System.Collections.Generic;
using System.Data;
using RALNOZA.CTDS.DM.ApplicationsManager;
using RALNOZA.CTDS.DM.DataStructures.InputDataStructure;

namespace RALNOZA.CorpTest.Libraries.QsprSchemaLibrary
{
    public class QsprConvertor : IDisposable
    {
        /// <summary>
        /// When set, a test is named "test__dataset" after the data set of each run.
        /// </summary>
        public bool AppendDataSetCollectionName { get; set; }

        /// <summary>
        /// One row per numeric value of a listed parameter in a run of a listed test; text values
        /// are left out. NumValue is the number as text in the current culture. The flag (the
        /// plug-in passes false) changes nothing here.
        /// </summary>
        public DataTable GenerateQDMFormattedData(string suiteLogFile, bool reserved, List<string> testNames, List<string> paramNames)
        {
            InputData data = new InputData();
            SuiteLogFile.Read(suiteLogFile, data);
            DataTable table = new DataTable();
            table.Columns.Add("ParameterName", typeof(string));
            table.Columns.Add("NumValue", typeof(string));
            foreach (KeyValuePair<string, TestInformation> test in data.TestInfoDict)
            {
                foreach (TestRunInformation run in test.Value.TestRunsList)
                {
                    string testName = AppendDataSetCollectionName ? test.Key + "__" + run.DataSetName : test.Key;
                    if (!testNames.Contains(testName))
                    {
                        continue;
                    }
                    foreach (KeyValuePair<string, ParamInfo> param in run.ParamsDict)
                    {
                        if (paramNames.Contains(param.Key) && string.IsNullOrEmpty(param.Value.StrVal))
                        {
                            table.Rows.Add(param.Key, param.Value.Val.ToString());
                        }
                    }
                }
            }
            return table;
        }

        public void Dispose()
        {
        }
    }
}
