/*
 * Merges master item segments that differ only in index, note and base levels into one segment per
 * group. The merged segment carries every base level of its group, found by comparing each
 * segment's XML with those attributes removed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using static lorlaVik.ListExtensions;
using static lorlaVik.StringExtensions;
using static lorlaVik.AutoCad.XmlIOs;
using lorlaVik.AutoCad;
using static lorlaVik.DatatypeExtensions;
using lorlaVik;
namespace PrireTia
{
  public  static class MasterExtensions
    {
        /// <summary>
        /// Works in list order. The first named segment of each group is kept and changed in place,
        /// and its whole group is marked as done. Segments with a null or empty name are dropped.
        /// For example, two C1 300x600 segments with levels L1 and L2|L3 give one segment with
        /// L1|L2|L3.
        /// </summary>
        public static List<ItemSegment> GroupMasters(this List<ItemSegment> _Masters)
        {
            var rt = new List<ItemSegment>();
            var ok = new List<ItemSegment>();
            foreach ( var a in _Masters)
            {
                if (a.Name == null || a.Name == "" || ok.Contains(a)) continue;
                var s = a.NoneBaseLevels();
                var qu = _Masters.Where(x=> x.NoneBaseLevels()==s);
                ok.Add(qu);

                a.BaseLevels = string.Join("|", qu.Select(x => x.BaseLevelList)).Split(new string[] { "|", ",", ";" }, StringSplitOptions.RemoveEmptyEntries).Distinct().ToList();
                a.BaseLevel = a.BaseLevels.Join("|");
                rt.Add(a);
            }
            return rt;
        }

        /// <summary>
        /// Two segments match only if every other saved attribute is equal.
        /// </summary>
        public static string NoneBaseLevels(this ItemSegment _seg) => _seg.ToStringExcept("Index","Note", "BaseLevel" , "BaseLevels");
        public static string ToStringExcept(this object _seg, params string[] strs)
        {
            var t = _seg.ToXE();
            // Passing null to XElement.SetAttributeValue removes the attribute.
            foreach (var s in strs) t.SetAttributeValue(s, null);
            return t.ToString();
        }
    }
}
