using System;
using Microsoft.Win32;

namespace lorlaVik
{
    /// <summary>
    /// The core of the partial Regs: typed reads and writes of one value under an HKCU path.
    /// </summary>
    public static partial class Regs
    {
        /// <summary>
        /// Reads kname under path as T. A missing value is first written with def (booleans in the
        /// style of tf), so the first read seeds the setting.
        /// </summary>
        public static T Get<T>(string path, string kname, T def = default, RegTFType tf = RegTFType.YesNo)
        {
            ModifyRegistry ModReg = new ModifyRegistry(path);
            object val = ModReg.Readobject(kname);
            if (val == null)
            {
                if (def != null) ModReg.Write(kname, ToRegValue(def, tf));
                return def;
            }
            return val.ConvertTo(def);
        }
        /// <summary>
        /// Writes value under path\kname; a boolean is stored in the style of tf.
        /// </summary>
        public static void Set<T>(string path, string kname, T value, RegTFType tf = RegTFType.YesNo)
        {
            if (string.IsNullOrEmpty(path) || value == null) return;
            new ModifyRegistry(path).Write(kname, ToRegValue(value, tf));
        }
        static object ToRegValue(object value, RegTFType tf)
        {
            if (value is bool b)
                return tf switch
                {
                    RegTFType.TrueFalse => b.ToString(),
                    RegTFType.N01 => b ? 1 : 0,
                    RegTFType.CoKhong => b ? "Có" : "Không",
                    _ => b ? "Yes" : "No",
                };
            if (value is int || value is string) return value;
            return Convert.ToString(value);
        }
        /// <summary>
        /// Converts a stored value to the type of def; def is returned when it does not convert.
        /// </summary>
        public static T ConvertTo<T>(this object val, T def)
        {
            if (val is T t) return t;
            Type type = typeof(T);
            string s = Convert.ToString(val);
            object ret = null;
            if (type == typeof(string) || type == typeof(object)) ret = s;
            else if (type == typeof(bool)) ret = s.IsTrue();
            else if (type == typeof(double)) { if (double.TryParse(s, out double d)) ret = d; }
            else if (type == typeof(int)) { if (int.TryParse(s, out int i)) ret = i; }
            else if (type.IsEnum) { try { ret = Enum.Parse(type, s, true); } catch { } }
            else { try { ret = Convert.ChangeType(s, type); } catch { } }
            return ret == null ? def : (T)ret;
        }
    }

    /// <summary>
    /// One key under HKEY_CURRENT_USER\SOFTWARE: reads, writes and lists its values and subkeys.
    /// A path that already starts with SOFTWARE\ is used as given.
    /// </summary>
    public class ModifyRegistry
    {
        public string SubKey { get; set; }
        public RegistryKey BaseRegistryKey { get; set; } = Registry.CurrentUser;
        public ModifyRegistry(string sKey)
        {
            SubKey = sKey.ToUpper().StartsWith("SOFTWARE\\") ? sKey : "SOFTWARE\\" + sKey;
        }
        public object Readobject(string KeyName)
        {
            try
            {
                using RegistryKey sk1 = BaseRegistryKey.OpenSubKey(SubKey);
                return sk1?.GetValue(KeyName);
            }
            catch { return null; }
        }
        public bool Write(string KeyName, object Value)
        {
            try
            {
                using RegistryKey sk1 = BaseRegistryKey.CreateSubKey(SubKey);
                sk1.SetValue(KeyName, Value);
                return true;
            }
            catch { return false; }
        }
        public bool DeleteKey(string KeyName)
        {
            try
            {
                using RegistryKey sk1 = BaseRegistryKey.OpenSubKey(SubKey, true);
                sk1?.DeleteValue(KeyName, false);
                return true;
            }
            catch { return false; }
        }
        public bool DeleteSubKeyTree()
        {
            try
            {
                BaseRegistryKey.DeleteSubKeyTree(SubKey, false);
                return true;
            }
            catch { return false; }
        }
        public string[] Subkeys()
        {
            using RegistryKey sk1 = BaseRegistryKey.OpenSubKey(SubKey);
            return sk1?.GetSubKeyNames();
        }
        public string[] Subvalues()
        {
            using RegistryKey sk1 = BaseRegistryKey.OpenSubKey(SubKey);
            return sk1?.GetValueNames();
        }
    }
}
