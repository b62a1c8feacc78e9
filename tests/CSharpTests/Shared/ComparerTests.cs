/*
 * Checks three equality comparers over property bag data. PropertyBagEqualityComparer compares
 * whole PropertyBagDataItem objects, PropertyBagPropertyCollectionEqualityComparer compares their
 * nested collection dictionaries, and EvteToDictionaryEqualityComparer compares credential-keyed
 * pairs of such dictionaries. Every bag comes from a fresh Bag call, so a true result can only
 * come from matching contents, never from shared references.
 */
using System.Collections.Generic;
using System.Linq;
using EvteTo.MP.RestBase.Shared.Comparers;
using Microsoft.EnterpriseManagement.Mom.Modules.DataItems;
using Xunit;

namespace EvteTo.Tests.Shared
{
    public class ComparerTests
    {
        /// <summary>
        /// Builds a one-entry outer dictionary keyed by the empty string, the shape handed to the
        /// PropertyBagDataItem constructor, holding a fixed Name and the given State. Each call
        /// makes new dictionaries.
        /// </summary>
        private static Dictionary<string, Dictionary<string, object>> Bag(object state) =>
            new Dictionary<string, Dictionary<string, object>> { { "", new Dictionary<string, object> { { "Name", "esx1" }, { "State", state } } } };

        [Fact]
        public void Property_bags_are_equal_on_their_values()
        {
            var comparer = new PropertyBagEqualityComparer();
            Assert.True(comparer.Equals(new PropertyBagDataItem(null, Bag("green")), new PropertyBagDataItem(null, Bag("green"))));
            Assert.False(comparer.Equals(new PropertyBagDataItem(null, Bag("green")), new PropertyBagDataItem(null, Bag("red"))));
            // A null State on one side must give false rather than throw.
            Assert.False(comparer.Equals(new PropertyBagDataItem(null, Bag(null)), new PropertyBagDataItem(null, Bag("red"))));

            var collections = new PropertyBagPropertyCollectionEqualityComparer();
            // Two null collections count as equal, while null against a filled one does not.
            Assert.True(collections.Equals(null, null));
            Assert.False(collections.Equals(Bag(1), null));
            var extra = Bag(1);
            // The extra property makes the inner dictionaries differ in size, so matching every
            // key of the smaller side is not enough for equality.
            extra[""].Add("Extra", 1);
            Assert.False(collections.Equals(Bag(1), extra));

            // Bags equal on their values share a hash, so duplicates are merged.
            Assert.Single(new[] { new PropertyBagDataItem(null, Bag("green")), new PropertyBagDataItem(null, Bag("green")) }.Distinct(comparer));
        }

        [Fact]
        public void Nested_dictionaries_are_equal_on_their_instances()
        {
            var comparer = new EvteToDictionaryEqualityComparer();
            var x = new KeyValuePair<string, Dictionary<string, Dictionary<string, object>>>("cred", Bag("green"));
            // Same bags under a different key are unequal, so the pair's Key takes part in the
            // comparison.
            Assert.False(comparer.Equals(x, new KeyValuePair<string, Dictionary<string, Dictionary<string, object>>>("other", Bag("green"))));
            Assert.False(comparer.Equals(x, new KeyValuePair<string, Dictionary<string, Dictionary<string, object>>>("cred", Bag("red"))));
            var two = Bag("green");
            two.Add("h2", new Dictionary<string, object>());
            // An added outer entry, even an empty one, makes the pairs unequal.
            Assert.False(comparer.Equals(x, new KeyValuePair<string, Dictionary<string, Dictionary<string, object>>>("cred", two)));

            // The same instances filled in another order are equal; an instance with a property more is not.
            var reversed = new Dictionary<string, Dictionary<string, object>> { { "h2", new Dictionary<string, object>() }, { "", Bag("green")[""] } };
            Assert.True(comparer.Equals(new KeyValuePair<string, Dictionary<string, Dictionary<string, object>>>("cred", two), new KeyValuePair<string, Dictionary<string, Dictionary<string, object>>>("cred", reversed)));
            var more = Bag("green");
            more[""].Add("Extra", 1);
            Assert.False(comparer.Equals(x, new KeyValuePair<string, Dictionary<string, Dictionary<string, object>>>("cred", more)));
        }
    }
}
