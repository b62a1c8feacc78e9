/*
 * Checks how ModuleHelpers turns dictionaries into PropertyBagDataItem collections, filters alarms
 * against a bookmark time, and writes bags out as XML. Every bag keeps its properties under the
 * empty-string collection key, which is where each assertion reads them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvteTo.MP.RestBase.Shared.Helpers;
using Microsoft.EnterpriseManagement.Mom.Modules.DataItems;
using Xunit;

namespace EvteTo.Tests.Shared
{
    public class ModuleHelpersTests
    {
        /// <summary>
        /// alarmTime is added only when given, so the untimed case has no such key at all.
        /// </summary>
        private static Dictionary<string, object> Values(string name, object alarmTime = null)
        {
            var values = new Dictionary<string, object> { { "Name", name } };
            if (alarmTime != null)
                values.Add("alarmTime", alarmTime);
            return values;
        }

        [Fact]
        public void Each_dictionary_shape_gives_one_bag_per_instance()
        {
            var nested = new Dictionary<string, Dictionary<string, Dictionary<string, object>>>
            {
                { "cred1", new Dictionary<string, Dictionary<string, object>> { { "h1", Values("h1") }, { "h2", Values("h2") } } },
                { "cred2", new Dictionary<string, Dictionary<string, object>> { { "h3", Values("h3") } } },
            };
            // The three-level input is flattened across credentials in insertion order, with one
            // bag per innermost dictionary: h1, h2, then h3.
            Assert.Equal(new[] { "h1", "h2", "h3" }, ModuleHelpers.ToPropertyBagDataItemCollection(nested).Select(b => b.Collections[""]["Name"]));
            Assert.Equal(2, ModuleHelpers.ToPropertyBagDataItemCollection(nested["cred1"]).Count());
            Assert.Equal("vc", ModuleHelpers.ToPropertyBagDataItemCollection(Values("vc")).Single().Collections[""]["Name"]);
            // An empty dictionary yields no bag rather than a bag without properties.
            Assert.Empty(ModuleHelpers.ToPropertyBagDataItemCollection(new Dictionary<string, object>()));
            // The cast selects the flat-dictionary overload. Null throws instead of yielding
            // nothing.
            Assert.Throws<ArgumentNullException>(() => ModuleHelpers.ToPropertyBagDataItemCollection((Dictionary<string, object>)null));
        }

        [Fact]
        public void Alarms_after_the_bookmark_are_kept_and_a_bad_time_gives_the_error_instance()
        {
            var bookmark = new DateTime(2024, 5, 1, 12, 0, 0);
            var alarms = new Dictionary<string, Dictionary<string, object>>
            {
                { "old", Values("old", bookmark) },
                { "new", Values("new", bookmark.AddMinutes(1).ToString("o")) },
                { "untimed", Values("untimed") },
            };
            // A time equal to the bookmark is dropped, so only later times pass. The later time is
            // a round-trip "o" string and is parsed, while the old one is a DateTime. An alarm
            // without alarmTime is dropped.
            Assert.Equal("new", ModuleHelpers.ToAlarmPropertyBagDataItemCollection(alarms, bookmark).Single().Collections[""]["Name"]);

            alarms["bad"] = Values("bad", "not a time");
            // Once one alarm has an unparsable time, the whole result is a single error bag, and
            // the valid "new" alarm is no longer returned.
            var error = ModuleHelpers.ToAlarmPropertyBagDataItemCollection(alarms, bookmark).Single().Collections[""];
            Assert.Equal("true", error["ErrorCode"]);
            Assert.False(string.IsNullOrEmpty((string)error["ErrorMessage"]));
        }

        [Fact]
        public void Output_xml_holds_every_bag_and_property()
        {
            PropertyBagDataItem[] bags = ModuleHelpers.ToPropertyBagDataItemCollection(new Dictionary<string, Dictionary<string, object>>
            {
                { "a", new Dictionary<string, object> { { "Name", "esx<1>" }, { "Sockets", 2 } } },
                { "b", Values("esx2") },
            }).ToArray();
            string xml = ModuleHelpers.GetOutpuXmlFromPb(bags);
            // Counting the split pieces minus one gives the number of DataItem elements.
            Assert.Equal(2, xml.Split(new[] { "<DataItem " }, StringSplitOptions.None).Length - 1);
            // Angle brackets in values are escaped. A string value is written with VariantType 8
            // and an int with 3.
            Assert.Contains("<Property Name=\"Name\" VariantType=\"8\">esx&lt;1&gt;</Property>", xml);
            Assert.Contains("<Property Name=\"Sockets\" VariantType=\"3\">2</Property>", xml);
            Assert.Contains(">esx2</Property>", xml);
        }
    }
}
