/*
 * Writes and reads extended data on database objects. Writing registers the app name, then turns
 * plain values into typed entries: strings and Guids as text, ints as 16-bit integers, doubles as
 * reals, points as coordinates, and handles for ids, with collections flattened recursively.
 * Removal assigns a buffer holding only an app name, which drops that app's entries. Readers take
 * either all xdata or one app's, then scan from a given index for text entries parsed into point
 * lists or for point entries, or read the single entry at that index.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public static class XdataExtensions
    {
        public static string Xpath(this object T, params string[] extras)
        {
            // Builds an app name from the type's namespace and name plus any extras. For a type
            // N.Foo with extra "x" it gives "MIVELIA.N.Foo.x".
            return "MIVELIA." + (T is Type t0 ? t0.Namespace + "." + t0.Name : T.GetType().Namespace + "." + T.GetType().Name) + (extras != null ? "." + string.Join(".", extras) : "");
        }
        /// <summary>
        /// Opens the object for write, even on a locked layer, in its own database's transaction,
        /// and replaces its xdata for appname.
        /// </summary>
        public static void AddXdata(this ObjectId id, string appname, params object[] objs)
        {
            var db = id.Database;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                var dbObj = tr.GetObject(id, OpenMode.ForWrite, false, true);
                dbObj.AddXdata(appname, objs);
                tr.Commit();
            }
        }
        /// <summary>
        /// Assigning a buffer that holds just an app name clears that app's xdata. A null or empty
        /// appname clears every app found in the current xdata.
        /// </summary>
        public static void RemoveXdata(this DBObject dbObj, string appname = null)
        {
            var rb = dbObj.XData;
            if (rb != null)
                foreach (var tv in rb.AsArray().Where(tv => tv.TypeCode == 1001))
                    if ((appname == null || appname == "") || (tv.Value as string).Eq(appname)) dbObj.XData = new ResultBuffer(tv);
        }
        /// <summary>
        /// Assigning XData replaces only the entries for this app name, so other apps' data stays.
        /// </summary>
        public static void AddXdata(this DBObject e, string appname, params object[] objs) => e.XData = InitXdata(e.Database, appname, objs);

        /// <summary>
        /// The app name must be registered before xdata under it can be stored, so registration
        /// comes first. The 1001 name entry must lead the buffer.
        /// </summary>
        public static ResultBuffer InitXdata(this Database db, string appname, params object[] objs)
        {
            Tbls.AddRegApp(appname, db);
            var rb = new ResultBuffer();
            rb.Add(new TypedValue((int)DxfCode.ExtendedDataRegAppName, appname));
            rb.Append(objs);
            return rb;
        }
        /// <summary>
        /// Null values are skipped. Types not listed, and value-type arrays such as int[], which do
        /// not cast to IEnumerable&lt;object&gt;, add nothing.
        /// </summary>
        public static void Append(this ResultBuffer rb, params object[] objs)
        {
            foreach (var obj in objs)
            {
                if (obj == null) continue;
                if (obj is string) rb.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, obj)); //1000
                else if (obj is System.Guid) rb.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, obj.ToString())); //1000
                else if (obj is int) rb.Add(new TypedValue((int)DxfCode.ExtendedDataInteger16, obj)); //1070
                else if (obj is double) rb.Add(new TypedValue((int)DxfCode.ExtendedDataReal, obj)); //1040
                else if (obj is Point3d) rb.Add(new TypedValue((int)DxfCode.ExtendedDataXCoordinate, obj)); //1010
                else if (obj is Handle) rb.Add(new TypedValue((int)DxfCode.ExtendedDataHandle, obj)); //1005
                else if (obj is ObjectId objectId) rb.Add(new TypedValue((int)DxfCode.ExtendedDataHandle, objectId.Handle)); //1005


                else if (obj is ObjectIdCollection ids) foreach (ObjectId id in ids) rb.Add(new TypedValue((int)DxfCode.ExtendedDataHandle, id.Handle)); //1005
                else if (obj is IEnumerable<object> && !ReferenceEquals(obj, objs)) foreach (var o in (IEnumerable<object>)obj) rb.Append(o);
                else
                {
                    // Reference-type arrays are already handled as IEnumerable<object> above.
                    var type = obj.GetType();
                    if (type.IsArray)
                    {
                        var lis = obj as IEnumerable<object>;
                        if (lis != null) foreach (var o in lis) rb.Append(o);
                    }
                }
            }
        }

        //Get PointCollections
        public static List<Point3dCollection> GetPointCollectionList(this DBObject db, int nth, string appname)
        {
            var pts_list = new List<Point3dCollection>();
            // A null or empty appname reads all xdata, including every app's 1001 name entries.
            // Otherwise only that app's buffer is read.
            var rb = appname == null || appname == "" ? db.XData : db.GetXDataForApplication(appname);
            return GetPointCollectionList(rb, nth);
        }
        /// <summary>
        /// From index nth onward, each 1000 text entry is parsed with ToPoint3dCollection, and only
        /// non-empty results are kept. A null buffer gives an empty list.
        /// </summary>
        public static List<Point3dCollection> GetPointCollectionList(this ResultBuffer rb, int nth)
        {
            var pts_list = new List<Point3dCollection>();
            if (rb != null)
            {
                var tvs = rb.AsArray();
                for (int i = nth; i < tvs.Length; i++)
                {
                    if (tvs[i].TypeCode == (int)DxfCode.ExtendedDataAsciiString)
                    {
                        var str = tvs[i].Value.ToString();
                        var points = str.ToPoint3dCollection();
                        if (points.Count > 0) pts_list.Add(points);
                    }
                }
            }
            return pts_list;
        }
        /// <summary>
        /// Collects every 1010 point entry at or after index nth. Text entries are ignored here.
        /// </summary>
        public static Point3dCollection GetPointCollection(this DBObject db, int nth, string appname)
        {
            var pts = new Point3dCollection();
            var rb = appname == null || appname == "" ? db.XData : db.GetXDataForApplication(appname);
            if (rb != null)
            {
                var tvs = rb.AsArray();
                for (int i = nth; i < tvs.Length; i++)
                {
                    if (tvs[i].TypeCode == (int)DxfCode.ExtendedDataXCoordinate) pts.Add((Point3d)tvs[i].Value);
                }
            }
            return pts;
        }
        /// <summary>
        /// Reads only the entry at index nth, as a string, into points. An index past the end or a
        /// null value gives an empty collection. Index 0 is the 1001 app name when one app's data
        /// is read.
        /// </summary>
        public static Point3dCollection GetPointCollectionAt(this DBObject db, int nth, string appname)
        {
            var pts = new Point3dCollection();
            var rb = appname == null || appname == "" ? db.XData : db.GetXDataForApplication(appname);
            if (rb != null)
            {
                var tvs = rb.AsArray();
                if (tvs.Count() > nth) pts = (tvs[nth].Value?.ToString() ?? "").ToPoint3dCollection();
            }
            return pts;
        }
    }
}
