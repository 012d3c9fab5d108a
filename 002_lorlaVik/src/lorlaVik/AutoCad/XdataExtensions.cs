/*
 * Writes extended data by replacing an object's whole buffer for one application. AddXdata first
 * calls Tbls.AddRegApp with the name and the object's database. It then starts a new buffer with
 * the 1001 application-name entry and turns each argument into a typed XData entry through Append.
 * RemoveXdata writes the name with no values. The ObjectId overload opens the object for write in
 * its own transaction. GetPointCollection collects stored points from a given index onward.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static class XdataExtensions
    {
        /// <summary>
        /// Uses a transaction on id.Database and commits it, so the new buffer is saved.
        /// </summary>
        public static void AddXdata(this ObjectId id, string appname, params object[] objs)
        {
            var db = id.Database;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                var dbobj = tr.GetObject(id, OpenMode.ForWrite);
                AddXdata(dbobj, appname, objs);
                tr.Commit();
            }
        }

        /// <summary>
        /// A buffer holding only the application name clears that application's stored values.
        /// </summary>
        public static void RemoveXdata(this DBObject e, string appname)
        {
            AddXdata(e, appname, Array.Empty<object>());
        }
        /// <summary>
        /// Replaces, rather than appends to, any data already stored under appname. The object must
        /// be open for write.
        /// </summary>
        public static void AddXdata(this DBObject e, string appname, params object[] objs)
        {
            Tbls.AddRegApp(appname, e.Database);
            var rb = new ResultBuffer();
            rb.Add(new TypedValue((int)DxfCode.ExtendedDataRegAppName, appname));
            rb.Append(objs);
            e.XData = rb;
        }
        /// <summary>
        /// Maps argument types to XData codes. A string becomes text, an int a 16-bit integer, a
        /// double a real, a Point3d a point, and a Handle or ObjectId a handle. An
        /// ObjectIdCollection gives one handle per id. Nulls are dropped. A string[] is an
        /// IEnumerable&lt;object&gt; and is appended element by element. A Point3d[] is not,
        /// because Point3d is a struct, so it reaches the array branch and each point is appended
        /// on its own.
        /// </summary>
        public static void Append(this ResultBuffer rb, params object[] objs)
        {
            foreach (var item in objs)
            {
                if (item is null) continue;
                if (item is string)
                    rb.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, item));
                else if (item is int)
                    rb.Add(new TypedValue((int)DxfCode.ExtendedDataInteger16, item));
                else if (item is double)
                    rb.Add(new TypedValue((int)DxfCode.ExtendedDataReal, item));
                else if (item is Point3d)
                    rb.Add(new TypedValue((int)DxfCode.ExtendedDataXCoordinate, item));
                else if (item is Handle)
                    rb.Add(new TypedValue((int)DxfCode.ExtendedDataHandle, item));
                else if (item is ObjectId id)
                    rb.Add(new TypedValue((int)DxfCode.ExtendedDataHandle, id.Handle));
                else if (item is ObjectIdCollection ids)
                {
                    foreach (ObjectId id2 in ids)
                        rb.Add(new TypedValue((int)DxfCode.ExtendedDataHandle, id2.Handle));
                }
                else if (item is System.Collections.Generic.IEnumerable<object> items)
                    rb.Append(System.Linq.Enumerable.ToArray(items));
                else
                {
                    var tp = item.GetType();
                    if (tp.IsArray)
                    {
                        var pts = (System.Collections.Generic.IEnumerable<Point3d>)item;
                        foreach (var pt in pts) rb.Append(pt);
                    }
                }
            }
        }

        /// <summary>
        /// Keeps entries with code 1010 from index nth onward and skips all other entries.
        /// </summary>
        public static Point3dCollection GetPointCollection(this DBObject db, int nth, string appname)
        {
            var pts = new Point3dCollection();
            var rb = string.IsNullOrEmpty(appname) ? db.XData : db.GetXDataForApplication(appname);
            if (rb != null)
            {
                var pairs = rb.AsArray();
                for (int i = nth; i < pairs.Length; i++)
                {
                    if (pairs[i].TypeCode == 1010)
                        pts.Add((Point3d)pairs[i].Value);
                }
            }
            return pts;
        }

    }
}
