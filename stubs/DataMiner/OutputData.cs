// Stand-in for the suite-log data engine's output structures (RALNOZA.CTDS.DM): the charts a
// format descriptor produces from the loaded runs.
using System.Collections.Generic;
using System.Data;

namespace RALNOZA.CTDS.DM.DataStructures.OutputDataStructure
{
    public class DescriptorAppliedData
    {
        public List<OutputGroupSet> OutputGroupSetList = new List<OutputGroupSet>();
    }

    public class OutputGroupSet
    {
        public List<OutputGroup> OutputGroupList = new List<OutputGroup>();
    }

    public class OutputGroup
    {
        public List<OutputData> OutputDataList = new List<OutputData>();
        /// <summary>
        /// Every value each discriminator takes among the group's charts, in the order met.
        /// </summary>
        public Dictionary<string, List<string>> ChartLevelDiscriminatorValues = new Dictionary<string, List<string>>();
    }

    public abstract class OutputData
    {
    }

    /// <summary>
    /// A Z-by-X table of Y values: column " " holds the Z labels, the other columns are named by
    /// the X values, and the cells hold Y. A table without a Z parameter has the one row and the
    /// Namespace "NoZAxisData".
    /// </summary>
    public class MultiDimensionData : OutputData
    {
        public string Name;
        public DataTable DataTbl;
    }
}
