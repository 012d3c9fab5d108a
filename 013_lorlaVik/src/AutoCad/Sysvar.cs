using App = Autodesk.AutoCAD.ApplicationServices.Application;

using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;

namespace lorlaVik.AutoCad
{
    /// <summary>
    /// Work with AutoCad system variables
    /// </summary>
    public static class Sysvar
    {
        public static Point3d VIEWCTR { get => Point3d("VIEWCTR"); }

        public static double VIEWSIZE { get => Double("VIEWSIZE"); set => Set("VIEWSIZE", value); }

        /// <summary>
        /// add osnap off to current;
        /// and return sysvar on it was or off
        /// </summary>
        public static bool OsnapOff()
        {
            // OSMODE bit 16384 turns running object snaps off while keeping the chosen modes.
            int osnap = Int("OSMODE");
            // A value below 16384 means snaps are on; the bit is added only then, so a call never
            // sets it twice.
            bool on = osnap < 16384;
            if (on)
            {
                osnap += 16384;
                Set("OSMODE", osnap);
            }
            return on;
        }

        /// <summary>
        /// if on = true, remove osnap off from current;
        /// and return original on/off value
        /// </summary>
        public static bool OsnapOn(bool on)
        {
            int osnap = Int("OSMODE");
            // The bit is removed only when the caller says the snaps were on before, so OsnapOff
            // and OsnapOn must be called as a pair.
            if (on && osnap > 16383)
            {
                osnap -= 16384;
                Set("OSMODE", osnap);
            }
            return on;
        }

        public static double Double(string sysvar)
            => System.Convert.ToDouble(App.GetSystemVariable(sysvar));

        public static int Int(string sysvar)
            => Maths.CInt(App.GetSystemVariable(sysvar));

        public static string String(string sysvar)
            => System.Convert.ToString(App.GetSystemVariable(sysvar));

        public static Point3d Point3d(string sysvar)
            => (Point3d)App.GetSystemVariable(sysvar);

        public static void Set(string sysvar, object value)
            => App.SetSystemVariable(sysvar, value);

        /// <summary>
        ///  .ToString("F12")
        ///  min <= 0:  returns .ToString("F" + max(min, LUPREC).ToString())
        ///  min >  0:  returns .ToString("F" + min.ToString())
        /// </summary>
        public static string Luprec(this double value, int min = -1)
        {
            // With min of 0 or less, LUPREC is used unless it is smaller than min; a min above 0
            // always wins.
            int ptMin = min <= 0 ? System.Math.Max(min, lorlaVik.AutoCad.Sysvar.Int("LUPREC")) : min;
            return value.ToString("F" + ptMin.ToString());
        }
    }
}
