/*
 * Reads and writes extended data by position. Each helper takes the object's XData for one
 * registered application, or the whole XData when appname is empty, as a TypedValue array and
 * works on the entry at index nth. Index 0 is the 1001 application-name entry. The ObjectId
 * overloads open the object in a short transaction and hand it to the DBObject overloads. Find,
 * FindById and FindFirst filter collections by comparing the nth entry with a target. SetXdata
 * overwrites one entry in place. RegisterApp adds a name to the registered-application table.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace lorlaVik.AutoCad
{
    public static class Xdata
    {
        /// <summary>
        /// Compares string forms, so a stored 5 matches the string "5". A null value returns null
        /// rather than an empty collection.
        /// </summary>
        public static DBObjectCollection Find(DBObjectCollection dbs, int nth, string appname, object value)
        {
            var rt = new DBObjectCollection();
            if (value == null) return null;
            foreach (DBObject db in dbs)
            {
                var val = Nth(db, nth, appname);
                if (val != null && val.ToString() == value.ToString()) rt.Add(db);
            }
            return rt;
        }

        /// <summary>
        /// Works in a transaction on the working database. Ids that fail to open, or that throw
        /// while their data is read, are skipped, and the rest of the loop continues.
        /// </summary>
        public static ObjectIdCollection Find(ObjectIdCollection ids, int nth, string appname, object value)
        {
            ObjectIdCollection rt = new();
            if (value == null) return null;
            using (var t = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in ids)
                {
                    try
                    {
                        DBObject o = t.GetObject(id, OpenMode.ForRead, false);
                        if (o == null)
                        {
                            continue;
                        }
                        var val = Nth(o, nth, appname);
                        if (val != null && val.ToString() == value.ToString()) rt.Add(id);
                    }
                    catch { }
                }
                t.Commit();
            }
            return rt;
        }

        /// <summary>
        /// Upgrades the table to write only when the name is missing, so repeat calls with the same
        /// name add nothing. AddNewlyCreatedDBObject hands the new record to the transaction so
        /// that Commit saves it.
        /// </summary>
        public static void RegisterApp(string regAppName)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                RegAppTable regAppTable = (RegAppTable)transaction.GetObject(db.RegAppTableId, OpenMode.ForRead, false);
                if (!regAppTable.Has(regAppName))
                {
                    regAppTable.UpgradeOpen();
                    RegAppTableRecord regAppRecord = new();
                    regAppRecord.Name = regAppName;
                    regAppTable.Add(regAppRecord);
                    transaction.AddNewlyCreatedDBObject(regAppRecord, true);
                }
                transaction.Commit();
            }
        }

        /// <summary>
        /// Sets p to the nth entry cast to Point3d. When the data is missing, the index is out of
        /// range or the entry is not a point, the exception is swallowed and p keeps its previous
        /// value.
        /// </summary>
        public static bool Nth(this ObjectId id, int nth, string appname, ref Point3d p)
        {
            bool rt = false;
            using (var t = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                try
                {
                    DBObject o = t.GetObject(id, OpenMode.ForRead);
                    var rb = string.IsNullOrEmpty(appname) ? o.XData : o.GetXDataForApplication(appname);
                    var pairs = rb.AsArray();
                    p = (Point3d)pairs[nth].Value;
                }
                catch { }
                t.Commit();
            }
            return rt;
        }
        /// <summary>
        /// Opens the object through id.Database rather than the working database, so ids from any
        /// open database can be read.
        /// </summary>
        public static object Nth(this ObjectId id, int nth, string appname)
        {
            object rt = null;
            using (var t = id.Database.TransactionManager.StartTransaction())
            {
                DBObject o = t.GetObject(id, OpenMode.ForRead);
                rt = Nth(o, nth, appname);
                t.Commit();
            }
            return rt;
        }
        /// <summary>
        /// Returns def when the entry is absent. Otherwise the raw value goes through
        /// Convert&lt;T&gt;, with def passed along.
        /// </summary>
        public static T Nth<T>(this ObjectId id, int nth, string appname, T def)
        {
            var val = id.Nth(nth, appname);
            return val != null ? val.Convert<T>(def) : def;
        }
        /// <summary>
        /// Example: for data (1001 "APP", 1000 "A", 1070 5) with nth 2, the result is 5. With nth 3
        /// or more, the length check gives null instead of throwing. nth must not be negative.
        /// </summary>
        public static object Nth(this DBObject db, int nth, string appname)
        {
            var rb = string.IsNullOrEmpty(appname) ? db.XData : db.GetXDataForApplication(appname);
            if (rb != null)
            {
                var pairs = rb.AsArray();
                if (pairs.Length > nth)
                    return pairs[nth].Value;
            }
            return null;
        }
        public static T Nth<T>(this DBObject db, int nth, string appname, T def)
        {
            var val = db.Nth(nth, appname);
            return val != null ? val.Convert<T>(def) : def;
        }
        /// <summary>
        /// Turns the nth entry's string form into an ObjectId through GetObjectId. The result is
        /// ObjectId.Null when there is no data or the index is past the end.
        /// </summary>
        public static ObjectId IDNth(this DBObject db, int nth, string appname = "")
        {
            var rt = ObjectId.Null;
            var rb = string.IsNullOrEmpty(appname) ? db.XData : db.GetXDataForApplication(appname);
            if (rb != null)
            {
                var pairs = rb.AsArray();
                if (pairs.Length > nth)
                    rt = pairs[nth].Value.ToString().GetObjectId();
            }
            return rt;
        }
        /// <summary>
        /// Opens the object read-only in a transaction on id.Database and reads it through the
        /// DBObject overload.
        /// </summary>
        public static ObjectId IDNth(this ObjectId id, int nth, string appname)
        {
            var rt = ObjectId.Null;
            using (var t = id.Database.TransactionManager.StartTransaction())
            {
                DBObject o = t.GetObject(id, OpenMode.ForRead);
                rt = o.IDNth(nth, appname);
                t.Commit();
            }
            return rt;
        }

        /// <summary>
        /// A Null id returns an empty collection at once. Otherwise the result keeps every object
        /// whose nth entry resolves to id.
        /// </summary>
        public static DBObjectCollection FindById(this DBObjectCollection dbs, int nth, string appname, ObjectId id)
        {
            var rt = new DBObjectCollection();
            if (id == ObjectId.Null) return rt;
            foreach (DBObject db in dbs)
            {
                var val = db.IDNth(nth, appname);
                if (val != ObjectId.Null && val == id) rt.Add(db);
            }
            return rt;
        }
        /// <summary>
        /// Same test as FindById, but it returns the first match, or null when there is none or
        /// when id is Null.
        /// </summary>
        public static DBObject FindFirst(this DBObjectCollection dbs, int nth, string appname, ObjectId id)
        {
            DBObject rt = null;
            if (id == ObjectId.Null) return rt;
            foreach (DBObject db in dbs)
            {
                var val = db.IDNth(nth, appname);
                if (val != ObjectId.Null && val == id) return db;
            }
            return rt;
        }

        /// <summary>
        /// Opens the object for write in the working database. Errors are passed to EDs.Princ as
        /// text instead of being thrown.
        /// </summary>
        public static void SetXdata(this ObjectId id, int nth, string appname, object defaultvalue)
        {
            try
            {
                Database db = HostApplicationServices.WorkingDatabase;
                using (Transaction t = db.TransactionManager.StartTransaction())
                {
                    DBObject rec = t.GetObject(id, OpenMode.ForWrite);
                    if (rec != null)
                    {
                        rec.SetXdata(nth, appname, defaultvalue);
                    }
                    t.Commit();
                }
            }
            catch (Exception ex)
            {
                EDs.Princ("Xdata.Set: " + ex.Message, "");
            }
        }
        /// <summary>
        /// Copies the buffer to an array, replaces entry nth with defaultvalue under that entry's
        /// original type code, and writes the rebuilt buffer back. Example: replacing 1070 5 with 7
        /// keeps code 1070. The object must be open for write. Missing data returns quietly, and an
        /// out-of-range nth is caught and reported.
        /// </summary>
        public static void SetXdata(this DBObject db, int nth, string appname, object defaultvalue)
        {
            try
            {
                var rb = appname != "" ? db.GetXDataForApplication(appname) : db.XData;
                if (rb == null) return;
                var pairs = rb.AsArray();
                pairs[nth] = new TypedValue((int)pairs[nth].TypeCode, defaultvalue);
                rb = new ResultBuffer(pairs);
                db.XData = rb;
            }
            catch (Exception ex)
            {
                EDs.Princ("Xdata.Set: " + ex.Message, "");
            }
        }

        /// <summary>
        /// Scans from index nth to the end and keeps only entries with code 1010, the XData point
        /// code.
        /// </summary>
        public static Point3dCollection GetXdataPointCollection(this DBObject db, int nth, string appname)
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

        /// <summary>
        /// Sends every entry from nth onward through GetObjectId, including strings, numbers and,
        /// with the default nth 0, the application-name entry. Only results that are not Null are
        /// kept.
        /// </summary>
        public static ObjectIdCollection GetXdataIDs(this DBObject db, int nth = 0, string appname = "")
        {
            var ids = new ObjectIdCollection();
            var rb = string.IsNullOrEmpty(appname) ? db.XData : db.GetXDataForApplication(appname);
            if (rb != null)
            {
                var pairs = rb.AsArray();
                for (int i = nth; i < pairs.Length; i++)
                {
                    var id = pairs[i].Value.ToString().GetObjectId();
                    if (id != ObjectId.Null) ids.Add(id);
                }
            }
            return ids;
        }
        /// <summary>
        /// Same scan as GetXdataIDs, but on a buffer already in hand.
        /// </summary>
        public static ObjectIdCollection GetIDs(this ResultBuffer rb, int nth = 0)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            var ids = new ObjectIdCollection();
            if (rb != null)
            {
                var pairs = rb.AsArray();
                for (int i = nth; i < pairs.Length; i++)
                {
                    var id = pairs[i].Value.ToString().GetObjectId();
                    if (id != ObjectId.Null) ids.Add(id);
                }
            }
            return ids;
        }
    }
}
