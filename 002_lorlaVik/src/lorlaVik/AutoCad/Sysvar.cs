/*
 * Reads and writes AutoCAD system variables with typed conversions, and turns object snap off or
 * back on by adding or removing 16384 in OSMODE. OsnapOff reports whether it changed anything, so
 * a caller can pass that result to OsnapOn and restore only what it switched off.
 */
using System;

namespace lorlaVik.AutoCad;

public static class Sysvar
{
    public static bool OsnapOff()
    {
        int current = Sysvar.Int("OSMODE");
        // A value of 16384 or more is treated as already off. For example, 35 becomes 16419, while
        // 16419 is left alone and false is returned.
        bool result = current < 16384;
        if (result)
        {
            current += 16384;

            Sysvar.Set("OSMODE", current);
        }
        return result;
    }
    public static bool OsnapOn(bool on)
    {
        int current = Sysvar.Int("OSMODE");
        if (on && current >= 16384)
        {
            current -= 16384;
            Sysvar.Set("OSMODE", current);
        }
        // Returns the passed flag unchanged, whether or not OSMODE was modified.
        return on;
    }
    public static double Double(string sysvar)
    {
        return Convert.ToDouble(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(sysvar));
    }
    public static int Int(string sysvar)
    {
        return Convert.ToInt32(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(sysvar));
    }
    public static string String(string sysvar)
    {
        return Convert.ToString(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(sysvar));
    }
    public static Autodesk.AutoCAD.Geometry.Point3d Point3d(string sysvar)
    {
        return (Autodesk.AutoCAD.Geometry.Point3d)Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(sysvar);
    }
    public static void Set(string sysvar, object value)
    {
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable(sysvar, value);
    }
    public static string Luprec(this double value, int min = -1)
    {
        // A positive min is used as it is. Otherwise the larger of min and LUPREC is used, so the
        // default of -1 yields LUPREC; with LUPREC 4, 2.5 formats as "2.5000".
        int luprec = min <= 0 ? Math.Max(min, Sysvar.Int("LUPREC")) : min;
        return value.ToString($"F{luprec}");
    }
}
