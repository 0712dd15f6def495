// Stand-in for the QSPR automation interface (QC.QSPRAutomationInterface), which builds and
// saves test trees (.xtt). This replacement keeps a tree in memory and writes it as plain XML:
// <XTT SUITEDll="..."><Folder TestName=".."> holding <Folder>, <Test TestName RealName> and
// <ParamLoop> elements; a test's parameters are <Parameter Name Value> elements, nested under
// the block header they belong to. The SUITE library added with AddSUITEDll is read in the
// same plain form, <SUITE><Test TestName=".."><Parameter .../></Test></SUITE>: it tells which
// tests AddTest knows and the parameter blocks each test starts with.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace QC.QSPRAutomationInterface
{
    public class Application
    {
        public Application(bool visible) { }

        public XTTDocument NewXTT()
        {
            return new XTTDocument();
        }

        public void Exit() { }
    }

    public class XTTDocument
    {
        readonly XElement document = new XElement("XTT");
        readonly TestNode root;
        readonly Dictionary<string, XElement> suiteTests = new Dictionary<string, XElement>();
        string path;

        public XTTDocument()
        {
            root = new TestNode(this, new XElement("Folder", new XAttribute("TestName", "")));
            document.Add(root.Element);
        }

        public TestNode GetTestNode(string nodePath)
        {
            TestNode node = root;
            foreach (string name in nodePath.Split(new[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                XElement child = node.Element.Elements().FirstOrDefault(e => (string)e.Attribute("TestName") == name);
                if (child == null)
                    return null;
                node = new TestNode(this, child);
            }
            return node;
        }

        public void DeleteTest(string name)
        {
            root.Element.Elements().Where(e => (string)e.Attribute("TestName") == name).Remove();
        }

        /// <summary>
        /// Attaches the SUITE library; its tests become known to AddTest. A library that is
        /// missing or not in the plain form adds no tests.
        /// </summary>
        public void AddSUITEDll(string dllPath)
        {
            document.SetAttributeValue("SUITEDll", dllPath);
            try
            {
                foreach (XElement test in XDocument.Load(dllPath).Root.Elements("Test"))
                    suiteTests[(string)test.Attribute("TestName")] = test;
            }
            catch (Exception) { }
        }

        public void SaveAsQSPRFormat(string fullPath)
        {
            path = fullPath;
            Save();
        }

        public void Save()
        {
            new XDocument(document).Save(path);
        }

        internal XElement FindSuiteTest(string testName)
        {
            XElement test;
            return suiteTests.TryGetValue(testName, out test) ? test : null;
        }
    }

    public class TestNode
    {
        readonly XTTDocument owner;
        internal readonly XElement Element;

        /// <summary>
        /// A node that belongs to no tree; what is set on it is kept nowhere.
        /// </summary>
        public TestNode() : this(null, new XElement("Test")) { }

        internal TestNode(XTTDocument owner, XElement element)
        {
            this.owner = owner;
            Element = element;
        }

        public void SetTestProperty(string name, bool value)
        {
            Element.SetAttributeValue(name, value);
        }

        public void SetTestProperty(string name, string value)
        {
            Element.SetAttributeValue(name, value ?? "");
        }

        public object GetTestPropertyValue(string name, int index)
        {
            return (string)Element.Attribute(name);
        }

        public TestNode CreateFolder(string name)
        {
            var folder = new XElement("Folder", new XAttribute("TestName", name));
            Element.Add(folder);
            return new TestNode(owner, folder);
        }

        /// <summary>
        /// Adds a test of the attached SUITE library under the given id; null when the library
        /// has no test of that name.
        /// </summary>
        public TestNode AddTest(string testName, string testId)
        {
            XElement definition = owner == null ? null : owner.FindSuiteTest(testName);
            if (definition == null)
                return null;
            var test = new XElement("Test", new XAttribute("TestName", testName), new XAttribute("RealName", testId),
                                    definition.Elements("Parameter").Select(p => new XElement(p)));
            Element.Add(test);
            return new TestNode(owner, test);
        }

        /// <summary>
        /// Sets the value of the named parameter wherever it sits in the test's blocks; a name
        /// the test doesn't declare is added at its top level.
        /// </summary>
        public void SetTestParameter(string name, string value)
        {
            XElement parameter = Element.Descendants("Parameter").FirstOrDefault(p => (string)p.Attribute("Name") == name);
            if (parameter == null)
            {
                parameter = new XElement("Parameter", new XAttribute("Name", name));
                Element.Add(parameter);
            }
            parameter.SetAttributeValue("Value", value ?? "");
        }

        public void SetTestParameter(string name, int value)
        {
            SetTestParameter(name, value.ToString());
        }

        public void SetTestParameter(string name, long value)
        {
            SetTestParameter(name, value.ToString());
        }

        /// <summary>
        /// Makes this folder run its content once for each of the comma-separated values, set on
        /// the named parameter of the named test.
        /// </summary>
        public void SetParamLoop(string paramName, string values, string testName, string scriptId)
        {
            Element.Add(new XElement("ParamLoop", new XAttribute("Parameter", paramName), new XAttribute("Values", values ?? ""),
                                     new XAttribute("Test", testName), new XAttribute("ScriptID", scriptId)));
        }
    }
}
