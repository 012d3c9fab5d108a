/*
 * Reads and writes AutoCAD system variables through Application.GetSystemVariable and
 * SetSystemVariable. Reads turn the value into text and parse it, falling back to 0 or the origin
 * when parsing fails. OsnapOff and OsnapOn are meant as a pair around work that needs object snap
 * turned off. Luprec formats numbers with LUPREC decimal places.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad;
public static class Sysvar
{
    /// <summary>
    /// Returns true when OSMODE was nonzero. Passing that result to OsnapOn turns snapping back on
    /// only if it was on, but the earlier mode bits themselves are not kept.
    /// </summary>
    public static bool OsnapOff()
    {
        var osmode = Int("osmode");
        if (osmode!=0)
            Set("osmode", 0);
        return osmode != 0;
    }
    /// <summary>
    /// Passing false leaves OSMODE unchanged; true sets AutoCAD's default modes (4133: endpoint,
    /// center, intersection, extension).
    /// </summary>
    public static bool OsnapOn(bool on)
    {
        if(on)
            Set("osmode", 4133);
        return on;
    }
    /// <summary>
    /// Formatting and parsing both use the current culture, so a double value round-trips. A value
    /// that is not numeric gives 0.
    /// </summary>
    public static double Double(string sysvar)
    {
        if (!(double.TryParse($"{Application.GetSystemVariable(sysvar)}", out var result) == true))
            return 0;
        return result;
    }
    public static int Int(string sysvar)
    {
        if (!(int.TryParse($"{Application.GetSystemVariable(sysvar)}", out var result) == true))
            return 0;
        return result;
    }
    public static string String(string sysvar)
    {
        return $"{Application.GetSystemVariable(sysvar)}";
    }
    /// <summary>
    /// Expects text of the form "(x,y,z)". Any other number of fields, or a field that does not
    /// parse, gives the origin.
    /// </summary>
    public static Point3d Point3d(string sysvar)
    {
        var value = $"{Application.GetSystemVariable(sysvar)}".Trim('(', ')').Split(",");
        if (value.Length != 3) return new Point3d();
        if (!(double.TryParse(value[0], out double x) == true)) return new Point3d();
        if (!(double.TryParse(value[1], out double y) == true)) return new Point3d();
        if (!(double.TryParse(value[2], out double z) == true)) return new Point3d();
        return new Point3d(x, y, z);
    }

    public static void Set(string sysvar,object value) => Application.SetSystemVariable(sysvar, value);
    /// <summary>
    /// Formats with exactly LUPREC decimals and pads on the left with spaces up to min characters.
    /// Example: LUPREC 3, value 2.5, min 8 gives "   2.500".
    /// </summary>
    public static string Luprec(this double value,int min = -1)
    {
        int luprec = Sysvar.Int("luprec");
        var str = value.ToString($"0.{new string('0',luprec)}");
        while (str.Length < min) str = ' ' + str;
        return str;
    }
}
