/*
 * Extension methods that turn AutoCAD DBObjectCollection and Point3dCollection into typed arrays
 * or lists by casting each element, and turn a Point3d sequence back into a Point3dCollection.
 */
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static class CollectionExtensions
    {
        public static DBObject[] ToArray(this DBObjectCollection dbs) => dbs.Cast<DBObject>().ToArray();
        public static List<DBObject> ToList(this DBObjectCollection dbs) => dbs.Cast<DBObject>().ToList();
        public static Point3d[] ToArray(this Point3dCollection pts) => pts.Cast<Point3d>().ToArray();
        public static List<Point3d> ToList(this Point3dCollection pts) => pts.Cast<Point3d>().ToList();
        /// <summary>
        /// Null or empty input yields a new empty Point3dCollection instead of throwing.
        /// </summary>
        public static Point3dCollection ToCollection(this IEnumerable<Point3d> pts) => pts != null && pts.Any() ? new Point3dCollection(pts.ToArray()) : new Point3dCollection() { };

    }
}
