/*
 * Reads and writes named settings through ModifyRegistry. On first read, each Get writes the
 * caller's default for any missing value, so later reads find it. Each call opens its own
 * ModifyRegistry for the given path, and nothing is cached. Get writes booleans as "Yes" or "No"
 * but Set writes 1 or 0, and Get accepts either form.
 */
using System;
using System.Collections.Generic;

namespace lorlaVik
{
    internal static class OldRegs
    {
        private static double Get(string path, string kname, double value)
        {
            ModifyRegistry mRegistry = new ModifyRegistry(path);

            // A null read counts as missing: the default is written and then read back, so it goes
            // through the same conversion as a stored value.
            if (mRegistry.Readobject(kname) == null)
                mRegistry.Write(kname, value);
            return Maths.CDouble(mRegistry.Readobject(kname), value);
        }
        private static int Get(string path, string kname, int value)
        {
            ModifyRegistry mRegistry = new ModifyRegistry(path);

            if (mRegistry.Readobject(kname) == null)
                mRegistry.Write(kname, value);
            return Maths.CInt(mRegistry.Readobject(kname).ToString(), value);
        }
        private static string Get(string path, string kname, string value)
        {
            ModifyRegistry mRegistry = new ModifyRegistry(path);
            if (mRegistry.Readobject(kname) == null)
                mRegistry.Write(kname, value);
            return Convert.ToString(mRegistry.Readobject(kname));
        }
        private static bool Get(string path, string kname, bool value)
        {
            ModifyRegistry mRegistry = new ModifyRegistry(path);
            if (mRegistry.Readobject(kname) == null)
                mRegistry.Write(kname, value ? "Yes" : "No");
            var str = mRegistry.Readobject(kname).ToString();
            // YES and TRUE match in any case; any other text, No and 0 included, gives false.
            return str == "1" || str.ToUpper() == "YES" || str.ToUpper() == "TRUE";
        }
        public static string[] GetSplitted(string path, string kname, string value, char splitter = ',')
        {
            var str = Get(path, kname, value);
            // An empty stored string is treated like a missing one: the default is restored both
            // in the result and in the store before splitting.
            if (str == "")
            {
                str = value;
                Set(path, kname, value);
            }
            return str.Split(splitter);
        }
        private static void Set(string path, string kname, bool val)
        {
            // A null or empty path writes nothing.
            if (path == null || path == "") return;
            ModifyRegistry mRegistry = new ModifyRegistry(path);
            mRegistry.Write(kname, val ? 1 : 0);
        }
        private static void Set(string path, string kname, object value)
        {
            if (path == null || path == "") return;
            ModifyRegistry mRegistry = new ModifyRegistry(path);
            mRegistry.Write(kname, value);
        }
        public static List<List<object>> Gets(string path)
        {
            List<List<object>> s = new List<List<object>>();
            ModifyRegistry mRegistry = new ModifyRegistry(path);
            // Names come from Regs.GetNames, and a value that throws on reading is skipped, so the
            // result can be shorter than the name list. Each entry is a two-item list of name,
            // then value.
            var names = Regs.GetNames(path);
            if (names.Count > 0)
            {
                foreach (var k in names)
                {
                    try
                    {
                        s.Add(new List<object> { k, mRegistry.Readobject(k) });
                    }
                    catch (Exception) { }

                }
            }
            return s;
        }
        public static Dictionary<string, object> GetRegistryDefault(string kpath, string kname)
        {
            // The value stored under kname names a subkey: if kname "Pen" holds "Std", values are
            // read from kpath\Pen\Std. Reading kname also creates it, empty, if it is missing.
            var newRegpath = kpath + "\\" + kname + "\\" + Get(kpath, kname, "");
            Dictionary<string, object> gs = new Dictionary<string, object>();
            ModifyRegistry mRegistry = new ModifyRegistry(newRegpath);
            var names = mRegistry.Subvalues();
            foreach (var pt in names)
            {
                var obj = mRegistry.Readobject(pt);
                if (obj != null)//exists
                {

                    gs.Add(pt, obj);
                }
            }
            return gs;
        }
        public static string FirstString(string path, string val)
        {
            var str = Regs.GetStrings(path);
            // Falls back to val when Regs.GetStrings returns no entries.
            if (str.Count == 0) return val;
            return str[0];
        }
    }
}
