/*
 * Registry helpers built on ModifyRegistry. They build key paths from types, list value names,
 * values and subkeys, store string lists as numbered values, and copy object properties to and
 * from registry values. GetRegistryProperties(kpath) turns each subkey into a dictionary of its
 * non-null values. ReadRegistryProperties then turns each dictionary into a new T through
 * XmlExtensions.ReadProperties. SetStrings clears a key and writes values named "00", "01" and so
 * on. GetStrings reads them back through GetNames and GetValues and drops duplicates.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Collections;
using System.Reflection;

namespace lorlaVik
{
    public static partial class Regs
    {
        /// <summary>
        /// Build a registry key path from the namespace and name of a type or object
        /// </summary>
        public static string Kpath(this object T, params string[] extras)
        {
            // All paths start with this root, then namespace and type name, for example
            // "MIVELIA\\lorlaVik\\Regs".
            string kpath = "MIVELIA\\";
            // A Type argument supplies its own namespace and name, while any other object supplies
            // those of its runtime type.
            if (T is System.Type)
            {
                System.Type t = T as System.Type;
                kpath += t.Namespace + "\\" + t.Name;
            }
            else
                kpath += T.GetType().Namespace + "\\" + T.GetType().Name;
            // A null extras array adds nothing. Calling without extras passes an empty array,
            // which also joins to "".
            kpath += (extras != null) ? string.Join("\\", extras) : "";
            return kpath;
        }
        public static object GetObject(string path, string kname)
        {
            ModifyRegistry ModReg = new ModifyRegistry(path);
            object val = ModReg.Readobject(kname);
            return val;
        }



        /// <summary>
        /// Gives the root path plus namespace and type name, with no extra segments.
        /// </summary>
        public static string DefaultKpath(this object T)
        {
            return Kpath(T);
        }

        public static string GetNotNull(string path, string kname, string value)
        {
            ModifyRegistry ModReg = new ModifyRegistry(path);
            // A missing value is written with the fallback first, so the read below always finds
            // something.
            if (ModReg.Readobject(kname) == null) ModReg.Write(kname, value);
            string rs = ModReg.Readobject(kname).ToString();
            // A stored empty string returns the fallback, but the registry keeps the empty string.
            if (rs == "") rs = value;
            return rs;
        }

        /// <summary>
        /// Returns the value names directly under path. Any exception, including a failure to open
        /// the key, gives an empty list.
        /// </summary>
        public static List<string> GetNames(string path)
        {
            List<string> values = new List<string>();
            try
            {
                ModifyRegistry ModReg = new ModifyRegistry(path);
                if (ModReg != null)
                {
                    string[] subkeys = ModReg.Subvalues();
                    if (subkeys != null)
                        values = ModReg.Subvalues().ToList();
                }
            }
            catch (Exception) { };
            return values;
        }


        /// <summary>
        /// Get string values from registry
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public static List<string> GetStrings(string path)
        {
            // Order follows GetValues. For a value that appears more than once, only the first
            // copy is kept, compared by its ToString text.
            List<object> objs = GetValues(path);
            List<string> strings = new List<string>();
            if (objs.Count > 0)
            {
                foreach (object obj in objs)
                    if (!strings.Contains(obj.ToString()))
                        strings.Add(obj.ToString());
            }
            return strings;
        }

        /// <summary>
        /// Any exception while listing subkeys yields an empty list instead of propagating.
        /// </summary>
        public static List<string> GetSubkeys(string path)
        {
            List<string> subkeys = new List<string>();
            try
            {
                ModifyRegistry ModReg = new ModifyRegistry(path);
                subkeys = ModReg.Subkeys().ToList();
            }
            catch (Exception) { }
            return subkeys;
        }

        /// <summary>
        /// T needs a public parameterless constructor; otherwise Activator.CreateInstance&lt;T&gt;
        /// throws MissingMethodException. The output has one item per dictionary, in the same
        /// order.
        /// </summary>
        public static List<T> ReadRegistryProperties<T>(List<Dictionary<string, object>> vals)
        {
            // One new item is created for each stored dictionary and filled from it.
            List<T> items = new List<T>(vals.Count);
            foreach (Dictionary<string, object> val in vals)
            {
                object item = Activator.CreateInstance<T>();
                AutoCad.XmlExtensions.ReadProperties(item, val);
                items.Add((T)item);
            }
            return items;
        }

        /// <summary>
        /// One dictionary is built per subkey of kpath from that subkey's non-null values. Subkeys
        /// without such values are skipped, so the result can be shorter than the subkey list.
        /// </summary>
        public static List<Dictionary<string, object>> GetRegistryProperties(string kpath)
        {
            List<Dictionary<string, object>> result = new List<Dictionary<string, object>>();
            try
            {
                foreach (string sub in GetSubkeys(kpath))
                {
                    Dictionary<string, object> props = new Dictionary<string, object>();
                    ModifyRegistry ModReg = new ModifyRegistry(kpath + "\\" + sub);
                    string[] names = ModReg.Subvalues();
                    foreach (string name in names)
                    {
                        object val = ModReg.Readobject(name);
                        if (val != null)
                            props.Add(name, val);
                    }
                    if (props.Count > 0)
                        result.Add(props);
                }
            }
            catch (Exception ex)
            {
                // An exception ends the loop. Its message plus kpath is shown through EDs.Msg, and
                // the dictionaries collected so far are still returned.
                AutoCad.EDs.Msg(ex.Message + "/" + kpath, "");
            }
            return result;
        }

        /// <summary>
        /// Unlike the list overload, this reads the values directly under sub into Pt's properties,
        /// not the values of its subkeys.
        /// </summary>
        public static void GetRegistryProperties(this object Pt, string sub)
        {
            Dictionary<string, object> values = GetRegistry(sub);
            AutoCad.XmlExtensions.ReadProperties(Pt, values);
        }

        public static List<Dictionary<string, object>> GetRegistryProperties(string kpath, string kname)
        {
            return GetRegistryProperties(kpath + "\\" + kname);
        }

        /// <summary>
        /// Each public property with a non-null value is written under the property's name.
        /// Properties that are null leave any existing registry value untouched.
        /// </summary>
        public static void SetRegistryProperties(this object Pt, string sub)
        {
            ModifyRegistry ModReg = new ModifyRegistry(sub);
            foreach (PropertyInfo prop in Pt.GetType().GetProperties())
                if (prop.GetValue(Pt, null) != null)
                    ModReg.Write(prop.Name, prop.GetValue(Pt, null));
        }

        /// <summary>
        /// Save string list to registry
        /// </summary>
        /// <param name="path"></param>
        /// <param name="values"></param>
        public static void SetStrings(string path, IEnumerable<string> values, int number = 30)
        {
            // The whole key is deleted first, so entries from a longer earlier list do not
            // survive. An empty input leaves the key deleted with nothing written.
            DeletePath(path);
            if (values.Count() == 0)
                return;
            // At most number entries are written, named by two-digit index. For example, 3 values
            // give "00", "01" and "02", and with the default of 30 anything past index 29 is
            // dropped.
            for (int i = 0; i < Math.Min(values.Count(), number); i++)
            {
                Set(path, i.ToString("00"), values.ElementAt(i));
            }
        }
        public static void DeletePath(string path)
        {
            ModifyRegistry ModReg = new ModifyRegistry(path);
            ModReg.DeleteSubKeyTree();


        }

        /// <summary>
        /// A value whose read throws is skipped, so the list can be shorter than the name list.
        /// </summary>
        public static List<object> GetValues(string path)
        {
            List<object> values = new List<object>();
            ModifyRegistry ModReg = new ModifyRegistry(path);
            List<string> names = GetNames(path);
            if (names != null)
                if (names.Count > 0)
                {
                    foreach (string s in names)
            {
                try
                {
                    values.Add(ModReg.Readobject(s));
                }
                catch (Exception) { }
            }
                }
            return values;
        }

        /// <summary>
        /// Maps each value name directly under kpath to its value, leaving out null reads.
        /// </summary>
        public static Dictionary<string, object> GetRegistry(string kpath)
        {
            string path = kpath;
            Dictionary<string, object> result = new Dictionary<string, object>();
            ModifyRegistry ModReg = new ModifyRegistry(path);
            string[] subkeys = ModReg.Subvalues();
            if (subkeys != null && subkeys.Length > 0)
            {
                foreach (string key in subkeys)
                {
                    object val = ModReg.Readobject(key);
                    if (val != null)
                        result.Add(key, val);
                }
            }
            return result;
        }
        /// <summary>
        /// Boolean encodings used by Set for a CheckBox. TrueFalse writes "True"/"False", YesNo
        /// writes "Yes"/"No", TP10 writes 1 when checked and 0 when not, and TP01 writes the
        /// reverse.
        /// </summary>
        public enum TrueFalseType
        {
            TrueFalse = 0,
            YesNo = 1,
            TP10 = 2,
            TP01 = 3,
        }

    }
}
