/*
 * Holds three shared public lists of object ids, grouped as unknown type, unknown size and unknown
 * direction, which nothing in this class fills or clears.
 */
#region Namespaces
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;

#endregion
namespace PrireTia
{
    internal static class PRCCheck
    {
        public static List<ObjectId> unknowntype = new List<ObjectId>();
        public static List<ObjectId> unknownsize = new List<ObjectId>();
        public static List<ObjectId> unknowndir = new List<ObjectId>();
        
    }
}
