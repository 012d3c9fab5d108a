/*
 * Reads and writes extended entity data (XData) on AutoCAD database objects by position in the
 * result buffer, optionally limited to one registered application's section. Nth on a DBObject is
 * the core reader: the ObjectId overloads open the object in a short read transaction and hand it
 * to it, while Find, Nearest, FindById and FindFirst call it or IDNth on each candidate and keep
 * the matches. SetXdata can only overwrite an entry that already exists, so the application name
 * must be registered with RegisterApp and an XData list created before any value can be changed.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Linq;
using System.Security.Cryptography;

namespace lorlaVik.AutoCad
{
    public static class Xdata
    {
        //Nearest Object;
        public static DBObject Nearest(
                    DBObjectCollection dbs,
                    int nth,
                    string appname,
                    object value,
                    Point3d p // der point um den es geht
                )

        {
            // Stays null when no candidate matches or every matching object yields a negative
            // distance.
            DBObject result = null;
            DBObjectCollection resultCollection = new();

            // A null value gives null rather than an empty collection, so callers must check for
            // both.
            if (value is null) { return null; }
              


            // find 
            foreach (DBObject db in dbs)
            {
                object val2 = db.Nth(nth, appname);

                // Values are compared by their string forms, so an int 5, a short 5 and a stored
                // string "5" all match.
                if (val2 != null && val2.ToString() == value.ToString())
                    resultCollection.Add(db);
            }

            // find nearest
            double dist = -1;

            // Picks the smallest distance from the matching objects, with -1 marking that nothing
            // has been accepted yet. For distances 3, -1 and 2 in that order, 3 is taken first, -1
            // is skipped and 2 replaces it. Because the comparison is strict, the first of two
            // equal distances wins.
            foreach (DBObject db in resultCollection)
            {
                double newDist = Dists.DistToPoint(db, p);

                if (newDist < 0) continue;

                if ((dist == -1) || (dist > newDist))
                {
                    result = db;
                    dist = newDist;
                }
            }


            return result;

        }
        //Nearest Object Id;
        public static ObjectId Nearest(
                    ObjectIdCollection ids,
                    int nth,
                    string appname,
                    object value,
                    Point3d p // der point um den es geht
                )

        {
            ObjectId result = ObjectId.Null;

            // Unlike the DBObject overload, this returns ObjectId.Null rather than null, because
            // ObjectId is a value type.
            if (value is null) { return ObjectId.Null; }
              

            DBObjectCollection resultCollection = new();
            // Uses the working database rather than the database of each id.
            using (var tr = HostApplicationServices.WorkingDatabase.TransactionManager
                            .StartTransaction())
            {
                // find 
                foreach (ObjectId id in ids)
                {
                    // An id that cannot be opened or read is silently skipped, and the search goes
                    // on with the rest.
                    try
                    {
                        DBObject db = tr.GetObject(id, OpenMode.ForRead);

                        object val2 = db.Nth(nth, appname);

                        if (val2 != null && val2.ToString() == value.ToString())
                            resultCollection.Add(db);
                    }
                    catch { }
                }

                // find nearest
                double dist = -1;

                // Distances are measured inside the open transaction because the collected
                // DBObjects are only usable while it is open.
                foreach (DBObject db in resultCollection)
                {
                    double newDist = Dists.DistToPoint(db, p);

                    if (newDist < 0) continue;

                    if ((dist == -1) || (dist > newDist))
                    {
                        result = db.ObjectId;
                        dist = newDist;
                    }
                }


                // Committing ends the read-only transaction. No object was changed.
                tr.Commit();
            }

            return result;

        }
        //Find Objects: 
        public static DBObjectCollection Find(
                    DBObjectCollection dbs,
                    int nth,
                    string appname,
                    object value)

        {
            DBObjectCollection collection = new DBObjectCollection();


            // Returns null, not an empty collection, for a null value. The same string comparison
            // as in Nearest decides a match.
            if (value is null) { return null; }
            

            // find 
            foreach (DBObject db in dbs)
            {
                object val2 = db.Nth(nth, appname);

                if (val2 != null && val2.ToString() == value.ToString())
                    collection.Add(db);
            }

            return collection;
        }

        //Find Objects: 
        public static ObjectIdCollection Find(
                    ObjectIdCollection ids,
                    int nth,
                    string appname,
                    object value)

        {
            if (value is null) { return null; }

            ObjectIdCollection collection = new ObjectIdCollection();
            using (var tr = HostApplicationServices.WorkingDatabase.TransactionManager
                           .StartTransaction())
            {
                // find 
                foreach (ObjectId id in ids)
                {
                    try
                    {
                        // With openErased set to false, an erased object is not opened. Any
                        // resulting exception is caught below and the id is skipped.
                        DBObject db = tr.GetObject(id, OpenMode.ForRead, false);

                        if (db == null) { continue; }
                        object val2;
                        val2 = db.Nth(nth, appname);

                        if (val2 != null && val2.ToString() == value.ToString())
                            collection.Add(id);
                    }
                    catch { }
                }

                tr.Commit();
            }

            return collection;
        }



    
        /// <summary>
        /// Register app name in AutoCAD to use Extneded Drawing Data.
        /// </summary>
        /// <param name="regAppName">Your app name.</param>
        public static void RegisterApp(string regAppName)
        {
            // Works on the active document's database, while most other methods here use the
            // working database.
            Database acCurDb = Application.DocumentManager.MdiActiveDocument.Database;

            using (Transaction tr = Application
                .DocumentManager.MdiActiveDocument
                .Database.TransactionManager.StartTransaction())
            {
                // The table is opened for read first and upgraded only when the name is missing,
                // so an existing registration causes no write.
                RegAppTable regAppTbl = (RegAppTable)tr.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead, false);

                if (!regAppTbl.Has(regAppName)) // if not regisered in AutoCAD
                {
                    regAppTbl.UpgradeOpen();
                    RegAppTableRecord regAppTblRec = new RegAppTableRecord();
                    regAppTblRec.Name = regAppName;
                    regAppTbl.Add(regAppTblRec);
                    // Hands the new record to the transaction. Without this it would not be owned
                    // and saved with the drawing when the transaction commits.
                    tr.AddNewlyCreatedDBObject(regAppTblRec, true);
                }

                tr.Commit();
            }
        }
        /// <summary>
        /// Extneded Data Methodes 
        /// use this after the register-method
        /// to store or load the xdata-values in a drawing
        /// to be more flexity to add new Datas to the xdata-liste
        /// here is more "nth"-method, the nth=3 is the 4rd valve in the Xdata-liste
        /// </summary>
        /// <param name="appname">name of your app the xdata used</param>
        /// <param name="p">get the result</param>

        // get the Xdata-nth-value-Point of an object
        public static bool Nth(this ObjectId id, int nth, string appname, ref Point3d p)
        {
            bool result = false;

            // Any failure leaves p untouched and returns false. This covers missing XData, an
            // index past the end or an entry that is not a Point3d.
            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                try
                {
                    DBObject db = tr.GetObject(id, OpenMode.ForRead);
                    ResultBuffer XDataId = appname == null || appname == ""
                                    ? db.XData
                                    : db.GetXDataForApplication(appname);

                    TypedValue[] tv = XDataId.AsArray();
                    p = (Point3d)tv[nth].Value;
                    result = true;
                }
                catch { }
                tr.Commit();
            }
            return result;
        }

        // get the Xdata-nth-value of an object
        // nth=0 is the "appname' itself, use nth=0 to get the first value in the xdata-liste
        public static object Nth(this ObjectId id, int nth, string appname)
        {
            object result = null;
            // Opens the object through its own database, unlike the Find and Nearest overloads,
            // which use the working database.
            using (Transaction tr = id.Database.TransactionManager.StartTransaction())
            {
                DBObject db = tr.GetObject(id, OpenMode.ForRead);

                result = Nth(db, nth, appname);
                tr.Commit();
            }
            return result;
        }
        // get a type-result
        public static T Nth<T>(this ObjectId id, int nth, string appname, T def)
        {
            // A missing entry falls back to def. A present value is passed to Converts.Convert
            // together with def.
            object result = Nth(id, nth, appname);

            return result != null
                ? Converts.Convert(result, def)
                : def;
        }


        /// <summary>
        /// An empty or null appname reads the whole XData list across all applications. Otherwise
        /// only that application's section is read, so index positions depend on the choice.
        /// Returns null when there is no XData or when nth is past the end; for example, nth = 3 on
        /// a 3-entry buffer gives null.
        /// </summary>
        public static object Nth(this DBObject db, int nth, string appname)
        {

            ResultBuffer XDataId = appname == null || appname == ""
                                    ? db.XData
                                    : db.GetXDataForApplication(appname);

            if (XDataId != null)
            {
                TypedValue[] tv = XDataId.AsArray();
                if (tv.Length > nth)
                    return tv[nth].Value;
            }
            return null;
        }

        public static T Nth<T>(this DBObject db, int nth, string appname, T def)
        {
            object result = Nth(db, nth, appname);

            return result != null
                ? Converts.Convert(result, def)
                : def;
        }

        // get the Xdata(nth) as a ID
        public static ObjectId IDNth(this DBObject db, int nth, string appname = "")
        {
            // Stays ObjectId.Null when there is no XData or the index is out of range. Otherwise
            // it is whatever GetObjectId returns for the entry's string form.
            ObjectId result = ObjectId.Null;
            ResultBuffer XDataId = appname == null || appname == ""
                                    ? db.XData
                                    : db.GetXDataForApplication(appname);

            if (XDataId != null)
            {
                TypedValue[] typedValues = XDataId.AsArray();

                if (typedValues.Length > nth)
                    result = typedValues[nth].Value.ToString().GetObjectId();
            }
            return result;
        }
        public static ObjectId IDNth(this ObjectId id, int nth, string appname)
        {
            ObjectId result = ObjectId.Null;
            using (Transaction tr = id.Database.TransactionManager.StartTransaction())
            {
                DBObject db = tr.GetObject(id, OpenMode.ForRead);
                result = IDNth(db, nth, appname);
                tr.Commit();
            }
            return result;
        }
        // search for the Object in the Drawing from the xdata Objecit-ID 
        public static DBObjectCollection FindById(this DBObjectCollection dbs,
            int nth, string appname, ObjectId id)
        {

            DBObjectCollection collection = new();

            // A null id returns an empty collection at once, so objects whose entry also resolves
            // to null are never matched.
            if (id == ObjectId.Null) return collection;

            // find all ids 
            foreach (DBObject db in dbs)
            {
                ObjectId xid = IDNth(db, nth, appname);

                if (xid != ObjectId.Null && xid == id)
                    collection.Add(db);
            }
            return collection;
        }

        // search for the Object in the Drawing from the xdata Objecit-ID 
        public static DBObject FindFirst(this DBObjectCollection dbs,
            int nth, string appname, ObjectId id)
        {

            DBObject result = null;

            // Returns the first match in collection order and stops scanning there.
            if (id == ObjectId.Null) return result;

            // find all ids 
            foreach (DBObject db in dbs)
            {
                ObjectId xid = IDNth(db, nth, appname);

                if (xid != ObjectId.Null && xid == id)
                    return db;

            }
            return result;
        }

        //this methodfirst run the "register" - methode
        //this methode set the Xdata-value of an drawing
        //nth is the "nth-value" ' dont change it for other Information in the Xdata-liste
        public static void SetXdata(this ObjectId id,
                                    int nth,
                                    string appname,
                                    object defaultvalue)
        {
            try
            {

                var Database = HostApplicationServices.WorkingDatabase;
                using (var tr = Database.TransactionManager.StartTransaction())
                {
                    // The last argument opens the object even when it is on a locked layer.
                    DBObject db = tr.GetObject(id, OpenMode.ForWrite, false, true);
                    // Errors from the transaction or from opening the object are caught below and
                    // reported through EDs.Princ with the Xdata.Set prefix.
                    if (db != null)
                    {
                        SetXdata(db, nth, appname, defaultvalue);
                    }

                    tr.Commit();
                }
            }
            catch (Exception ex)
            {
                EDs.Princ("Xdata.Set: " + ex.Message);
            }
        }

        //this methodfirst run the "register" - methode
        //this methode set the Xdata-value of an drawing
        //nth is the "nth-value" ' dont change it for other Information in the Xdata-liste
        public static void SetXdata(this DBObject db,
                                    int nth,
                                    string appname,
                                    object defaultvalue)
        {
            try
            {
                // An empty appname takes the full XData list; any other name takes only that
                // application's section.
                var Xdata = appname != ""
                             ? db.GetXDataForApplication(appname)
                             : db.XData;

                // An object without XData is left unchanged, because this method replaces entries
                // and never creates them.
                if (Xdata == null) return;
                TypedValue[] tv = Xdata.AsArray();
                // The new value keeps the old entry's type code. With [1001 "APP", 1000 "old",
                // 1070 3], nth = 2 and a short 7 gives [1001 "APP", 1000 "old", 1070 7]. An nth
                // past the end throws, and the exception is reported below.
                tv[nth] = new TypedValue((int)tv[nth].TypeCode, defaultvalue);
                Xdata = new ResultBuffer(tv);
                // The object must already be open for write. The ObjectId overload opens it
                // ForWrite for this reason.
                db.XData = Xdata;

            }
            catch (Exception ex)
            {
                EDs.Princ("Xdata.Set: " + ex.Message);
            }
        }

        // searching the result with an type-filter
        public static Point3dCollection GetXdataPointCollection(
                            this DBObject db,
                            int nth,
                            string appname)
        {

            Point3dCollection collection = new();

            ResultBuffer XDataId = appname == null || appname == ""
                                    ? db.XData
                                    : db.GetXDataForApplication(appname);

            if (XDataId != null)
            {
                TypedValue[] typedValues = XDataId.AsArray();
                // Scans from nth to the end and keeps every entry with group code 1010, the XData
                // world-space point. Entries of other types in between are skipped.
                for (int i = nth; i < typedValues.Length; i++)
                    if (typedValues[i].TypeCode == 1010)
                        collection.Add((Point3d)typedValues[i].Value);
            }
            return collection;
        }
        // searching the result with an type-filter
        public static ObjectIdCollection GetXdataIDs(this DBObject db, int nth = 0, string appname = "")
        {
            ObjectIdCollection collection = new();
            ResultBuffer XDataId = appname == null || appname == ""
                                    ? db.XData
                                    : db.GetXDataForApplication(appname);

            if (XDataId != null)
            {
                TypedValue[] typedValues = XDataId.AsArray();
                // Every entry from nth onward is tried, including non-id entries. The appname
                // entry at 0 is tried too when nth is left at its default. Only results that are
                // not ObjectId.Null are kept.
                for (int i = nth; i < typedValues.Length; i++)
                {
                    ObjectId id = typedValues[i].Value.ToString().GetObjectId();
                    if (id != ObjectId.Null)
                        collection.Add(id);
                }
            }
            return collection;
        }

        // searching the result with an type-filter
        public static ObjectIdCollection GetIDs(this ResultBuffer rb, int nth = 0)
        {
            ObjectIdCollection collection = new();

            // A null buffer gives an empty collection. Otherwise this follows the same scan as
            // GetXdataIDs, but over a buffer the caller supplies.
            if (rb != null)
            {
                TypedValue[] typedValues = rb.AsArray();
                for (int i = nth; i < typedValues.Length; i++)
                {
                    ObjectId id = typedValues[i].Value.ToString().GetObjectId();
                    if (id != ObjectId.Null)
                        collection.Add(id);
                }
            }
            return collection;
        }
    }
}
