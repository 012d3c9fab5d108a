/*
 * Moves objects between memory and the drawing database and changes how they show on screen, by
 * ObjectId. The ToDatabase overloads append entities to model space or to a given or current space
 * record and register them with a transaction. ToDBS opens ids into DBObjects, either in the
 * caller's transaction, which stays open, or in a local one committed before returning. Objects
 * from a local transaction are no longer open once it is disposed. The highlight and visibility
 * helpers use a passed transaction when there is one; otherwise the ObjectId overloads start a
 * local one and the collection overloads always start their own, committing it when done.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace lorlaVik.AutoCad;

public static class SS
{
    /// <summary>
    /// This appends to model space but does not call AddNewlyCreatedDBObject, so the caller must
    /// register the object with tr. A new object has no Database yet, so the working database is
    /// used.
    /// </summary>
    public static ObjectId ToDatabase(this DBObject o, Transaction tr)
    {
        BlockTable bt = tr.GetObject((o.Database ?? HostApplicationServices.WorkingDatabase).BlockTableId, OpenMode.ForWrite) as BlockTable;
        BlockTableRecord psr = tr.GetObject(bt[BlockTableRecord.ModelSpace], OpenMode.ForWrite) as BlockTableRecord;

        return psr.AppendEntity(o as Entity);
    }
    /// <summary>
    /// The working database is switched to db for the append and set back to its previous value
    /// afterwards.
    /// </summary>
    public static ObjectId ToDatabase(this DBObject o, Transaction tr, Database db)
    {
        Database database = HostApplicationServices.WorkingDatabase;
        HostApplicationServices.WorkingDatabase = db;
        BlockTable bt = tr.GetObject(db.BlockTableId,
                                           OpenMode.ForRead) as BlockTable;
        BlockTableRecord btr = tr.GetObject(bt[BlockTableRecord.ModelSpace],
                                           OpenMode.ForWrite) as BlockTableRecord;

        var id = btr.AppendEntity(o as Entity);
        tr.AddNewlyCreatedDBObject(o as Entity, true);
        HostApplicationServices.WorkingDatabase = database;
        return id;
    }
    /// <summary>
    /// Uses a single local transaction: the object is appended, then registered, then committed.
    /// </summary>
    public static ObjectId ToDatabase(this DBObject o)
    {
        var db = HostApplicationServices.WorkingDatabase;
        using var tr = db.TransactionManager.StartTransaction();
        var id = o.ToDatabase(tr);
        tr.AddNewlyCreatedDBObject(o, true);
        tr.Commit();
        return id;
    }
    /// <summary>
    /// All items share one transaction and are appended to model space in list order. The ids come
    /// back in that same order.
    /// </summary>
    public static ObjectIdCollection ToDatabase<T>(this List<T> dbs)
        where T : DBObject
    {
        ObjectIdCollection ids = new ObjectIdCollection();
        var db = HostApplicationServices.WorkingDatabase;
        using var tr = db.TransactionManager.StartTransaction();
        BlockTable bt = tr.GetObject(db.BlockTableId,
                                           OpenMode.ForRead) as BlockTable;
        BlockTableRecord btr = tr.GetObject(bt[BlockTableRecord.ModelSpace],
                                           OpenMode.ForWrite) as BlockTableRecord;

        foreach (T ent in dbs)
        {
            ObjectId id = btr.AppendEntity(ent as Entity);
            tr.AddNewlyCreatedDBObject(ent, true);
            ids.Add(id);

        }
        tr.Commit();
        return ids;
    }
    public static ObjectIdCollection ToDatabase(this DBObjectCollection dbs)
    {
        ObjectIdCollection ids = new ObjectIdCollection();
        Database database = HostApplicationServices.WorkingDatabase;
        using Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction();
        BlockTable bt = tr.GetObject(database.BlockTableId,
                                           OpenMode.ForRead) as BlockTable;
        BlockTableRecord btr = tr.GetObject(bt[BlockTableRecord.ModelSpace],
                                           OpenMode.ForWrite) as BlockTableRecord;

        foreach (DBObject ent in dbs)
        {
            ObjectId id = btr.AppendEntity(ent as Entity);
            tr.AddNewlyCreatedDBObject(ent, true);
            ids.Add(id);
        }
        tr.Commit();
        return ids;
    }
    /// <summary>
    /// A null btr means the current space record is used, opened through getobject for each item.
    /// </summary>
    public static ObjectIdCollection ToDatabase<T>(this List<T> dbs, Transaction tr, BlockTableRecord btr)
        where T : DBObject
    {
        var ids = new ObjectIdCollection();
        using var own = tr == null ? HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction() : null;
        foreach (T ent in dbs)
        {
            // A null transaction is replaced by a single local transaction for all items, committed
            // at the end.
            ObjectId id = (btr ?? HostApplicationServices.WorkingDatabase.CurrentSpaceId.getobject() as BlockTableRecord).AppendEntity(ent as Entity);
            (tr ?? own)
                .AddNewlyCreatedDBObject(ent, true);
            ids.Add(id);
        }
        own?.Commit();
        return ids;
    }
    
    public static ObjectIdCollection ToDatabase(this DBObjectCollection dbs, Transaction tr, BlockTableRecord btr)
    {
        var ids = new ObjectIdCollection();
        using var own = tr == null ? HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction() : null;
        foreach (DBObject ent in dbs)
        {
            ObjectId id = (btr ?? HostApplicationServices.WorkingDatabase.CurrentSpaceId.getobject() as BlockTableRecord).AppendEntity(ent as Entity);
            (tr ?? own)
                .AddNewlyCreatedDBObject(ent, true);
            ids.Add(id);
        }
        own?.Commit();
        return ids;
    }
    
    /// <summary>
    /// A null or empty selection returns an empty collection without starting a transaction.
    /// Otherwise the objects are read in a local transaction that is committed.
    /// </summary>
    public static DBObjectCollection ToDBS(this SelectionSet? ss, OpenMode om = OpenMode.ForRead)
    {
        var dbs = new DBObjectCollection();
        if (ss == null || ss.Count == 0) return dbs;
        using var tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction();
        var idArray = ss.GetObjectIds();
        var ids = new ObjectIdCollection(ss.GetObjectIds());
        for (int i = 0; i < idArray.Length; i++)
            dbs.Add(tr.GetObject(ids[i], om));
        tr.Commit();
        return dbs;
    }
    /// <summary>
    /// The caller's transaction is used and is neither committed nor disposed here.
    /// </summary>
    public static DBObjectCollection ToDBS(this SelectionSet? ss, Transaction tr, OpenMode om = OpenMode.ForRead)
    {
        var dbs = new DBObjectCollection();
        if (ss == null || ss.Count == 0) return dbs;
        var idArray = ss.GetObjectIds();
        var ids = new ObjectIdCollection(ss.GetObjectIds());
        for (int i = 0; i < idArray.Length; i++)
            dbs.Add(tr.GetObject(ids[i], om));
        return dbs;
    }
    public static DBObjectCollection ToDBS(this ObjectIdCollection ids, OpenMode om = OpenMode.ForRead)
    {
        var dbs = new DBObjectCollection();
        if (ids == null || ids.Count == 0) return dbs;
        var db = HostApplicationServices.WorkingDatabase;
        using var tr = db.TransactionManager.StartTransaction();
        var idArray = ids.Cast<ObjectId>().ToArray();
        for (var i = 0; i < idArray.Length; i++)
            dbs.Add(tr.GetObject(idArray[i], om));
        tr.Commit();
        return dbs;
    }
    /// <summary>
    /// Cast&lt;T&gt; throws InvalidCastException when an opened object is not a T.
    /// </summary>
    public static List<T> ToDBS<T>(this Transaction tr, List<ObjectId> ids, OpenMode om = OpenMode.ForRead)
        where T : DBObject
    => ids.Select(id => tr.GetObject(id, om)).Cast<T>().ToList();

    /// <summary>
    /// This resolves to the IEnumerable overload below with no predicate, and then applies its own
    /// predicate; a null predicate keeps every object.
    /// </summary>
    public static List<T> ToDBSabc<T>(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead, Func<T, bool>? predicate = null)
        where T : DBObject
        => ids.ToDBS<T>(tr,om).Where(o => predicate == null ? true : predicate(o)).ToList();
    public static List<T> ToDBS<T>(this IEnumerable<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead, Func<T, bool>? predicate = null)
        where T : DBObject
        => tr.ToDBS<T>(ids.ToList(), om).Where(o => predicate == null ? true : predicate(o)).ToList();

    public static DBObjectCollection ToDBS(this Transaction tr, ObjectIdCollection ids, OpenMode om = OpenMode.ForRead)
    {
        var dbs = new DBObjectCollection();
        foreach (ObjectId id in ids)
            dbs.Add(tr.GetObject(id, om));
        return dbs;
    }

    public static DBObjectCollection ToDBS(this ObjectIdCollection ids, Transaction tr, OpenMode om = OpenMode.ForRead)
        => tr.ToDBS(ids, om);

    /// <summary>
    /// Both outputs are replaced. Non-block objects go into dbs as opened, not cloned, while block
    /// references and their attributes are cloned. atrss gets one entry only for each block
    /// reference, so its indexes line up with dbs only when every id is a block reference.
    /// </summary>
    public static void CloneBlocks(ObjectIdCollection ids, ref DBObjectCollection dbs, ref List<List<AttributeReference>> atrss)
    {
        dbs = new DBObjectCollection();
        atrss = new List<List<AttributeReference>>();

        foreach (ObjectId id in ids)
        {
            if (id.IsNull) continue;
            var type = id.CLSName();
            if (type != "AcDbBlockReference")
            {
                dbs.Add(id.getobject());
                continue;
            }

            var br = (id.getobject() as BlockReference).Clone() as BlockReference;
            var ats = new List<AttributeReference>();
            foreach (ObjectId bid in br.GetId())
            {
                // Attribute definitions are skipped; every other id from br.GetId() is cloned as
                // an AttributeReference.
                if (bid.CLSName() == "AcDbAttributeDefinition")
                    continue;
                ats.Add(bid.getobject().Clone() as AttributeReference);
            }

            dbs.Add(br);
            atrss.Add(ats);
        }

    }

    public static void Hightlight(this ObjectId id, Transaction? tr = null)
    {
        // When tr is passed in, it is used as is and left open for the caller; otherwise a
        // local transaction is started, committed and disposed here.
        using var own = tr == null ? id.Database.TransactionManager.StartOpenCloseTransaction() : null;
        var tr1 = tr ?? own;
        var ent = tr1.GetObject(id, OpenMode.ForRead);
        // Objects that are not entities are opened and then left alone.
        if (ent is Entity)
            ((Entity)ent).Highlight();
        own?.Commit();
    }
    /// <summary>
    /// The List overloads wrap the ids in an ObjectIdCollection and call the collection versions.
    /// </summary>
    public static void Hightlight(this List<ObjectId> ids) => new ObjectIdCollection(ids.ToArray()).Hightlight();
    public static void UnHighlight(this List<ObjectId> ids) => new ObjectIdCollection(ids.ToArray()).UnHighlight();

    /// <summary>
    /// Each id is cast straight to Entity, so an id of a non-entity throws InvalidCastException.
    /// </summary>
    public static void Hightlight(this ObjectIdCollection ids)
    {
        using Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction();
        foreach (ObjectId id in ids)
        {
            Entity ent = (Entity)tr.GetObject(id, OpenMode.ForRead);
            ent.Highlight();
        }
        tr.Commit();
    }
    public static void UnHighlight(this ObjectIdCollection ids)
    {
        using Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction();
        foreach (ObjectId id in ids)
        {
            Entity ent = (Entity)tr.GetObject(id, OpenMode.ForRead);
            ent.Unhighlight();
        }
        tr.Commit();
    }

    /// <summary>
    /// Works like Hightlight: a passed transaction is used as is, otherwise a local open-close
    /// transaction is committed here.
    /// </summary>
    public static void UnHightlight(this ObjectId id, Transaction? tr = null)
    {
        using var own = tr == null ? id.Database.TransactionManager.StartOpenCloseTransaction() : null;
        var tr1 = tr ?? own;
        var ent = tr1.GetObject(id, OpenMode.ForRead);
        if (ent is Entity)
            ((Entity)ent).Unhighlight();
        own?.Commit();
    }

    /// <summary>
    /// The default false hides the entity, so a call with no argument makes it invisible.
    /// </summary>
    public static void Visible(this ObjectId id, bool visible = false)
    {
        using Transaction tr = id.Database.TransactionManager.StartTransaction();

        Entity ent = (Entity)tr.GetObject(id, OpenMode.ForWrite);

        ent.Visible = visible;

        tr.Commit();
    }
    /// <summary>
    /// All ids are opened for write in one transaction of the working database and committed
    /// together.
    /// </summary>
    public static void Visible(this ObjectIdCollection ids, bool visible = false)
    {
        Database db = HostApplicationServices.WorkingDatabase;
        using var tr = db.TransactionManager.StartTransaction();

        foreach (ObjectId id in ids)
        {
            Entity ent = tr.GetObject(id, OpenMode.ForWrite) as Entity;

            ent.Visible = visible;
        }
        tr.Commit();
    }
}
