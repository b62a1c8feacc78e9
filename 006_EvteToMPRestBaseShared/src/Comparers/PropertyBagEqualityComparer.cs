/*
 * Treats two property bag data items as equal when their Collections match under
 * PropertyBagPropertyCollectionEqualityComparer, which looks only at the first inner property
 * dictionary of each; hashing goes through the same comparer.
 */
using System.Collections.Generic;
using Microsoft.EnterpriseManagement.Mom.Modules.DataItems;

namespace EvteTo.MP.RestBase.Shared.Comparers
{
    public class PropertyBagEqualityComparer : IEqualityComparer<PropertyBagDataItem>
    {
        public bool Equals(PropertyBagDataItem x, PropertyBagDataItem y)
        {
            var c = new PropertyBagPropertyCollectionEqualityComparer();
            return c.Equals(x.Collections, y.Collections);
        }

        public int GetHashCode(PropertyBagDataItem obj)
        {
            return new PropertyBagPropertyCollectionEqualityComparer().GetHashCode(obj.Collections);
        }
    }
}
