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

            // Check for inner items count
            if (x.Value.Count != y.Value.Count)
                return false;

            // Item collections are equivalent, check values
            if (!x.Value.SequenceEqual(y.Value, new EvteToDictionaryPropertyCollectionEqualityComparer())) return false;

            return true;
        }

        public int GetHashCode(KeyValuePair<string, Dictionary<string, Dictionary<string, object>>> obj)
        {
            return obj.Key.GetHashCode();
        }
    }
}
