/*
 * Decides whether two keyed groups of property dictionaries hold the same data. The outer keys
 * must match and both groups must hold as many inner entries. Each inner entry of x must also have
 * a same-keyed entry in y whose properties EvteToDictionaryPropertyCollectionEqualityComparer
 * finds equal.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace EvteTo.MP.RestBase.Shared.Comparers
{

    public class EvteToDictionaryEqualityComparer : IEqualityComparer<KeyValuePair<string, Dictionary<string, Dictionary<string, object>>>>
    {
        public bool Equals(KeyValuePair<string, Dictionary<string, Dictionary<string, object>>> x, KeyValuePair<string, Dictionary<string, Dictionary<string, object>>> y)
        {
            // Check for ReferenceEquality. 
            if (ReferenceEquals(x, y))
                return true;

            // Check for key and inner items count
            if (x.Key != y.Key || x.Value.Count != y.Value.Count)
                return false;

            // Item collections are equivalent, check values of the same key, whatever their order
            var collectionComparer = new EvteToDictionaryPropertyCollectionEqualityComparer();
            // Equal counts plus every x key being found in y means both key sets match, so the
            // order of the entries never matters.
            if (!x.Value.All(item => y.Value.TryGetValue(item.Key, out var other) && collectionComparer.Equals(item, new KeyValuePair<string, Dictionary<string, object>>(item.Key, other)))) return false;

            return true;
        }

        /// <summary>
        /// Only the key is hashed; pairs that Equals accepts always share a key, so the hash stays
        /// consistent with Equals.
        /// </summary>
        public int GetHashCode(KeyValuePair<string, Dictionary<string, Dictionary<string, object>>> obj)
        {
            return obj.Key.GetHashCode();
        }
    }
}
