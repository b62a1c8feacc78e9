using System.Collections.Generic;
using System.Linq;

namespace EvteTo.MP.RestBase.Shared.Comparers
{
    public class PropertyBagPropertyCollectionEqualityComparer : IEqualityComparer<Dictionary<string, Dictionary<string, object>>>
    {
        public bool Equals(Dictionary<string, Dictionary<string, object>> x, Dictionary<string, Dictionary<string, object>> y)
        {
            // If y is null
            if (y == null)
            {
                return x == null;
            }
            // If x is null y is not (the first condition we've already checked)
            if (x == null)
            {
                return false;
            }
            // Check for ReferenceEquality. 
            if (ReferenceEquals(x, y))
                return true;

            var xProperties = x.Values.First();
            var yProperties = y.Values.First();
            // Check for count
            if (xProperties.Count != yProperties.Count)
                return false;

            // Item collections are equivalent, check values
            foreach (var property in xProperties)
            {
                if (!yProperties.ContainsKey(property.Key))
                {
                    return false;
                }
                object propertyValue = yProperties[property.Key];

                if (propertyValue == null && property.Value != null || propertyValue != null && property.Value == null)
                    return false;

                if (propertyValue != null && property.Value != null && !property.Value.Equals(propertyValue))
                    return false;
            }

            return true;
        }

        public int GetHashCode(Dictionary<string, Dictionary<string, object>> obj)
        {
            // From the properties of the first collection, the ones Equals compares, in any order
            return obj?.Values.FirstOrDefault()?.Aggregate(0, (hash, property) => hash ^ (property.Key.GetHashCode() * 31 + (property.Value?.GetHashCode() ?? 0))) ?? 0;
        }
    }
}
