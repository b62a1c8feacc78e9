/*
 * Wraps plain dictionaries into property bag data items, each holding one property collection
 * under the empty-string key, and renders bags to XML text. The three
 * ToPropertyBagDataItemCollection overloads take one, two or three levels of nesting. The alarm
 * variant also drops entries at or before a bookmark. The two-level and alarm variants catch any
 * exception and return a single error bag instead of a partial list.
 */
using Microsoft.EnterpriseManagement.HealthService;
using Microsoft.EnterpriseManagement.Mom.Modules.DataItems;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;

namespace EvteTo.MP.RestBase.Shared.Helpers
{
    public static class ModuleHelpers
    {
        public static IEnumerable<PropertyBagDataItem> ToPropertyBagDataItemCollection(Dictionary<string, Dictionary<string, Dictionary<string, object>>> data)
        {
            // Null data throws, while an empty dictionary returns an empty list; every overload
            // here does the same.
            if (data == null)
                throw new ArgumentNullException("data");
            List<PropertyBagDataItem> result = new List<PropertyBagDataItem>();
            if (data.Count == 0)
                return result;

            // Flattens two levels, making one bag per inner entry across all outer entries: 2
            // outer entries with 3 and 4 inner entries give 7 bags. Outer and inner keys are
            // dropped, and only the property dictionaries are kept.
            foreach (var cred in data)
            {
                foreach (var instance in cred.Value)
                {
                    Dictionary<string, Dictionary<string, object>> propertyCollection = new Dictionary<string, Dictionary<string, object>> { { string.Empty, instance.Value } };
                    result.Add(new PropertyBagDataItem(null, propertyCollection));
                }
            }

            return result;
        }
        public static IEnumerable<PropertyBagDataItem> ToPropertyBagDataItemCollection(Dictionary<string, object> data)
        {
            if (data == null)
                throw new ArgumentNullException("data");
            List<PropertyBagDataItem> result = new List<PropertyBagDataItem>();
            if (data.Count == 0)
                return result;

            // The whole dictionary becomes the properties of a single bag.
            Dictionary<string, Dictionary<string, object>> propertyCollection = new Dictionary<string, Dictionary<string, object>> { { string.Empty, data } };
            result.Add(new PropertyBagDataItem(null, propertyCollection));

            return result;
        }

        public static IEnumerable<PropertyBagDataItem> ToPropertyBagDataItemCollection(Dictionary<string, Dictionary<string, object>> data)
        {
            if (data == null)
                throw new ArgumentNullException("data");
            List<PropertyBagDataItem> result = new List<PropertyBagDataItem>();
            if (data.Count == 0)
                return result;

            try
            {
                foreach (var item in data)
                {
                    Dictionary<string, Dictionary<string, object>> propertyCollection = new Dictionary<string, Dictionary<string, object>> { { string.Empty, item.Value } };
                    result.Add(new PropertyBagDataItem(null, propertyCollection));
                }
            }
            catch (Exception ex)
            {
                // Replaces anything already built, so callers see exactly one bag whose ErrorCode
                // property is the string "true" and whose ErrorMessage holds the exception
                // message.
                PropertyBagDataItem errorInstance = new PropertyBagDataItem();
                errorInstance.Collections.Add(string.Empty, new Dictionary<string, object>
                {
                    { "ErrorCode", "true" },
                    { "ErrorMessage", ex.Message }
                });
                result = new List<PropertyBagDataItem> { errorInstance };
            }

            return result;
        }

        public static IEnumerable<PropertyBagDataItem> ToAlarmPropertyBagDataItemCollection(Dictionary<string, Dictionary<string, object>> data, DateTime bookmark)
        {
            if (data == null)
                throw new ArgumentNullException("data");
            List<PropertyBagDataItem> result = new List<PropertyBagDataItem>();
            if (data.Count == 0)
                return result;

            try
            {
                foreach (var item in data)
                {
                    // Entries without an alarmTime property are dropped silently.
                    if (item.Value.ContainsKey("alarmTime"))
                    {
                        item.Value.TryGetValue("alarmTime", out object alarmTime);
                        // The value's text is parsed as a DateTime, and only strictly later alarms
                        // are kept: with a bookmark of 10:00, an alarm at 10:00 is skipped and one
                        // at 10:01 is kept. A null or unparsable alarmTime throws and turns the
                        // whole result into the error bag.
                        if (DateTime.Parse(alarmTime.ToString()) <= bookmark)
                        {
                            continue;
                        }

                        Dictionary<string, Dictionary<string, object>> propertyCollection = new Dictionary<string, Dictionary<string, object>> { { string.Empty, item.Value } };
                        result.Add(new PropertyBagDataItem(null, propertyCollection));
                    }

                }
            }
            catch (Exception ex)
            {
                PropertyBagDataItem errorInstance = new PropertyBagDataItem();
                errorInstance.Collections.Add(string.Empty, new Dictionary<string, object>
                {
                    { "ErrorCode", "true" },
                    { "ErrorMessage", ex.Message }
                });
                result = new List<PropertyBagDataItem> { errorInstance };
            }

            return result;
        }

        public static string GetOutpuXmlFromPb(PropertyBagDataItem[] OutputDataItems)
        {
            StringBuilder resultstring = new StringBuilder();
            // An item whose XML cannot be read is skipped without trace, and an empty array gives
            // an empty string.
            foreach (PropertyBagDataItem propertyBagDataItem in OutputDataItems)
            {
                try
                {
                    StringBuilder curstring = new StringBuilder();
                    // Appends the outer XML of the nodes the reader lands on, one per line.
                    using (XmlReader xmlReader = propertyBagDataItem.GetItemXml())
                        while (xmlReader.Read())
                            curstring.AppendLine(xmlReader.ReadOuterXml());
                    resultstring.Append(curstring.ToString());
                }
                catch { }
            }

            return resultstring.ToString();
        }
    }
}
