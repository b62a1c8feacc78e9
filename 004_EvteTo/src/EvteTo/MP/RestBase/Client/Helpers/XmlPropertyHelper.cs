using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace EvteTo.MP.RestBase.Client.Helpers
{
    /// <summary>
    /// One data object the discovery or monitoring XML asks for, such as &lt;DataObject Type="HostSystem" /&gt;.
    /// </summary>
    public class XmlDataObject
    {
        public string Type { get; set; }
    }

    public static class XmlPropertyHelper
    {
        /// <summary>
        /// Every element of the XML that has a Type attribute, in document order. Malformed XML throws.
        /// </summary>
        public static IEnumerable<XmlDataObject> GetXmlDataObjectsFromXml(string xml)
        {
            return XDocument.Parse(xml).Descendants().Where(e => e.Attribute("Type") != null)
                .Select(e => new XmlDataObject { Type = e.Attribute("Type").Value }).ToList();
        }
    }
}
