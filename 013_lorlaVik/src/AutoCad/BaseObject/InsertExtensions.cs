/*
 * Turns lists of ObjectIds into Insert objects by opening each id in a transaction and keeping
 * only BlockReferences. Each overload without a Transaction starts one on the database of the
 * first id, hands the work to the overload that takes a Transaction, then commits. The generic
 * forms build each T through its constructor that takes a BlockReference.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject
{
    public static class InsertExtensions
    {
        public static List<Insert> ReadInserts(this List<ObjectId> ids, OpenMode om = OpenMode.ForRead)
        {
            List<Insert> res = new List<Insert>();
            // ids[0] supplies the database, so an empty list throws here instead of returning an
            // empty result.
            using (Transaction tr = ids[0].Database.TransactionManager.StartTransaction())
            {
                res = ReadInserts(ids, tr, om);
                tr.Commit();
            }
            return res;
        }

        public static List<Insert> ReadInserts(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead)
        {
            List<Insert> res = new List<Insert>();
            foreach (ObjectId id in ids)
            {
                // Ids that open to any other object type are skipped silently, so the result can
                // be shorter than ids.
                if (tr.GetObject(id, om) is BlockReference br)
                    res.Add(new Insert(br));
            }
            return res;
        }

        public static List<T> ReadInserts<T>(this List<ObjectId> ids, OpenMode om = OpenMode.ForRead) where T : Insert
        {
            List<T> res = new List<T>();
            using (Transaction tr = ids[0].Database.TransactionManager.StartTransaction())
            {
                res = ReadInserts<T>(ids, tr, om);
                tr.Commit();
            }
            return res;
        }

        public static List<T> ReadInserts<T>(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead) where T : Insert
        {
            List<T> res = new List<T>();
            foreach (ObjectId id in ids)
            {
                if (tr.GetObject(id, om) is BlockReference br)
                    res.Add(System.Activator.CreateInstance(typeof(T), br) as T);
            }
            return res;
        }
    }
}
