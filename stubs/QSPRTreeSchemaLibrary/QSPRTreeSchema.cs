// Stand-in for the QSPR tree reader (QC.QSPRTreeSchemaLibrary, QSPRTreeSchemaLibrary.dll). It
// loads a test tree in the plain XML form that the QC.QSPRAutomationInterface stand-in writes:
// <Folder> elements become FolderTest, <Test> elements HiveTest, and each test's nested
// <Parameter> blocks a flat parameter list in which every entry names its block as ParentName
// (block headers are entries too, with an empty value).
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace QC.QSPRTreeSchemaLibrary
{
    public class QSPRTreeSchema
    {
        public BaseTest theRootTest;

        public static QSPRTreeSchema LoadTree(string fileName)
        {
            return new QSPRTreeSchema { theRootTest = BaseTest.Read(XDocument.Load(fileName).Root.Element("Folder")) };
        }
    }

    public class TestProperties
    {
        public string TestName { get; set; }
        public string RealName { get; set; }
    }

    public class HiveTestProperties : TestProperties
    {
        public ParameterCollection Parameters { get; set; }
    }

    public class BaseTest
    {
        public string NodeType { get; set; }
        public TestProperties Properties { get; set; }
        public string RealName { get { return Properties.RealName; } }

        internal static BaseTest Read(XElement element)
        {
            string testName = (string)element.Attribute("TestName");
            string realName = (string)element.Attribute("RealName") ?? testName;
            if (element.Name == "Folder")
            {
                var folder = new FolderTest { NodeType = "Folder", Properties = new TestProperties { TestName = testName, RealName = realName } };
                foreach (XElement child in element.Elements().Where(e => e.Name == "Folder" || e.Name == "Test"))
                    folder.TestList.Add(Read(child));
                return folder;
            }
            var parameters = new ParameterCollection();
            AddParameters(parameters.ParameterCls, element, "");
            var properties = new HiveTestProperties { TestName = testName, RealName = realName, Parameters = parameters };
            return new HiveTest { NodeType = "Test", Properties = properties, HiveProperties = properties };
        }

        static void AddParameters(List<TestParameter> list, XElement parent, string parentName)
        {
            foreach (XElement p in parent.Elements("Parameter"))
            {
                string name = (string)p.Attribute("Name");
                list.Add(new TestParameter { Name = name, Value = (string)p.Attribute("Value") ?? "", ParentName = parentName });
                AddParameters(list, p, name);
            }
        }
    }

    public class FolderTest : BaseTest
    {
        public ArrayList TestList = new ArrayList();
    }

    public class HiveTest : BaseTest
    {
        public HiveTestProperties HiveProperties { get; set; }
    }

    public class ParameterCollection
    {
        public List<TestParameter> ParameterCls = new List<TestParameter>();
    }

    public class TestParameter
    {
        public string Name { get; set; }
        public string Value { get; set; }
        public string ParentName { get; set; }
    }
}
