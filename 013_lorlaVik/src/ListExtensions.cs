using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace lorlaVik
{
    /// <summary>
    /// List helpers used across the library and its plug-ins.
    /// </summary>
    public static class ListExtensions
    {
        /// <summary>Adds all of items (List.AddRange as an Add overload).</summary>
        public static void Add<T>(this List<T> list, IEnumerable<T> items) { if (items != null) list.AddRange(items.ToList()); }
        /// <summary>Adds the objects of dbs that are a T.</summary>
        public static void Add<T>(this List<T> list, DBObjectCollection dbs) { if (dbs != null) list.AddRange(dbs.OfType<T>()); }
        /// <summary>Adds the items in order.</summary>
        public static void Add<T>(this List<T> list, params T[] items) => list.AddRange(items);
        /// <summary>Removes each of items.</summary>
        public static void Remove<T>(this List<T> list, IEnumerable<T> items) { foreach (var x in items.ToList()) list.Remove(x); }
        /// <summary>All items but the last n.</summary>
        public static IEnumerable<T> SkipLast<T>(this IEnumerable<T> items, int n = 1) => items.Take(Math.Max(0, items.Count() - n));
        /// <summary>Adds each item the list does not hold yet.</summary>
        public static void AddIf<T>(this List<T> list, params T[] items) => list.AddIf((IEnumerable<T>)items);
        public static void AddIf<T>(this List<T> list, IEnumerable<T> items) { foreach (var x in items) if (!list.Contains(x)) list.Add(x); }
        public static List<T> ConvertToList<T>(this T item) => new List<T> { item };
        public static T[] ConvertToArray<T>(this T item) => new[] { item };
        /// <summary>The items other than those given.</summary>
        public static IEnumerable<T> Except<T>(this IEnumerable<T> items, params T[] leave) => items.Where(x => !leave.Contains(x));
        /// <summary>The objects behind ids that are a T and pass predicate.</summary>
        public static List<T> ToList<T>(this IEnumerable<ObjectId> ids, Transaction tr, OpenMode om, Func<T, bool> predicate = null) where T : DBObject
            => ids.Select(id => tr.GetObject(id, om)).OfType<T>().Where(x => predicate == null || predicate(x)).ToList();
        public static List<T> ToList<T>(this ObjectIdCollection ids, Transaction tr, OpenMode om, Func<T, bool> predicate = null) where T : DBObject
            => ids.Cast<ObjectId>().ToList(tr, om, predicate);
        public static List<T> ToDBS<T>(this IEnumerable<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead, Func<T, bool> predicate = null) where T : DBObject
            => ids.ToList(tr, om, predicate);
        /// <summary>All items but the last.</summary>
        public static IEnumerable<T> RemoveLast<T>(this IEnumerable<T> items) => items.Take(Math.Max(0, items.Count() - 1));
        /// <summary>The n-th item from the end: Last(1) is the last one.</summary>
        public static T Last<T>(this IEnumerable<T> items, int n) => items.ElementAt(items.Count() - n);
        /// <summary>A new list; drawing objects in it are copies (DBObject.Clone), other items the same.</summary>
        public static List<T> Clone<T>(this IEnumerable<T> items) => items.Select(x => x is DBObject d ? (T)d.Clone() : x).ToList();
        /// <summary>Copies of the objects behind ids that pass predicate.</summary>
        public static List<T> Clone<T>(this List<ObjectId> ids, Transaction tr, Func<T, bool> predicate) where T : DBObject
            => ids.Select(id => tr.GetObject(id, OpenMode.ForRead)).OfType<T>().Where(x => predicate == null || predicate(x)).Select(x => (T)x.Clone()).ToList();
        /// <summary>Runs action on obj unless it is null.</summary>
        public static void Maybe<T>(this T obj, Action<T> action) where T : class { if (obj != null) action(obj); }
        public static bool IsNull(this object obj) => obj == null;
    }
    public static class DatatypeExtensions
    {
        /// <summary>percent of the number, rounded: 420 with 0.1 gives 42.</summary>
        public static double RoundInsidePercent(this double d, double percent) => Math.Round(d * percent);
    }
}
