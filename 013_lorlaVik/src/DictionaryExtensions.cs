/*
 * Small collection helpers: adding many items to any collection, and testing a dictionary for any
 * of several keys.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik
{
    public static class DictionaryExtensions
    {
        public static void AddRange<T>(this ICollection<T> target, IEnumerable<T> source)
        {
            if (target == null)
                throw new ArgumentNullException("target");
            if (source == null)
                throw new ArgumentNullException("source");
            // Items are added in the source's order, one Add call each.
            foreach (var element in source)
                target.Add(element);
        }

        public static bool Contains<Tkey, TValue>(this Dictionary<Tkey, TValue> dics, params Tkey[] strs)
        {
            // Scans every entry and compares keys with default equality, so the dictionary's own
            // comparer, such as a case-insensitive one, is not applied. An empty key list gives
            // false.
            return dics.Any(x=> strs.Contains(x.Key));
        }
    }
}
