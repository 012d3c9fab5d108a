/*
 * Stores and reads Xrecords in AutoCAD databases, either in named dictionaries under the Named
 * Objects Dictionary or in per-object extension dictionaries. The named-dictionary methods each
 * start and commit their own transaction, and the two writers also lock the document. Most
 * extension-dictionary methods instead open objects through GetObject<T> in the caller's top
 * transaction, so they need one already running and leave committing to the caller; Check raises
 * their guard failures. The object-level SetXrecordData turns plain values into typed values, then
 * goes through GetOrCreateExtensionDictionary into the dictionary-level SetXrecordData, which
 * creates or overwrites the Xrecord.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

using System;
using System.Collections.Generic;

using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace lorlaVik.AutoCad
{

    public static class eXdata
    {
        /// <summary>
        /// Creates the named dictionary if it is absent and writes the values under key, replacing
        /// any entry already stored under that key.
        /// </summary>
        public static void SetXrecord(this Database db, string dictName, string key, params TypedValue[] values)
        {
            ResultBuffer rb = new ResultBuffer(values);
            // GetDocument yields null for a database not open in the editor, so the active
            // document's lock is used instead.
            Document doc = Application.DocumentManager.GetDocument(db) ?? Application.DocumentManager.MdiActiveDocument;
            // Writing from outside a command context needs the document lock; the lock is released
            // after the transaction is disposed.
            using (doc.LockDocument())
            {
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    DBDictionary nod = (DBDictionary)tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead);
                    DBDictionary dict;
                    if (nod.Contains(dictName))
                    {
                        // The existing dictionary is opened for write, including on a locked
                        // layer, because SetAt below modifies it.
                        dict = (DBDictionary)tr.GetObject(nod.GetAt(dictName), OpenMode.ForWrite, false, true);
                    }
                    else
                    {
                        dict = new DBDictionary();
                        // The Named Objects Dictionary was opened for read and must be writable
                        // before a new entry is added.
                        nod.UpgradeOpen();
                        nod.SetAt(dictName, dict);
                        // Registering the new object with the transaction is what makes it persist
                        // when the transaction commits.
                        tr.AddNewlyCreatedDBObject(dict, true);
                    }
                    Xrecord xRec = new Xrecord();
                    xRec.Data = rb;
                    dict.SetAt(key, xRec);
                    tr.AddNewlyCreatedDBObject(xRec, true);
                    // Without Commit the transaction aborts on dispose and nothing is saved.
                    tr.Commit();
                }
            }
        }
        /// <summary>
        /// Same steps as the Database overload, but always against the active document's database.
        /// </summary>
        public static void SetXrecord(string dictName, string key, params TypedValue[] values)
        {
            ResultBuffer rb = new ResultBuffer(values);
            Document doc = Application.DocumentManager.MdiActiveDocument;
            using (doc.LockDocument())
            {
                Database db = doc.Database;
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    DBDictionary nod = (DBDictionary)tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead);
                    DBDictionary dict;
                    if (nod.Contains(dictName))
                    {
                        dict = (DBDictionary)tr.GetObject(nod.GetAt(dictName), OpenMode.ForWrite, false, true);
                    }
                    else
                    {
                        dict = new DBDictionary();
                        nod.UpgradeOpen();
                        nod.SetAt(dictName, dict);
                        tr.AddNewlyCreatedDBObject(dict, true);
                    }
                    Xrecord xRec = new Xrecord();
                    xRec.Data = rb;
                    dict.SetAt(key, xRec);
                    tr.AddNewlyCreatedDBObject(xRec, true);
                    tr.Commit();
                }
            }
        }

        /// <summary>
        /// Returns null when the dictionary, the key or an Xrecord at that key is missing; the
        /// read-only transaction is not committed and simply aborts on dispose.
        /// </summary>
        public static ResultBuffer GetXrecord(string dictName, string key, Database dbs = null)
        {
            EDs.Princ(" GetXrecord dictName=" + dictName + " " + key + " " + dbs, "");
            Database db = dbs ?? Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                DBDictionary nod = (DBDictionary)tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead);
                if (!nod.Contains(dictName)) return null;
                // An entry under dictName that is not a DBDictionary is treated the same as a
                // missing one.
                if (!(tr.GetObject(nod.GetAt(dictName), OpenMode.ForRead) is DBDictionary dict) || !dict.Contains(key)) return null;
                if (!(tr.GetObject(dict.GetAt(key), OpenMode.ForRead) is Xrecord xRec)) return null;
                return xRec.Data;
            }
        }


        /// <summary>
        /// Builds one T per string value (type code 1000) in the Xrecord, filling it from that
        /// string through XmlIOs.ReadXML; values with other codes are skipped. T needs a public
        /// parameterless constructor for Activator.CreateInstance. The result is an empty list,
        /// never null, when nothing matches.
        /// </summary>
        public static List<T> GetXrecord<T>(string dictName, string key, Database dbs = null)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = dbs ?? doc.Database;
            List<T> vcmd = new List<T>();
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                DBDictionary nod = (DBDictionary)tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead);
                if (nod.Contains(dictName))
                    if (tr.GetObject(nod.GetAt(dictName), OpenMode.ForRead) is DBDictionary dict && dict.Contains(key))
                        if (tr.GetObject(dict.GetAt(key), OpenMode.ForRead) is Xrecord xRec)
                            if (xRec.Data != null)
                            {
                                foreach (TypedValue tv in xRec.Data.AsArray())
                                    if (tv.TypeCode == 1000)
                                    {
                                        T cmd = (T)Activator.CreateInstance(typeof(T));
                                        XmlIOs.ReadXML(cmd, tv.Value as string);
                                        vcmd.Add(cmd);
                                    }
                            }
                tr.Commit();
            }
            return vcmd;
        }
        /// <summary>
        /// A null database produces only the opening and closing messages; otherwise each Xrecord
        /// entry of dictName is passed to EDs.Princ between START and END markers keyed by its
        /// entry name.
        /// </summary>
        public static void ListXrecord(this Database db, string dictName = "MIVELIA")
        {
            EDs.Princ("\nListXrecord< db=" + db + " dictName=" + dictName, "");
            if (db != null)
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    DBDictionary nod = (DBDictionary)tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead);
                    if (dictName == "" || nod.Contains(dictName))
                        if (tr.GetObject(nod.GetAt(dictName), OpenMode.ForRead) is DBDictionary dict)
                            foreach (DBDictionaryEntry ent in dict)
                            {
                                // Entries that are not Xrecords are skipped.
                                if (!(tr.GetObject(ent.Value, OpenMode.ForRead) is Xrecord xRec)) continue;
                                EDs.Princ("=>>>>>>>>>>>>>>>>" + ent.Key + ".START");
                                EDs.Princ(xRec.Data);
                                EDs.Princ("=<<<<<<<<<<<<<<<<" + ent.Key + ".END");
                            }
                    tr.Commit();
                }
            EDs.Princ("ListXrecord> \n");
        }
        #region tu chuyen qua
        /// <exception cref="Autodesk.AutoCAD.Runtime.Exception">Thrown if <paramref name="condition"/> is not true.</exception>
        public static void Check(this ErrorStatus es, bool condition, string msg = null)
        {
            // Throws an AutoCAD exception carrying es only when condition is false, with msg when
            // one is given.
            if (!condition)
                if (msg == null) throw new Exception(es);
                else throw new Exception(es, msg);
        }
        /// <summary>
        /// Opens the object in the database's current top transaction instead of starting one, so
        /// the result is only valid while the caller's transaction is open; a null id or no running
        /// transaction throws through Check.
        /// </summary>
        public static T GetObject<T>(this ObjectId id, OpenMode mode = OpenMode.ForRead, bool openErased = false, bool forceOpenOnLockedLayer = false) where T : DBObject
        {
            Check(ErrorStatus.NullObjectId, !id.IsNull);
            Transaction tr = id.Database.TransactionManager.TopTransaction;
            Check(ErrorStatus.NoActiveTransactions, tr != null);
            // The cast throws InvalidCastException when the object is not a T.
            return (T)tr.GetObject(id, mode, openErased, forceOpenOnLockedLayer);
        }

        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static DBDictionary TryGetExtensionDictionary(this DBObject source)
        {
            Assert.IsNotNull(source, nameof(source));
            ObjectId extDictId = source.ExtensionDictionary;
            // ObjectId.Null means the object has no extension dictionary yet.
            if (extDictId == ObjectId.Null) { return null; }
            return extDictId.GetObject<DBDictionary>();
        }

        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static DBDictionary GetOrCreateExtensionDictionary(this DBObject source)
        {
            Assert.IsNotNull(source, nameof(source));
            if (source.ExtensionDictionary == ObjectId.Null)
            {
                // open in write mode is not required per documentation.
                try { source.UpgradeOpen(); }
                catch { }
                // Only reached when no extension dictionary exists, so existing ones are reused.
                source.CreateExtensionDictionary();
            }
            // Reopens through the top transaction, so this needs a transaction in progress.
            return source.ExtensionDictionary.GetObject<DBDictionary>();
        }

        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static ResultBuffer GetXDictionaryXrecordData(this DBObject source, string key)
        {
            Assert.IsNotNull(source, nameof(source));
            Assert.IsNotNullOrWhiteSpace(key, nameof(key));
            DBDictionary extDict = source.TryGetExtensionDictionary();
            if (extDict == null) { return null; }
            return extDict.GetXrecordData(key);
        }

        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static List<ResultBuffer> XrecordData(this DBObject source)
        {
            Assert.IsNotNull(source, nameof(source));
            DBDictionary extDict = source.TryGetExtensionDictionary();
            if (extDict == null) { return null; }
            return extDict.GetXrecordData();
        }
        /// <summary>
        /// Starts its own transaction, which GetObject&lt;T&gt; then uses as the top transaction,
        /// so no outer transaction is needed.
        /// </summary>
        public static List<ResultBuffer> XrecordData(this ObjectId source)
        {
            List<ResultBuffer> result = new List<ResultBuffer>();
            if (source != ObjectId.Null && source.Database != null)
            {
                using (Transaction trans = source.Database.TransactionManager.StartTransaction())
                {
                    DBObject entity = trans.GetObject(source, OpenMode.ForRead);
                    // This replaces the empty list, so the result is null when the object has no
                    // extension dictionary and empty only for a null id or database.
                    result = entity.XrecordData();
                    trans.Commit();
                }
            }
            return result;
        }

        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static void SetXrecordData(this DBObject e, object obj, params object[] objs)
        {
            // obj only supplies the key, which is its type name. For example, passing a miraDor
            // instance stores the data under "miraDor". Items in objs are appended in order and
            // nulls are skipped.
            ResultBuffer rb = new ResultBuffer();
            foreach (object o in objs)
                if (o != null)
                {
                    // Values of unlisted types fall through with code 1000, the ASCII-string code.
                    int tv = (int) DxfCode.ExtendedDataAsciiString;
                    // A ResultBuffer is spliced in value by value rather than nested.
                    if (o is ResultBuffer rb2)
                    {
                        TypedValue[] vals = rb2.AsArray();
                        foreach (TypedValue v in vals) rb.Add(v);
                    }
                    else if (o is ObjectId id)
                       rb.Add(new TypedValue((int) DxfCode.ExtendedDataHandle, id.Handle));
                    else 
                    {
                        // Maps string to 1000, int to 1071, double to 1040, Point3d to 1010 and
                        // Handle to 1005; an ObjectId above is stored as its Handle with 1005.
                        if (o is string) tv = (int) DxfCode.ExtendedDataAsciiString;
                        if (o is int) tv = (int) DxfCode.ExtendedDataInteger32;
                        if (o is double) tv = (int) DxfCode.ExtendedDataReal;
                        if (o is Point3d) tv = (int)DxfCode.ExtendedDataXCoordinate;
                        if (o is Handle) tv = (int) DxfCode.ExtendedDataHandle;
                        rb.Add(new TypedValue(tv, o));
                    }
                }
            // Writing twice with objects of the same type overwrites the earlier Xrecord.
            SetXDictionaryXrecordData(e, obj.GetType().Name, rb);
        }
        public static void SetXDictionaryXrecordData(this DBObject target, string key, params TypedValue[] values)
        {
            target.SetXDictionaryXrecordData(key, new ResultBuffer(values));
        }

        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static void SetXDictionaryXrecordData(this DBObject target, string key, ResultBuffer data)
        {
            Assert.IsNotNull(target, nameof(target));
            Assert.IsNotNullOrWhiteSpace(key, nameof(key));
            // Creates the extension dictionary when needed, then creates or overwrites the Xrecord
            // under key inside the caller's transaction.
            target.GetOrCreateExtensionDictionary().SetXrecordData(key, data);
        }

        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static ResultBuffer GetXrecordData(this DBDictionary dict, string key)
        {
            Assert.IsNotNull(dict, nameof(dict));
            if (!dict.Contains(key)) return null;
            // The indexer returns the entry as an object, so it is cast to ObjectId.
            ObjectId xrecId = (ObjectId)dict[key];
            return xrecId.GetObject<Xrecord>().Data;
        }

        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static List<ResultBuffer> GetXrecordData(this DBDictionary dict)
        {
            Assert.IsNotNull(dict, nameof(dict));
            List<ResultBuffer> b = new List<ResultBuffer>();
            // Collects the data of every entry in dictionary order; an empty dictionary gives an
            // empty list.
            foreach (DBDictionaryEntry enTry in dict)
                b.Add(enTry.Value.GetObject<Xrecord>().Data);
            return b;
        }
        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static void SetXrecordData(this DBDictionary dict, string key, params TypedValue[] values)
        {
            dict.SetXrecordData(key, new ResultBuffer(values));
        }

        /// <exception cref="System.ArgumentException">Thrown if either parameter is <c>null</c>.</exception>
        public static void SetXrecordData(this DBDictionary dict, string key, ResultBuffer data)
        {
            Assert.IsNotNull(dict, nameof(dict));
            Assert.IsNotNullOrWhiteSpace(key, nameof(key));
            Xrecord xrec;
            if (dict.Contains(key))
            {
                // An existing Xrecord is reopened for write, even on a locked layer, and its data
                // is replaced in place.
                xrec = ((ObjectId)dict[key]).GetObject<Xrecord>(OpenMode.ForWrite, false, true);
            }
            else
            {
                // A new entry needs the dictionary writable, and the new Xrecord must be added to
                // the top transaction to persist.
                dict.UpgradeOpen();
                xrec = new Xrecord();
                dict.SetAt(key, xrec);
                dict.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(xrec, true);
            }
            // Assigning Data replaces the Xrecord's whole content rather than appending.
            xrec.Data = data;
        }
        #endregion
    }
}
