// Stands in for the Operations Manager SDK's health service data items: the base of a module's data
// item and the property bag (named collections of named values) that modules return, with its XML.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml;
using Microsoft.EnterpriseManagement.HealthService;

namespace Microsoft.EnterpriseManagement.HealthService
{
    /// <summary>A data item passed between the health service's modules; it reads as XML.</summary>
    public abstract class DataItemBase
    {
        public abstract XmlReader GetItemXml();
    }
}

namespace Microsoft.EnterpriseManagement.Mom.Modules.DataItems
{
    /// <summary>A property bag: collections by name (the default one is ""), each of values by name.</summary>
    public class PropertyBagDataItem : DataItemBase
    {
        public PropertyBagDataItem()
        {
        }

        /// <param name="source">the data item this one was made from, if any (not read)</param>
        /// <param name="collections">the collections of values</param>
        public PropertyBagDataItem(DataItemBase source, Dictionary<string, Dictionary<string, object>> collections)
        {
            Collections = collections ?? throw new ArgumentNullException(nameof(collections));
        }

        public Dictionary<string, Dictionary<string, object>> Collections { get; } = new Dictionary<string, Dictionary<string, object>>();

        public DateTime Time { get; } = DateTime.UtcNow;

        /// <summary>
        /// The bag as a DataItem element: the default collection's values as Property elements, the
        /// other collections as Collection elements of Property elements; VariantType is the value's
        /// variant type (8 text, 3 int, 20 long, 5 double, 11 bool, 7 date, 0 empty).
        /// </summary>
        public override XmlReader GetItemXml()
        {
            var text = new StringWriter(CultureInfo.InvariantCulture);
            using (XmlWriter xml = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                xml.WriteStartElement("DataItem");
                xml.WriteAttributeString("type", "System.PropertyBagData");
                xml.WriteAttributeString("time", Time.ToString("o", CultureInfo.InvariantCulture));
                foreach (KeyValuePair<string, Dictionary<string, object>> collection in Collections)
                {
                    if (collection.Key.Length > 0)
                    {
                        xml.WriteStartElement("Collection");
                        xml.WriteAttributeString("Name", collection.Key);
                    }
                    foreach (KeyValuePair<string, object> property in collection.Value)
                    {
                        xml.WriteStartElement("Property");
                        xml.WriteAttributeString("Name", property.Key);
                        xml.WriteAttributeString("VariantType", VariantType(property.Value).ToString(CultureInfo.InvariantCulture));
                        xml.WriteString(property.Value is DateTime date ? date.ToString("o", CultureInfo.InvariantCulture)
                            : Convert.ToString(property.Value, CultureInfo.InvariantCulture));
                        xml.WriteEndElement();
                    }
                    if (collection.Key.Length > 0)
                        xml.WriteEndElement();
                }
                xml.WriteEndElement();
            }
            return XmlReader.Create(new StringReader(text.ToString()));
        }

        private static int VariantType(object value)
        {
            switch (value)
            {
                case null: return 0;
                case int _: case short _: case byte _: return 3;
                case long _: return 20;
                case double _: case float _: case decimal _: return 5;
                case bool _: return 11;
                case DateTime _: return 7;
                default: return 8;
            }
        }
    }
}
