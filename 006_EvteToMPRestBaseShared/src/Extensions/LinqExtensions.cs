/*
 * LINQ helpers that cut a sequence into chunks by position and flatten a tree depth-first.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace EvteTo.MP.RestBase.Shared.Extensions
{
    public static class LinqExtensions
    {
        public static IEnumerable<IEnumerable<T>> Split<T>(this IEnumerable<T> list, int nbItems)
        {
            if (nbItems <= 0)
                nbItems = list.Count();

            // Items are grouped by index divided by nbItems: 7 items with nbItems 3 give groups of
            // 3, 3 and 1. A non-positive nbItems makes one group of everything, and an empty list
            // then yields no groups.
            return list.Select((o, n) => new { o, n })
                .GroupBy(g => g.n / nbItems)
                .Select(g => g.Select(x => x.o));

        }
        public static IEnumerable<T> SelectRecursive<T>(
            this IEnumerable<T> source,
            Func<T, IEnumerable<T>> selector)
        {
            // Lazy pre-order walk: each parent comes before its descendants, and selector must not
            // return null.
            foreach (T parent in source)
            {
                yield return parent;

                var children = selector(parent);
                foreach (T child in children.SelectRecursive(selector))
                    yield return child;
            }
        }
    }
}
