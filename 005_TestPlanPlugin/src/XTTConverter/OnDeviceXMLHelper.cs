/*
 * Builds an XDocument whose root element wraps the XmlSerializer output of each given object, in
 * argument order.
 */
using System.Xml.Linq;

namespace XTTConverter
{
    /// <summary>
    /// business logic for serialize/deserialize on device test cases
    /// </summary>
    internal class OnDeviceXMLHelper
    {
        public static XDocument CreateXmlFromObjects(string rootElementName, params object[] inputs)
        {
            XDocument document = new XDocument();
            using (System.Xml.XmlWriter writer = document.CreateWriter())
            {
                writer.WriteStartElement(rootElementName);
                foreach (object currentInput in inputs)
                {
                    // A serializer is made per item from its runtime type, so mixed types can
                    // share one root; a null item throws.
                    var xs = new System.Xml.Serialization.XmlSerializer(currentInput.GetType());
                    xs.Serialize(writer, currentInput);
                }
                writer.WriteEndElement();
            }

            return document;
        }
    }
}
