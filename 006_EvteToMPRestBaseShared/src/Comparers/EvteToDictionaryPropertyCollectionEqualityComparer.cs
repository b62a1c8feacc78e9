/*
 * Compares two named property dictionaries. The names and property counts must match. Then each
 * property of x must exist in y with an equal value, where two nulls count as equal and a null
 * never equals a non-null.
 */
using System;
using System.Collections.Generic;

namespace EvteTo.MP.RestBase.Shared.Comparers
{
    public class EvteToDictionaryPropertyCollectionEqualityComparer : IEqualityComparer<KeyValuePair<string, Dictionary<string, object>>>
    {
        public bool Equals(KeyValuePair<string, Dictionary<string, object>> x, KeyValuePair<string, Dictionary<string, object>> y)
        {
            // Same key and as many properties, so every property of x found in y makes them equal
            if (x.Key != y.Key || x.Value.Count != y.Value.Count)
                return false;
            foreach (KeyValuePair<string, object> property in x.Value)
            {
                if (!y.Value.ContainsKey(property.Key))
                    return false;
                object propertyValue = y.Value[property.Key];
                if (propertyValue == null && property.Value != null || propertyValue != null && property.Value == null)
                    return false;

                // Uses the stored value's own Equals, so a boxed int 5 and a boxed long 5 are
                // unequal.
                if (propertyValue != null && property.Value != null && !property.Value.Equals(propertyValue))
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Hashes the name alone, which equal pairs always share.
        /// </summary>
        public int GetHashCode(KeyValuePair<string, Dictionary<string, object>> obj)
        {
            return obj.Key.GetHashCode();
        }
    }
}
