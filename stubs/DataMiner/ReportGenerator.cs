// Stand-in for the suite-log data engine's report generator (RALNOZA.CTDS.DM): loads suite logs,
// keeps the format descriptor in force, and turns the loaded runs into Z-by-X tables of Y values,
// one per combination of the descriptor's discriminators.
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using RALNOZA.CTDS.DM.DataStructures.FormatDescriptorStructure;
using RALNOZA.CTDS.DM.DataStructures.InputDataStructure;
using RALNOZA.CTDS.DM.DataStructures.OutputDataStructure;

namespace RALNOZA.CTDS.DM.ApplicationsManager
{
    public class ReportGenerator
    {
        private FormatDescriptor descriptor;
        /// <summary>
        /// Key under which the loaded data and the generated output are handed back.
        /// </summary>
        private string descriptorKey = "";
        private InputData sourceData;

        public FormatDescriptor CreateDynamicFormatDescriptor(string xParamName, string yParamName, string testName, string chartTitle, string zParamName)
        {
            return CreateDynamicFormatDescriptor(xParamName, yParamName, testName, chartTitle, zParamName, new Dictionary<string, string>(), "MultiDimension");
        }

        /// <summary>
        /// Every key of discriminators splits the charts by that parameter's values.
        /// </summary>
        public FormatDescriptor CreateDynamicFormatDescriptor(string xParamName, string yParamName, string testName, string chartTitle, string zParamName,
            Dictionary<string, string> discriminators, string chartType)
        {
            return new FormatDescriptor
            {
                XParamName = xParamName,
                YParamName = yParamName,
                ZParamName = zParamName,
                TestName = testName,
                Discriminators = discriminators.Keys.ToList()
            };
        }

        public void LoadDescriptor(FormatDescriptor format)
        {
            ReloadFormatDescriptor(format, "");
        }

        /// <summary>
        /// Puts a new descriptor in force; the data already loaded stays.
        /// </summary>
        public void ReloadFormatDescriptor(FormatDescriptor format, string key)
        {
            descriptor = format;
            descriptorKey = key;
        }

        /// <summary>
        /// Reads every parameter of every run from the given suite logs, or from the .xml files
        /// of the given folders.
        /// </summary>
        public Dictionary<string, InputData> LoadSourceDataWithAllParameters(List<string> fileFolderNames)
        {
            sourceData = new InputData();
            foreach (string name in fileFolderNames)
            {
                string[] files = Directory.Exists(name) ? Directory.GetFiles(name, "*.xml") : new string[] { name };
                foreach (string file in files)
                {
                    SuiteLogFile.Read(file, sourceData);
                }
            }
            return new Dictionary<string, InputData>() { { descriptorKey, sourceData } };
        }

        /// <summary>
        /// Builds one chart per combination of discriminator values from the runs of the
        /// descriptor's test that hold X, Y and (when named) Z. A run without a discriminator is
        /// not split by it. Chart names read "MultiDimensionChart  0 : key=value : key=value". The
        /// flag (the plug-in passes false) changes nothing here.
        /// </summary>
        public Dictionary<string, DescriptorAppliedData> GenerateOutputData(bool reserved)
        {
            Dictionary<string, DescriptorAppliedData> output = new Dictionary<string, DescriptorAppliedData>();
            TestInformation test;
            if (sourceData == null || descriptor == null || !sourceData.TestInfoDict.TryGetValue(descriptor.TestName, out test))
            {
                return output;
            }
            bool hasZ = !string.IsNullOrEmpty(descriptor.ZParamName);
            OutputGroup group = new OutputGroup();
            Dictionary<string, DataTable> charts = new Dictionary<string, DataTable>();
            foreach (TestRunInformation run in test.TestRunsList)
            {
                ParamInfo x, y, z = null;
                if (!run.ParamsDict.TryGetValue(descriptor.XParamName, out x) || !run.ParamsDict.TryGetValue(descriptor.YParamName, out y)
                    || !string.IsNullOrEmpty(y.StrVal) || (hasZ && !run.ParamsDict.TryGetValue(descriptor.ZParamName, out z)))
                {
                    continue;
                }
                string name = "MultiDimensionChart  0";
                foreach (string discriminator in descriptor.Discriminators)
                {
                    ParamInfo value;
                    if (run.ParamsDict.TryGetValue(discriminator, out value))
                    {
                        name += " : " + discriminator + "=" + value.Text;
                        if (!group.ChartLevelDiscriminatorValues.ContainsKey(discriminator))
                        {
                            group.ChartLevelDiscriminatorValues.Add(discriminator, new List<string>());
                        }
                        if (!group.ChartLevelDiscriminatorValues[discriminator].Contains(value.Text))
                        {
                            group.ChartLevelDiscriminatorValues[discriminator].Add(value.Text);
                        }
                    }
                }
                DataTable table;
                if (!charts.TryGetValue(name, out table))
                {
                    table = new DataTable();
                    table.Columns.Add(" ", typeof(string));
                    if (!hasZ)
                    {
                        table.Namespace = "NoZAxisData";
                    }
                    charts.Add(name, table);
                    group.OutputDataList.Add(new MultiDimensionData { Name = name, DataTbl = table });
                }
                if (!table.Columns.Contains(x.Text))
                {
                    table.Columns.Add(x.Text, typeof(double));
                }
                string zLabel = hasZ ? z.Text : "2D";
                DataRow row = table.Rows.Cast<DataRow>().FirstOrDefault(r => (string)r[0] == zLabel);
                if (row == null)
                {
                    row = table.Rows.Add(zLabel);
                }
                // A later run at the same X and Z replaces the earlier value.
                row[x.Text] = y.Val;
            }
            OutputGroupSet set = new OutputGroupSet();
            set.OutputGroupList.Add(group);
            DescriptorAppliedData applied = new DescriptorAppliedData();
            applied.OutputGroupSetList.Add(set);
            output.Add(descriptorKey, applied);
            return output;
        }
    }
}
