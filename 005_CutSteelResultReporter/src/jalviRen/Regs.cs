using System.Diagnostics;
using System.Reflection;
using CutSteelResultReporter;
using Microsoft.Win32;

namespace jalviRen;
#if false // an older RegTFType; the build takes 006's jalviRen/RegTFType.cs
public enum RegTFType
{
    TrueFalse,
    YesNo,
}
#endif
public static partial class Regs
{
    /// <summary>
    /// คืนค่าพาธรีจิสทรีเริ่มต้นเป็น 'MIVELIA\namespace\class ของ T'
    /// </summary>
    public static string DefaultKpath(this object T) => $@"MIVELIA\{T.GetType().Namespace}\{T.GetType().Name}";
    /// <summary>
    /// อ่านค่าจากรีจิสทรืออัตโนมัติ
    /// </summary>
    public static object? GetObject(string path, string kname)
    {
        ModifyRegistry modifyRegistry = new(path);
        var ret = modifyRegistry.Readobject(kname);
        return ret;
    }
    /// <summary>
    /// แปลง object ret เป็น type0 อัตโนมัติ
    /// </summary>
    public static object? Convert(this object ret, Type type0)
    {
        // Types outside double, int, string, bool and DateTime give null, which the generic
        // Convert turns into its default. DateTime.Parse throws on text it cannot read, where the
        // number conversions fall back to 0.
        return type0 == typeof(double) ? ret.ToString()!.ToDouble(0)
            : type0 == typeof(int) ? ret.ToString()!.ToInt()
            : type0 == typeof(string) ? ret.ToString()
            : type0 == typeof(bool) ? ret.ToString()!.IsTrue()
            : type0 == typeof(DateTime) ? DateTime.Parse(ret.ToString()!)
            : null;
    }
    /// <summary>
    /// สตริงนี้มีคำว่า 'true' หรือ 'yes' หรือ 'y' หรือ '1' Case-Insensitive
    /// </summary>
    public static bool IsTrue(this string str)
    {
        // This is a substring test, so any text containing "y" or "1" counts as true, for example
        // "YEAR" or "10".
        return str.Any("true", "yes", "y", "1");
    }
    /// <summary>
    /// สตริงนี้มีคำที่ต้องการหา Case-Insensitive
    /// ถ้า source หรือ toCheck == null ให้คืนค่า false
    /// </summary>
    public static bool Cons(this string source, string toCheck)
    {
        // When toCheck is longer than source it cannot be contained, so returning false early
        // avoids the upper-casing.
        if (source == null || toCheck == null || source.Length < toCheck.Length) return false;
        return source.ToUpper().Contains(toCheck.ToUpper());
    }
    /// <summary>
    /// ข้อความ txt มีข้อความใดข้อความหนึ่ง Case-Insensitive "string[]"
    /// </summary>
    public static bool Any(this string txt, params object[] strs)
    {
        foreach (var item in strs)
        {
            if (txt.Cons(item.ToString()!)) return true;
        }
        return false;
    }
    /// <summary>
    /// แปลง object ret เป็น type T คืนค่า T
    /// </summary>
    public static T Convert<T>(this object ret, T def)
    {
        if (ret != null)
        {
            // A stored value that already has type T is returned as it is, without a round trip
            // through its string form.
            if (ret is T ret1) return ret1;
            object? convert = Convert(ret, typeof(T));
            // This cast only succeeds when Convert produced exactly T. For example, a T of long
            // gets null back and falls to def.
            if (convert != null) return (T)convert;
        }
        return def;
    }
    /// <summary>
    /// แปลงสตริงนี้เป็นตัวเลข ถ้าแปลงสตริงนี้เป็นตัวเลขไม่สำเร็จ ให้คืน def
    /// </summary>
    public static double ToDouble(this string obj, double def = 0)
    {
        double val = def;
        try
        {
            if (!double.TryParse(obj.ToString(), out val)) val = def;
        }
        catch { }
        return val;
    }
    /// <summary>
    /// แปลงสตริงนี้เป็น int ถ้าแปลงสตริงนี้เป็น int ไม่สำเร็จ ให้คืน def
    /// </summary>
    public static int ToInt(this string str, int def = 0)
    {
        int val = def;
        // val is overwritten by TryParse, so def is returned explicitly on failure. For example,
        // "12a" gives def.
        return int.TryParse(str, out val) ? val : def;
    }
    /// <summary>
    /// อ่าน DateTime จาก Registry
    /// </summary>
    public static DateTime GetDateTime(string path, string kname)
    {
        var path2 = path + "\\" + kname;
        // Each part defaults to 1, so a missing key reads back as 0001-01-01 01:01:01. Stored
        // values out of range make the DateTime constructor throw.
        int year = Get(path2, "Year", 1, RegTFType.YesNo);
        int month = Get(path2, "Month", 1, RegTFType.YesNo);
        int day = Get(path2, "Day", 1, RegTFType.YesNo);
        int hour = Get(path2, "Hour", 1, RegTFType.YesNo);
        int minute = Get(path2, "Minute", 1, RegTFType.YesNo);
        int second = Get(path2, "Second", 1, RegTFType.YesNo);
        // Milliseconds and Kind are not stored, so a round trip keeps only whole seconds and the
        // result has Kind Unspecified.
        return new DateTime(year, month, day, hour, minute, second);
    }
    public static string GetNotNull(string path, string kname, string value)
    {
        var modifyRegistry = new ModifyRegistry(path);
        // A missing value is written back with the default, so later reads and other callers find
        // it in the registry.
        if (modifyRegistry.Readobject(kname) == null) modifyRegistry.Write(kname, value);
        var ret = modifyRegistry.Readobject(kname)!.ToString();
        // An empty stored string is treated the same as missing, but the empty value stays in the
        // registry.
        if (ret == "") ret = value;
        return ret!;
    }
    /// <summary>
    /// Write DateTime to Registry
    /// </summary>
    public static DateTime SetDateTime(string path, string kname)
    {
        // The stored path is read as a file, and its last write time is what gets saved. If no
        // path is stored, C:\ is used.
        DateTime dt = System.IO.File.GetLastWriteTime(Get<string>(path, kname, @"C:\", RegTFType.YesNo));
        var path2 = path + "\\" + kname;
        // Each component goes into its own value under path\kname, matching the names GetDateTime
        // reads back.
        Set(path2, "Year", dt.Year, RegTFType.YesNo);
        Set(path2, "Month", dt.Month, RegTFType.YesNo);
        Set(path2, "Day", dt.Day, RegTFType.YesNo);
        Set(path2, "Hour", dt.Hour, RegTFType.YesNo);
        Set(path2, "Minute", dt.Minute, RegTFType.YesNo);
        Set(path2, "Second", dt.Second, RegTFType.YesNo);
        return dt;
    }
    /// <summary>
    /// Sets the date time.
    /// </summary>
    /// <param name="path">The path.</param>
    /// <param name="kname">The kname.</param>
    /// <param name="dt">The dt.</param>
    public static void SetDateTime(string path, string kname, DateTime dt)
    {
        var path2 = path + "\\" + kname;
        Set(path2, "Year", dt.Year, RegTFType.YesNo);
        Set(path2, "Month", dt.Month, RegTFType.YesNo);
        Set(path2, "Day", dt.Day, RegTFType.YesNo);
        Set(path2, "Hour", dt.Hour, RegTFType.YesNo);
        Set(path2, "Minute", dt.Minute, RegTFType.YesNo);
        Set(path2, "Second", dt.Second, RegTFType.YesNo);
    }
    /// <summary>
    /// อ่านชื่อ String ทั้งหมดของ path ของ registry ที่รับค่า
    /// ตัวอย่าง ค้นหาชื่อ String ทั้งหมดของ path "kname"
    /// var strs = GetNames("D:/abc/kname");
    /// จะได้ List ของ String ตาม path ที่รับค่า
    /// </summary>
    /// <param name="path">path ของ registry ที่ต้องการบันทึกหรืออ่าน</param>
    /// <returns>คืนค่า List ของ string ตาม path ใน registry</returns>
    public static List<string> GetNames(string path)
    {
        // Any failure in opening or listing is swallowed, so callers get an empty list rather than
        // an exception.
        List<string>? result = [];
        try
        {
            ModifyRegistry modifyRegistry = new(path);
            if (modifyRegistry != null)
            {
                var names = modifyRegistry.Subvalues();
                if (names != null) result = modifyRegistry.Subvalues().ToList();
            }
        }
        catch (Exception) { }
        return result;
    }
    /// <summary>
    /// เช่น kpath คือ @"Software\MyApp\Properties"
    /// ภายใต้ path นี้ มีค่าเป็น 0, 1, 2, ... และเก็บค่าเป็น string
    /// ดึงค่าภายใต้ path ทั้งหมดคืนค่าเป็น List string ที่ไม่ซ้ำกัน
    /// </summary>
    public static List<string> GetStrings(string path)
    {
        List<object> ret = GetValues(path);
        List<string> result = [];
        if (ret.Count > 0)
        {
            foreach (var item in ret)
            {
                // Duplicates are dropped and the first occurrence keeps its order. The comparison
                // is ordinal and case-sensitive.
                if (!result.Contains(item.ToString()!)) result.Add(item.ToString()!);
            }
        }
        return result;
    }
    /// <summary>
    /// อ่านชื่อ SubKey ทั้งหมดของ path ของ registry ที่รับค่า
    /// ตัวอย่าง ค้นหาชื่อ SubKey ทั้งหมดของ path "kname"
    /// var strs = GetSubkeys("D:/abc/kname");
    /// จะได้ List ของ SubKey ตาม path ที่รับค่า
    /// </summary>
    /// <param name="path">path ของ registry ที่ต้องการบันทึกหรืออ่าน</param>
    /// <returns>คืนค่า List ของ string Subkey ตาม path ใน registry</returns>
    public static List<string> GetSubkeys(string path)
    {
        List<string> result = [];
        try
        {
            ModifyRegistry modifyRegistry = new(path);
            result = modifyRegistry.Subkeys().ToList();
        }
        catch (Exception) { }
        return result;
    }
    /// <summary>
    /// แสดงค่าทั้งหมดที่ได้จาก kpath, GetRegistryProperties แบบ Dictionary
    /// </summary>
    public static List<Dictionary<string, object>> GetRegistryProperties(string kpath)
    {
        List<Dictionary<string, object>> ret = [];
        try
        {
            var subkeys = GetSubkeys(kpath);
            foreach (var subkey in subkeys)
            {
                Dictionary<string, object> dict = [];
                ModifyRegistry rk = new(kpath + @"\" + subkey);
                var fs = rk.Subvalues();
                foreach (var f in fs)
                {
                    var value = rk.Readobject(f);
                    // Values that read as null are skipped, and subkeys left with no values are
                    // left out of the result.
                    if (value != null) dict.Add(f, value);
                }
                if (dict.Count > 0) ret.Add(dict);
            }
        }
        catch (Exception ex)
        {
            // Any failure stops the scan, and the dictionaries gathered so far are still returned.
            Debug.Print(ex.Message + "/" + kpath);
        }
        return ret;
    }
    /// <summary>
    /// แสดงค่าทั้งหมดที่ได้จาก kpath, kname, GetRegistryProperties แบบ Dictionary
    /// </summary>
    public static List<Dictionary<string, object>> GetRegistryProperties(string kpath, string kname)
    {
        List<Dictionary<string, object>> ret = [];
        try
        {
            var subkeys = GetSubkeys(kpath + @"\" + kname);
            foreach (var subkey in subkeys)
            {
                Dictionary<string, object> dict = [];
                ModifyRegistry rk = new(kpath + @"\" + kname + @"\" + subkey);
                var fs = rk.Subvalues();
                foreach (var f in fs)
                {
                    var value = rk.Readobject(f);
                    if (value != null) dict.Add(f, value);
                }
                if (dict.Count > 0) ret.Add(dict);
            }
        }
        catch (Exception ex)
        {
            Debug.Print(ex.Message + "/" + kpath + "\\" + kname);
        }
        return ret;
    }
    /// <summary>
    /// เขียนข้อมูลจาก Type เขียนใส่ Registry ชื่อ Property ที่ไม่เป็น [null] ใน Registry
    /// </summary>
    public static void SetRegistryProperties(this object Pt, string sub)
    {
        ModifyRegistry modifyRegistry = new ModifyRegistry(sub);
        // Every public property with a non-null value is written. Null properties are skipped, so
        // any older values stored under those names stay in place.
        foreach (PropertyInfo p in Pt.GetType().GetProperties())
            if (p.GetValue(Pt, null) != null)
                modifyRegistry.Write(p.Name, p.GetValue(Pt, null)!);
    }
    /// <summary>
    /// บันทึกค่าเป็น String ใน List ลง Registry รองรับ 30 item
    /// </summary>
    /// <param name="path">path ของ registry ที่ต้องการบันทึกหรืออ่าน</param>
    /// <param name="values">The values.</param>
    /// <param name="number">number of items, default 30</param>
    public static void SetStrings(string path, List<string> values, int number = 30)
    {
        // The whole key is cleared first, so entries from a longer earlier list do not linger past
        // the new count.
        DeletePath(path);
        if (values.Count == 0) return;
        // Lists longer than number are cut off. The two-digit names "00", "01", ... keep a lexical
        // order for up to 100 items.
        for (int i = 0; i < Math.Min(values.Count, number); i++)
        {
            Set(path, i.ToString("00"), values[i], RegTFType.YesNo);
        }
    }
    /// <summary>
    /// ลบ subkey ทั้งหมดใน path
    /// </summary>
    public static void DeletePath(string path)
    {
        ModifyRegistry modifyRegistry = new(path);
        modifyRegistry.DeleteSubKeyTree();
    }
    /// <summary>
    /// แสดงค่าทั้งหมดที่ได้จาก kpath แบบ List
    /// </summary>
    public static List<object> GetValues(string path)
    {
        List<object> ret = [];
        ModifyRegistry r = new(path);
        var subkeys = GetNames(path);
        if (subkeys != null && subkeys.Count > 0)
        {
            foreach (var subkey in subkeys)
            {
                try
                {
                    // A value that fails to read is skipped, so indexes in the result may not line
                    // up with the names.
                    ret.Add(r.Readobject(subkey));
                }
                catch (Exception) { }
            }
        }
        return ret;
    }
    /// <summary>
    /// อ่านค่าทั้งหมดภายใน kpath ออกเป็น dictionary
    /// </summary>
    /// <param name="kpath">kpath ของ registry ที่ต้องการอ่าน</param>
    /// <returns>dictionary ของ registry</returns>
    public static Dictionary<string, object> GetRegistry(string kpath)
    {
        string path = kpath;
        Dictionary<string, object> output = [];
        ModifyRegistry modifyRegistry = new ModifyRegistry(path);
        var names = modifyRegistry.Subvalues();
        if (names != null && names.Length > 0)
        {
            foreach (var name in names)
            {
                var value = modifyRegistry.Readobject(name);
                // Null values are left out. Registry value names are unique within a key, so Add
                // does not meet duplicates.
                if (value != null) output.Add(name, value);
            }
        }
        return output;
    }
}
