using System.Xml.Linq;
using System.Xml.XPath;
using System;

namespace XTTConverter
{
    using System.IO.Packaging;
    using System.Net.Mail;
    using System.Windows;
    using System.Windows.Forms;
    using System.Windows.Threading;

    /// <summary>
    /// XTT converter interface
    /// </summary>
    public interface XttConverter
    {
        /// <summary>
        /// Convert xtt to xml file
        /// </summary>
        /// <param name="xttfile">xtt file path</param>
        /// <returns>XDocument xml</returns>
        XDocument ConvertXttToXML(string xttfile);
    }
}
