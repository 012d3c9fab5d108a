using System;

namespace PrireTia
{
    public static class Build
    {
        /// <summary>
        /// For build generating date
        /// </summary>
        public static  DateTime Date = new DateTime(2026, 4, 10, 13, 38, 58);
    }
}
