namespace jalviRen;

public static partial class Regs
{
    /// <summary>
    /// อ่านค่า kname ใต้ path แปลงเป็น T ถ้าไม่มีค่าให้คืน def
    /// </summary>
    public static T Get<T>(string path, string kname, T def, RegTFType tftype = RegTFType.YesNo)
    {
        var ret = GetObject(path, kname);
        return ret == null ? def : ret.Convert(def);
    }

    /// <summary>
    /// บันทึกค่า kname ใต้ path; a bool is written as tftype says (Yes/No, True/False or 1/0).
    /// </summary>
    public static void Set<T>(string path, string kname, T value, RegTFType tftype = RegTFType.YesNo)
    {
        object val = value;
        if (value is bool b)
            val = tftype == RegTFType.TrueFalse ? b.ToString() : tftype == RegTFType.N01 ? (b ? 1 : 0) : b ? "Yes" : "No";
        new ModifyRegistry(path).Write(kname, val);
    }
}

/// <summary>
/// One key under HKEY_CURRENT_USER\SOFTWARE\TallaVio\DotNet (a path naming SOFTWARE\ is taken as it is); value
/// names are upper-cased on read and write.
/// </summary>
internal class ModifyRegistry
{
    private readonly string subKey;

    public ModifyRegistry(string sKey) => subKey = sKey.ToUpper().Contains("SOFTWARE\\") ? sKey : "SOFTWARE\\TallaVio\\DotNet\\" + sKey;

    private static Microsoft.Win32.RegistryKey Base => Microsoft.Win32.Registry.CurrentUser;

    public object? Readobject(string keyName)
    {
        using var key = Base.OpenSubKey(subKey);
        return key?.GetValue(keyName.ToUpper());
    }

    public bool Write(string keyName, object value)
    {
        try
        {
            using var key = Base.CreateSubKey(subKey);
            key.SetValue(keyName.ToUpper(), value);
            return true;
        }
        catch (Exception ex)
        {
            System.Diagnostics.Debug.Print("Writing registry " + keyName + ": " + ex.Message);
            return false;
        }
    }

    public string[] Subvalues()
    {
        using var key = Base.OpenSubKey(subKey);
        return key?.GetValueNames() ?? [];
    }

    public string[] Subkeys()
    {
        using var key = Base.OpenSubKey(subKey);
        return key?.GetSubKeyNames() ?? [];
    }

    public void DeleteSubKeyTree() => Base.DeleteSubKeyTree(subKey, false);
}
