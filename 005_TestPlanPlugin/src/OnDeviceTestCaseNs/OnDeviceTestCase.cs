using System;
using System.Collections.Generic;
using System.Linq;


// top level namespace for all on device test cases classes
namespace OnDeviceTestCaseNs
{
    /// <summary>
    /// the parameter class used in the on device test cases data structure
    /// should be XML serializer friendly
    /// </summary>    
    public class Parameter
    {
        /// <summary>
        /// the default constructor
        /// </summary>
        public Parameter()
        {
        }

        /// <summary>
        /// the custom constructor
        /// </summary>
        /// <param name="name">the name of the parameter</param>
        /// <param name="value">the value of the parameter</param>
        /// <param name="valueList">the value list the parameter should select from, used on GUI, e.g. [0.1,0.2,0.3,0.4,0.5] as the value list for delay</param>
        public Parameter(String name, String value, List<string> valueList = null)
        {
            this.Name = name;
            this.Value = value;
            this.ValueList = valueList;
        }

        /// <summary>
        /// the parameter name
        /// </summary>
        public String Name { get; set; }

        /// <summary>
        /// the parameter value
        /// </summary>
        public String Value { get; set; }

        /// <summary>
        /// the parameter value list, used for GUI, e.g. [0.1,0.2,0.3,0.4,0.5] as the value list for delay
        /// </summary>
        public List<string> ValueList { get; set; }
    }//Parameter
}
