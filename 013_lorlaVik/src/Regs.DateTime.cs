/*
 * Stores a DateTime in the registry as six integer values named Year, Month, Day, Hour, Minute and
 * Second. They sit under the subkey path\kname, while the plain value kname under path is a
 * separate entry.
 */
using System;
using System.Linq;
using System.Windows.Forms;

namespace lorlaVik
{
    public static partial class Regs
    {
        //.................... DateTime 
        /// <summary>
        /// Read DateTime variable from registry, using subkeys path
        /// </summary>
        /// <param name="path">Path subkey</param>
        /// <param name="kname">key name</param>
        /// <returns>DateTime time</returns>
        public static DateTime GetDateTime(string path, string kname)
        {
            string subkeys = path + "\\" + kname;
            // Each part is read with a fallback of 1, which keeps month and day inside the range
            // the DateTime constructor accepts. Out-of-range parts make that constructor throw
            // ArgumentOutOfRangeException.
            int year = Get(subkeys, "Year", 1);
            int month = Get(subkeys, "Month", 1);
            int day = Get(subkeys, "Day", 1);
            int hours = Get(subkeys, "Hour", 1);
            int minutes = Get(subkeys, "Minute", 1);
            int seconds = Get(subkeys, "Second", 1);
            return new DateTime(year, month, day, hours, minutes, seconds);
        }
        public static DateTime SetDateTime(string path, string kname)
        {
            // The value kname under path is taken as a file path, with "C:\\" as the fallback.
            // That file's last write time is what gets stored under the subkey path\kname and
            // returned.
            DateTime dt = System.IO.File.GetLastWriteTime(Get(path, kname, "C:\\"));
            string subkeys = path + "\\" + kname;
            Set(subkeys, "Year", dt.Year);
            Set(subkeys, "Month", dt.Month);
            Set(subkeys, "Day", dt.Day);
            Set(subkeys, "Hour", dt.Hour);
            Set(subkeys, "Minute", dt.Minute);
            Set(subkeys, "Second", dt.Second);
            return dt;
        }



        /// <summary>
        /// Only whole seconds are kept, so milliseconds of dt are lost on a round trip through
        /// GetDateTime.
        /// </summary>
        public static void SetDateTime(string path, string kname, DateTime dt)
        {
            string subkeys = path + "\\" + kname;
            Set(subkeys, "Year", dt.Year);
            Set(subkeys, "Month", dt.Month);
            Set(subkeys, "Day", dt.Day);
            Set(subkeys, "Hour", dt.Hour);
            Set(subkeys, "Minute", dt.Minute);
            Set(subkeys, "Second", dt.Second);
        }

    }
}
