/*
 * Extension helpers for AutoCAD database objects: they filter, copy, erase, move, measure and edit
 * text across DBObjectCollection, generic lists, ObjectId lists and selection results. Most
 * helpers turn a DBObjectCollection into a DBObject array or list first, then filter by type with
 * `is T` and Cast, and hand the result back as a new list or collection. Id-based helpers open the
 * objects in a transaction, either one they start or one the caller passes in. Geometry helpers
 * apply Matrix3d transforms to every item in place, and the extents helpers merge the bounds of
 * each entity that has any.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public static class DBObjectCollectionExtensions
    {
        /// <summary>
        /// Erases only objects that already live in a database; in-memory objects whose ObjectId is
        /// Null are skipped rather than erased.
        /// </summary>
        public static void Erase<T>(this IEnumerable<T> ss) where T : DBObject
        {
            foreach (var item in ss)
                if (item.ObjectId != ObjectId.Null)
                    item.Erase(true);
        }
        public static void Erase(this DBObjectCollection dbs)
        {
            foreach (DBObject item in dbs)
                if (item.ObjectId != ObjectId.Null)
                    item.Erase(true);
        }
        /// <summary>
        /// Removes each given object from the collection in turn; the objects themselves are left
        /// untouched.
        /// </summary>
        public static void Remove<T>(this DBObjectCollection dbs, IEnumerable<T> ss) where T : DBObject
        {
            foreach (var item in ss)
                dbs.Remove(item);
        }
        public static void Remove<T>(this DBObjectCollection dbs, params T[] ss) where T : DBObject
        {
            foreach (T item in ss)
                dbs.Remove(item);
        }
        /// <summary>
        /// The index passed to the predicate counts within the items already filtered to TSource,
        /// not positions in the original collection; with [line, text, line] and TSource Line, the
        /// two lines get indexes 0 and 1.
        /// </summary>
        public static IEnumerable<TSource> Where<TSource>(this DBObjectCollection dbs, Func<TSource, Int32, Boolean> predicate)
        {
            DBObject[] values = dbs.ToArray();
            var q = values.OfType<TSource>();
            return q.Where(predicate);
        }
        /// <summary>
        /// Copies to an array before filtering, so the returned list is separate from the source
        /// list; a null predicate returns every item of type T.
        /// </summary>
        public static List<T> Where<T>(this List<DBObject> dbs, Func<T, Boolean> predicate = null)
        {
            if (predicate == null)
                return dbs.ToArray().Where(x => x is T).Cast<T>().ToList();
            return dbs.ToArray().Where(x => x is T).Cast<T>().Where(predicate).ToList();
        }
        public static List<T> Where<T>(this List<Entity> dbs, Func<T, Boolean> predicate = null)
        {
            if (predicate == null)
                return dbs.ToArray().Where(x => x is T).Cast<T>().ToList();
            return dbs.ToArray().Where(x => x is T).Cast<T>().Where(predicate).ToList();
        }
        public static List<T> Where<T>(this List<Curve> dbs, Func<T, Boolean> predicate = null)
        {
            if (predicate == null)
                return dbs.ToArray().Where(x => x is T).Cast<T>().ToList();
            return dbs.ToArray().Where(x => x is T).Cast<T>().Where(predicate).ToList();
        }
        /// <summary>
        /// Returns default(T) when no item is of type T or none passes the predicate.
        /// </summary>
        public static T FirstOrDefault<T>(this List<DBObject> dbs, Func<T, Boolean> predicate = null)
        {
            var ps = dbs.ToArray().Where(x => x is T).Cast<T>();
            if (predicate == null)
                return ps.FirstOrDefault();
            return ps.FirstOrDefault(predicate);
        }
        public static T FirstOrDefault<T>(this List<Entity> dbs, Func<T, Boolean> predicate = null)
        {
            var ps = dbs.ToArray().Where(x => x is T).Cast<T>();
            if (predicate == null)
                return ps.FirstOrDefault();
            return ps.FirstOrDefault(predicate);
        }
        public static T FirstOrDefault<T>(this List<Curve> dbs, Func<T, Boolean> predicate = null)
        {
            var ps = dbs.ToArray().Where(x => x is T).Cast<T>();
            if (predicate == null)
                return ps.FirstOrDefault();
            return ps.FirstOrDefault(predicate);
        }
        public static T FirstOrDefault<T>(this DBObjectCollection dbs, Func<T, Boolean> predicate = null)
        {
            var ps = dbs.ToArray().Where(x => x is T).Cast<T>();
            if (predicate == null)
                return ps.FirstOrDefault();
            return ps.FirstOrDefault(predicate);
        }
        /// <summary>
        /// Without a predicate this returns the first stored item whatever its type, or null when
        /// the collection is empty.
        /// </summary>
        public static DBObject FirstOrDefault(this DBObjectCollection dbs, Func<object, Boolean> predicate = null)
        {
            if (predicate == null)
                return dbs.Count > 0 ? dbs[0] : null;
            return dbs.ToArray().FirstOrDefault(predicate) as DBObject;
        }
        public static T FirstOrDefault<T>(this DBObjectCollection dbs)
        {
            return dbs.ToArray().Where(x => x is T).Cast<T>().FirstOrDefault();
        }
        /// <summary>
        /// Restricted to DBObject subtypes and built on ToList&lt;T&gt;, so the type filter runs
        /// before the predicate.
        /// </summary>
        public static List<T> Where<T>(this DBObjectCollection dbs, Func<T, Boolean> predicate = null) where T : DBObject
        {
            if (predicate == null)
                return dbs.ToList<T>();
            return dbs.ToList<T>().Where(predicate).ToList();
        }
        /// <summary>
        /// Compares runtime types exactly, so subclasses are not matched; passing typeof(Curve)
        /// returns nothing for a collection of Line objects.
        /// </summary>
        public static DBObjectCollection Where(this DBObjectCollection dbs, Type tp)
        {
            return dbs.ToArray().Where(x => x.GetType() == tp).ToCollection();
        }
        /// <summary>
        /// Only DBText items are changed; every string in strs is handed to the string Replace
        /// extension.
        /// </summary>
        public static void Replace(this DBObjectCollection dbs, params string[] strs)
        {
            foreach (var item in dbs)
            {
                if (item is DBText dx)
                {
                    dx.TextString = dx.TextString.Replace(strs);
                }
            }
        }
        /// <summary>
        /// Reads strs as find/replace pairs applied in order; a trailing odd string is ignored, so
        /// {"a","b","c"} runs only i=0 and replaces "a" with "b".
        /// </summary>
        public static void Replace<T>(this List<T> dbs, params string[] strs) where T : DBText
        {
            foreach (var item in dbs)
            {
                if (item is DBText dx)
                {
                    var txt = dx.TextString;
                    for (int i = 0; i < strs.Length - 1; i += 2)
                    {
                        txt = txt.Replace(strs[i], strs[i + 1]);
                    }
                    dx.TextString = txt;
                }
            }
        }
        public static void ReplaceIgnoreCase<T>(this List<T> dbs, params string[] strs) where T : DBText
        {
            foreach (var item in dbs)
            {
                if (item is DBText dx)
                {
                    dx.TextString = dx.TextString.ReplaceIgnoreCase(strs);
                }
            }
        }
        /// <summary>
        /// Swaps two strings through a temporary token: with txt1 "A", txt2 "B" and text "AB", the
        /// three passes give token+"B", then token+"A", then "BA". Without the token the second
        /// pass would also turn the first pass's results back.
        /// </summary>
        public static void SwapTextstring(this DBObjectCollection dbs, string txt1, string txt2)
        {
            dbs.Replace(txt1, "SWApTextDBS123");
            dbs.Replace(txt2, txt1);
            dbs.Replace("SWApTextDBS123", txt2);
        }

        /// <summary>
        /// Returns 0 when the object has no bounds; otherwise the Y span of its extents.
        /// </summary>
        public static double Height(this DBObject d)
        {
            if (d.Bounds.HasValue == false) return 0;
            return d.Bounds.Value.MaxPoint.Y - d.Bounds.Value.MinPoint.Y;
        }
        public static double Width(this DBObject d)
        {
            if (d.Bounds.HasValue == false) return 0;
            return d.Bounds.Value.MaxPoint.X - d.Bounds.Value.MinPoint.X;
        }

        /// <summary>
        /// Makes four copies and returns their ids in the order added: a clone moved by m3d; a
        /// clone moved by mflip then m3d; the original, moved by mflip025 and then cloned, with
        /// that clone moved by mflip and m3d; and finally the original itself moved by m3d. Because
        /// du is changed by mflip025 before the third clone, both the third and fourth results
        /// include that step. A non-Entity gives an empty collection.
        /// </summary>
        public static ObjectIdCollection Mirror(this DBObject d, Matrix3d m3d, Matrix3d mflip, Matrix3d mflip025)
        {
            var ids = new ObjectIdCollection();
            if (d is Entity du)
            {
                Entity dx = du.Clone() as Entity;
                dx.TransformBy(m3d);
                ids.Add(dx.ToDatabase());

                dx = du.Clone() as Entity;
                dx.TransformBy(mflip);
                dx.TransformBy(m3d);
                ids.Add(dx.ToDatabase());

                du.TransformBy(mflip025);
                dx = du.Clone() as Entity;
                dx.TransformBy(mflip);
                dx.TransformBy(m3d);
                ids.Add(dx.ToDatabase());

                du.TransformBy(m3d);
                ids.Add(du.ToDatabase());
            }
            return ids;
        }
        /// <summary>
        /// The clone is taken before du is transformed, so dx starts as the unmoved copy; note the
        /// matrix order is (mflip, m3d), the reverse of the overload above.
        /// </summary>
        public static ObjectIdCollection Mirror(this DBObject d, Matrix3d mflip, Matrix3d m3d)
        {
            var ids = new ObjectIdCollection();
            if (d is Entity du)
            {
                Entity dx = du.Clone() as Entity;
                du.TransformBy(m3d);
                ids.Add(du.ToDatabase());

                dx.TransformBy(mflip);
                dx.TransformBy(m3d);
                ids.Add(dx.ToDatabase());
            }
            return ids;
        }
        /// <summary>
        /// Builds unbounded Line3d objects through each point pair and returns only the first
        /// intersection point, so the two lines are expected to cross.
        /// </summary>
        public static Point3d Intersect(Point3d p1, Point3d p2, Point3d p3, Point3d p4)
        {
            Line3d lin1 = new Line3d(p1, p2);
            Line3d lin2 = new Line3d(p3, p4);
            return lin1.IntersectWith(lin2)[0];
        }
        /// <summary>
        /// Empty input gives a new empty collection; otherwise the items go in through the params
        /// Add overload below, which keeps null entries.
        /// </summary>
        public static DBObjectCollection ToCollection(this IEnumerable<DBObject> dbs)
        {
            if (dbs.Count() <= 0) return new DBObjectCollection();

            DBObjectCollection dbs0 = new DBObjectCollection();
            dbs0.Add(dbs.ToArray());
            return dbs0;
        }

        /// <summary>
        /// Reads the last element by index, so the collection must hold at least one item.
        /// </summary>
        public static DBObject LastOrDefault(this DBObjectCollection dbs)
        {
            return dbs[dbs.Count - 1];
        }

        /// <summary>
        /// Any axis left out defaults to 0; the vector overload then skips shifts shorter than
        /// 1e-8.
        /// </summary>
        public static void Move(this DBObjectCollection dbs, double x, double y = 0, double z = 0)
        {
            var p1 = new Vector3d(x, y, z);
            dbs.Move(p1);
        }
        public static void Move(this DBObjectCollection dbs, Point3d p1, Point3d p2)
        {
            var vec = p1.GetVectorTo(p2);
            if (vec.Length < 1.0e-8) return;
            dbs.TransformBy(Matrix3d.Displacement(vec));
        }
        public static void Move(this DBObjectCollection dbs, Vector3d v3d)
        {
            if (v3d.Length < 1.0e-8) return;
            dbs.TransformBy(Matrix3d.Displacement(v3d));
        }
        /// <summary>
        /// Treats the point as a vector from the origin, so Move(new Point3d(5,0,0)) shifts
        /// everything 5 units in X; unlike the other overloads there is no zero-length check.
        /// </summary>
        public static void Move(this DBObjectCollection dbs, Point3d v3d)
        {
            dbs.TransformBy(Matrix3d.Displacement(v3d.GetAsVector()));
        }
        /// <summary>
        /// Rotates about the Z axis through pt; Matrix3d.Rotation takes the angle in radians.
        /// </summary>
        public static void Rotate(this DBObjectCollection dbs, Point3d pt, double angle)
        {
            EDs.Princ("Rotate dsf fed: angle= "+angle.ToString(), "");
            dbs.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, pt));
        }
        /// <summary>
        /// The typed foreach casts every item to Entity, so a non-Entity item throws
        /// InvalidCastException.
        /// </summary>
        public static void TransformBy(this DBObjectCollection dbs, Matrix3d m3d)
        {
            foreach (Entity Item in dbs)
                Item.TransformBy(m3d);
        }
        public static void SetLayer(this DBObjectCollection dbs, string la)
        {
            foreach (Entity item in dbs)
                item.SetLayer(la);
        }
        /// <summary>
        /// Each clone is a new in-memory object that is not added to any database; the input
        /// collection is unchanged.
        /// </summary>
        public static DBObjectCollection Clone(this DBObjectCollection dbs)
        {
            DBObjectCollection rtdbs = new DBObjectCollection();
            foreach (DBObject item in dbs)
                rtdbs.Add(item.Clone() as DBObject);
            return rtdbs;
        }


        /// <summary>
        /// A null selection set gives an empty id collection instead of throwing.
        /// </summary>
        public static ObjectIdCollection IDS(this SelectionSet ss)
        {
            if (ss == null)
                return new ObjectIdCollection();

            return new ObjectIdCollection(ss.GetObjectIds());
        }

        /// <summary>
        /// Covers both a null result and a result whose Value is null, such as a selection that
        /// yielded no set.
        /// </summary>
        public static ObjectIdCollection IDS(this PromptSelectionResult ss)
        {

            if (ss == null || ss.Value == null)
                return new ObjectIdCollection();

            return new ObjectIdCollection(ss.Value.GetObjectIds());
        }

        /// <summary>
        /// Adds every argument as given, including nulls; the IEnumerable overload below filters
        /// nulls out.
        /// </summary>
        public static void Add(this DBObjectCollection dbs, params DBObject[] prs)
        {
            foreach (DBObject item in prs)
                dbs.Add(item);
        }
        public static void Add(this DBObjectCollection dbs, IEnumerable<DBObject> prs)
        {
            foreach (var item in prs)
                if (item != null)
                    dbs.Add(item);
        }
        public static void Add(this DBObjectCollection dbs, DBObjectCollection dbs0)
        {
            foreach (DBObject item in dbs0)
                dbs.Add(item);
        }

        /// <summary>
        /// Opens every id in a transaction on the first id's database, so all ids must belong to
        /// that database. The first bounded entity sets rt and later ones are merged in, so the
        /// empty starting value never joins the union; with no bounded entity the default Extents3d
        /// is returned.
        /// </summary>
        public static Extents3d GetExtents(this List<ObjectId> ids)
        {
            if (ids.Count == 0 || ids[0].Database == null)
                return new Extents3d();
            Extents3d rt = new Extents3d();
            bool first = true;
            using (Transaction tr = ids[0].Database.TransactionManager.StartTransaction())
            {
                foreach (var item in ids)
                {
                    var ent = tr.GetObject(item, OpenMode.ForRead) as Entity;
                    if (ent == null || ent.Bounds.HasValue == false) continue;
                    if (first) { rt = ent.Bounds.Value; first = false; }
                    else rt.AddExtents(ent.Bounds.Value);
                }
                tr.Commit();
            }
            return rt;
        }

        /// <summary>
        /// Null, disposed and unbounded entities are skipped, and any exception from one entity is
        /// swallowed so the remaining entities are still measured.
        /// </summary>
        public static Extents3d GetExtents(this IEnumerable<Entity> dbs)
        {
            Extents3d rt = new Extents3d();
            bool first = true;
            foreach (Entity item in dbs)
            {
                if (item == null) continue;
                try
                {
                    if (item.IsDisposed || item.Bounds.HasValue == false)
                        continue;

                    if (item.Bounds.HasValue)
                    {
                        if (first) { rt = item.Bounds.Value; first = false; }
                        else rt.AddExtents(item.Bounds.Value);
                    }
                    else
                    {
                        if (item is BlockReference blk)
                        {
                           var col = blk.Explode().ToList<Entity>();
                           if(col.Count > 0) rt.AddExtents(col.GetExtents());
                        }
                        
                    }
                }
                catch
                {

                }
            }
            return rt;
        }
        /// <summary>
        /// An entity is left out only when its runtime type exactly equals one of excepts; a null
        /// or empty excepts array excludes nothing.
        /// </summary>
        public static Extents3d GetExtents(this DBObjectCollection dbs, params Type[] excepts)
        {
            Extents3d rt = new Extents3d();
            bool first = true;
            foreach (DBObject item in dbs)
            {
                try
                {
                    if (item is Entity ent && ent.Bounds.HasValue && (excepts == null || excepts.Length == 0 || excepts.Contains(ent.GetType()) == false))
                    {
                        if (first) { rt = ent.Bounds.Value; first = false; }
                        else rt.AddExtents(ent.Bounds.Value);
                    }

                }
                catch
                {

                }
            }
            return rt;
        }


        /// <summary>
        /// Every item must be a Curve because of the typed foreach; duplicate removal runs on the
        /// merged points before RemoveStraight.
        /// </summary>
        public static Point3dCollection Coordinates(this DBObjectCollection dbs)
        {
            Point3dCollection coords = new Point3dCollection();
            foreach (Curve c in dbs)
                coords.Add(c.Coordinates());
            coords.RemoveDuplicate(0.00001);
            coords.RemoveStraight(0.001);

            return coords;
        }
        /// <summary>
        /// Uses tolerances of 1.0 and 0.01, much larger than the 0.00001 and 0.001 used by the
        /// collection overload.
        /// </summary>
        public static List<Point3d> Coordinates(this List<Curve> cvs)
        {
            List<Point3d> coords = new List<Point3d>();
            foreach (Curve c in cvs)
                coords.Add(c.Coordinates().ToList());
            coords.RemoveDuplicate(1.0);
            coords.RemoveStraight(0.01);

            return coords;
        }

        /// <summary>
        /// Collects each curve's start and end point and keeps a point only if no other endpoint
        /// lies within tol, since the count includes the point itself. Two lines meeting at (0,0)
        /// put that point in twice, so it is dropped while their far ends are kept. A closed
        /// curve's matching start and end drop each other. With tol 0 nothing passes the `&lt;`
        /// test, so every point is kept.
        /// </summary>
        public static Point3dCollection LonelyPoints(this DBObjectCollection dbs, double tol = 0.001)
        {
            List<Point3d> pts1 = new List<Point3d>();
            List<Point3d> pts = new List<Point3d>();

            foreach (Curve c in dbs)
            {
                pts.Add(c.StartPoint);
                pts.Add(c.EndPoint);
            }
            foreach (var item in pts)
            {
                if (pts.Count(x => x.DistanceTo(item) < tol) <= 1)
                    pts1.Add(item);
            }
            var pts2 = pts1.ToCollection();
            return pts2;
        }
        /// <summary>
        /// Nulls and non-Entity items are skipped; the exploded pieces of each entity are gathered
        /// into one new collection.
        /// </summary>
        public static DBObjectCollection Explode(this DBObjectCollection dbs)
        {
            DBObjectCollection rts = new DBObjectCollection();
            foreach (DBObject item in dbs)
            {
                if (item == null)
                    continue;
                if (item is Entity ent == false)
                    continue;
                rts.Add(ent.Explode());
            }
            return rts;
        }

        public static List<T> Explode<T>(this List<T> dbs) where T : DBObject
        {
            List<T> rts = new List<T>();
            foreach (var item in dbs)
            {
                if (item == null)
                    continue;
                if (item is Entity ent == false)
                    continue;
                rts.Add(ent.Explode());
            }
            return rts;
        }

        public static List<T> Explode<T>(this IEnumerable<T> dbs) where T : DBObject
        {
            List<T> rts = new List<T>();
            foreach (var item in dbs)
            {
                if (item == null)
                    continue;
                if (item is Entity ent == false)
                    continue;
                rts.Add(ent.Explode());
            }
            return rts;
        }


        /// <summary>
        /// Copies by enumeration into a new array, so later changes to the collection do not affect
        /// the result.
        /// </summary>
        public static DBObject[] ToArray(this DBObjectCollection dbs)
        {
            List<DBObject> rt = new List<DBObject>();
            foreach (DBObject item in dbs)
                rt.Add(item);
            return rt.ToArray();
        }
        public static List<DBObject> ToList(this DBObjectCollection dbs)
        {
            List<DBObject> rt = new List<DBObject>();
            foreach (DBObject item in dbs)
                rt.Add(item);
            return rt;
        }

        /// <summary>
        /// Returns a new collection of the same objects minus those found in ds; a null or empty ds
        /// copies every item.
        /// </summary>
        public static DBObjectCollection Skip(this DBObjectCollection dbs, params DBObject[] ds)
        {
            DBObjectCollection rt = new DBObjectCollection();
            foreach (DBObject item in dbs)
                if (ds == null || ds.Length == 0 || ds.Contains(item) == false)
                    rt.Add(item);
            return rt;
        }
        /// <summary>
        /// Keeps items of type T in their stored order, then applies the predicate if one is given.
        /// </summary>
        public static List<T> ToList<T>(this DBObjectCollection dbs, Func<T, Boolean> predicate = null)
        {
            List<T> rt = new List<T>();
            foreach (var item in dbs)
            {
                if (item is T element)
                    rt.Add(element);
            }
            if (predicate == null)
                return rt;
            return rt.Where(predicate).ToList();
        }
        public static List<T> ToDBS<T>(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead, Func<T, Boolean> predicate = null) where T : DBObject
        {
            return ids.ToList<T>(tr, om, predicate);
        }
        

        /// <summary>
        /// Objects opened ForRead are upgraded to write before they are erased.
        /// </summary>
        public static void Erase<T>(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead, Func<T, Boolean> predicate = null) where T : DBObject
        {
            // Works inside the caller's transaction, so the erase only lasts if that transaction
            // is committed.
            foreach (var item in ids.ToList<T>(tr, om, predicate))
            {
                if (!item.IsWriteEnabled) item.UpgradeOpen();
                item.Erase(true);
            }
        }

        public static List<T> ToDBS<T>(this ObjectIdCollection ids, Transaction tr, OpenMode om = OpenMode.ForRead, Func<T, Boolean> predicate = null) where T : DBObject
        {
            return ids.ToList<T>(tr, om, predicate);
        }

        /// <summary>
        /// Flattens the collections into one in list order through the DBObjectCollection Add
        /// overload.
        /// </summary>
        public static DBObjectCollection ToCollection(this List<DBObjectCollection> dbs)
        {
            DBObjectCollection rt = new DBObjectCollection();
            foreach (DBObjectCollection item in dbs)
                rt.Add(item);
            return rt;

        }
        /// <summary>
        /// Both indexes must be valid positions; i equal to j leaves the collection as it was.
        /// </summary>
        public static void Swap(this DBObjectCollection dbs, int i, int j)
        {
            var a = dbs[i];
            dbs[i] = dbs[j];
            dbs[j] = a;
        }


        /// <summary>
        /// Opens the object read-only in its own transaction on the id's database and returns a
        /// clone that is not in any database.
        /// </summary>
        public static DBObject Clone(this ObjectId id)
        {
            DBObject rt = null;
            using (Transaction trans = id.Database.TransactionManager.StartTransaction())
            {
                DBObject d1 = trans.GetObject(id, OpenMode.ForRead);
                rt = d1.Clone() as DBObject;
                trans.Commit();
            }
            return rt;
        }
        /// <summary>
        /// A null selection set becomes an empty id collection, so the result is then an empty
        /// collection.
        /// </summary>
        public static DBObjectCollection Clone(this SelectionSet ss)
        {
            return ss.IDS().Clone();
        }
        /// <summary>
        /// Always opens the ids through the working database's transaction manager, so the ids must
        /// belong to the working database.
        /// </summary>
        public static DBObjectCollection Clone(this ObjectIdCollection ids)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            using (Transaction trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in ids)
                {
                    DBObject d1 = trans.GetObject(id, OpenMode.ForRead);
                    dbs.Add(d1.Clone() as DBObject);
                }
                trans.Commit();
            }
            return dbs;
        }
        /// <summary>
        /// An empty list returns at once, since the transaction is started on ids[0]'s database.
        /// </summary>
        public static List<T> Clone<T>(this List<ObjectId> ids, Func<T, Boolean> predicate = null) where T : DBObject
        {
            if (ids.Count == 0) return new List<T>();

            List<T> rt = new List<T>();
            using (Transaction trans = ids[0].Database.TransactionManager.StartTransaction())
            {
                rt = ids.Clone(trans, predicate);
                trans.Commit();
            }
            if (predicate == null)
                return rt;
            return rt.Where(predicate).ToList();
        }

    }
}
