/*
 * Describes a test case as named groups of parameters plus common parameters, shaped for
 * XmlSerializer. The constructors set empty lists and strings rather than null. In ParameterGroup,
 * group and Index are written as XML attributes, while Name and parameters are written as child
 * elements.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace OnDeviceTestCaseNs
{
    public class TestCase
    {
        public TestCase()
        {
            ParameterGroups = new List<ParameterGroup>();
            CommonParameters = new List<Parameter>();
            Name = "";
        }

        public List<ParameterGroup> ParameterGroups { get; set; }

        public List<Parameter> CommonParameters { get; set; }

        public string Name { get; set; }
    }

    public class TestCaseFileName
    {
        /// <summary>
        /// XmlSerializer needs a parameterless constructor to create instances during
        /// deserialization.
        /// </summary>
        public TestCaseFileName()
        {
            FileName = "";
        }
        public TestCaseFileName(string fileName)
        {
            FileName = fileName;
        }

        public string FileName { get; set; }
    }

    public class ParameterGroup
    {
        public ParameterGroup()
        {
            parameters = new List<Parameter>();
            group = "";
            Index = 0;
            Name = "";
        }
        [XmlAttribute]
        public string group { get; set; }
        [XmlAttribute]
        public int Index { get; set; }
        public string Name { get; set; }
        public List<Parameter> parameters { get; set; }
    }



}
