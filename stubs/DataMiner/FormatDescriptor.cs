// Stand-in for the suite-log data engine's format descriptor (RALNOZA.CTDS.DM): which test and
// which parameters make a chart, and the discriminators that split it into several charts.
using System.Collections.Generic;

namespace RALNOZA.CTDS.DM.DataStructures.FormatDescriptorStructure
{
    public class FormatDescriptor
    {
        public string XParamName;
        public string YParamName;
        public string ZParamName;
        public string TestName;
        /// <summary>
        /// Parameter names whose values split the runs into one chart per combination, in order.
        /// </summary>
        public List<string> Discriminators = new List<string>();
    }
}
