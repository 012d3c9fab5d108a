using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    /// <summary>
    /// ObjectId Extensions
    /// simplest extensions for ObjectID database and geometry editing
    /// </summary>
    public static class ObjectIdExtensions
    {
        public static List<ObjectId> GetObjectIdCollection(this string strs, Database _db = null)
        {
            var db = _db ?? HostApplicationServices.WorkingDatabase;
            List<ObjectId> r = new List<ObjectId>();
            // Handles that do not resolve are dropped silently, so the result can be shorter than
            // the number of tokens and carries no record of which ones failed.
            foreach (var s in strs.SplitDefault())
            {
                var id = s.GetObjectId(db);
                if (id != ObjectId.Null) r.Add(id);
            }
            return r;
        }
        public static ObjectId GetObjectId(this string str, Database _db = null)
        {
            try
            {
                // With no explicit database and no host services, no working database can be read,
                // so the lookup stops early with a null id.
                if (_db == null && HostApplicationServices.Current == null) return ObjectId.Null;
                var db = _db ?? HostApplicationServices.WorkingDatabase;
                if (db is object)
                    if (str != "" && str != "0")
                    {
                        // Handle text is read as hexadecimal, so "1A" gives 26 and "ff" gives 255;
                        // text that is not valid hex throws, which the catch below turns into a
                        // null id after printing the message.
                        var _id = Convert.ToInt64(str, 16);
                        // Zero or a negative value, for example a 16-digit hex string with the top
                        // bit set, is never looked up and falls through to the null id.
                        if (_id > 0)
                        {
                            var h = new Handle(_id);
                            // TryGetObjectId gives back a null id when the handle is not in this
                            // database, so an unknown handle never throws here.
                            if (db.TryGetObjectId(h, out ObjectId id))
                                return id;
                            return ObjectId.Null;
                        }
                    }
            }
            catch (Exception ex)
            {
                EDs.Princ("GetObjectId: " + ex.Message);
            }
            return ObjectId.Null;
        }

        #region SELECT

        /// <summary>
        /// Does Linq select statement for Object IDs
        /// </summary>
        /// <typeparam name="T">The ObjectType</typeparam>
        /// <param name="source">Source List</param>
        public static List<Point3d> Select<T>(this IEnumerable<ObjectId> source, OpenMode om = OpenMode.ForRead) where T : BlockReference
        {
            // The type argument and the open mode are not used; every id is read as a block
            // reference and only its insertion position is returned.
            return source.Select<BlockReference, Point3d>(x => x.Position);
        }

        /// <summary>
        /// Does Linq select statement for Object IDs
        /// </summary>
        /// <typeparam name="TSource">Database type</typeparam>
        /// <typeparam name="TResult">Return Type</typeparam>
        /// <param name="source">Source</param>
        /// <param name="selector">LINQ Selector</param>
        public static List<TResult> Select<TSource, TResult>(this IEnumerable<ObjectId> source, Func<TSource, TResult> selector) where TSource : DBObject
        {
            // An empty source, or one whose first id has no database, yields an empty list; the
            // first id's database is used for all ids, so every id has to come from the same
            // database.
            if (source.Count() == 0 || source.ElementAt(0).Database == null)
            {
                return new List<TResult>();
            }
            var db = source.FirstOrDefault().Database;
            List<TResult> result = new List<TResult>();
            using (var tr = db.TransactionManager.StartTransaction())
            {
                OpenMode om = OpenMode.ForRead;
                // The selector runs while the transaction is still open, so it has to return
                // values that stay usable after the commit rather than the opened objects
                // themselves.
                result = source.ToDBS<TSource>(tr, om).Select(selector).ToList();
                tr.Commit();
            }
            return result;
        }

        /// <summary>
        /// Does Linq select statement for Object IDs
        /// </summary>
        /// <typeparam name="TSource">Database type</typeparam>
        /// <typeparam name="TResult">Return Type</typeparam>
        /// <param name="source">Source</param>
        /// <param name="selector">LINQ Selector</param>
        public static List<TResult> Select<TSource, TResult>(this List<ObjectId> source, Func<TSource, TResult> selector) where TSource : DBObject
        {
            if (source.Count == 0 || source[0].Database == null)
            {
                return new List<TResult>();
            }
            var db = source.FirstOrDefault().Database;
            List<TResult> result = new List<TResult>();
            using (var tr = db.TransactionManager.StartTransaction())
            {
                OpenMode om = OpenMode.ForRead;
                result = source.ToDBS<TSource>(tr, om).Select(selector).ToList();
                tr.Commit();
            }
            return result;
        }

        /// <summary>
        /// Does Linq select statement for Object IDs
        /// </summary>
        /// <typeparam name="TSource">Database type</typeparam>
        /// <typeparam name="TResult">Return Type</typeparam>
        /// <param name="source">Source</param>
        /// <param name="selector">LINQ Selector</param>
        /// <param name="om">Openmode</param>
        public static List<TResult> Select<TSource, TResult>(this IEnumerable<ObjectId> source, Func<TSource, bool> predicate, Func<TSource, TResult> selector, OpenMode om = OpenMode.ForRead) where TSource : DBObject
        {
            if (source.Count() == 0 || source.ElementAt(0).Database == null)
            {
                return new List<TResult>();
            }
            var db = source.FirstOrDefault().Database;
            List<TResult> result = new List<TResult>();
            using (var tr = db.TransactionManager.StartTransaction())
            {
                // The predicate is handed to the conversion, so objects it rejects never reach the
                // selector.
                result = source.ToDBS<TSource>(tr, om, predicate).Select(selector).ToList();
                tr.Commit();
            }
            return result;
        }

        /// <summary>
        /// Does Linq select statement for Object IDs
        /// </summary>
        /// <typeparam name="TSource">Database type</typeparam>
        /// <typeparam name="TResult">Return Type</typeparam>
        /// <param name="source">Source</param>
        /// <param name="selector">LINQ Selector</param>
        /// <param name="om">Openmode</param>
        public static List<TResult> Select<TSource, TResult>(this List<ObjectId> source, Func<TSource, bool> predicate, Func<TSource, TResult> selector, OpenMode om = OpenMode.ForRead) where TSource : DBObject
        {
            if (source.Count == 0 || source[0].Database == null)
            {
                return new List<TResult>();
            }
            var db = source.FirstOrDefault().Database;
            List<TResult> result = new List<TResult>();
            using (var tr = db.TransactionManager.StartTransaction())
            {
                result = source.ToDBS<TSource>(tr, om, predicate).Select(selector).ToList();
                tr.Commit();
            }
            return result;
        }
        #endregion

        #region WHERE
        /// <summary>
        /// Adds object id from the database if they are already not in the list
        /// </summary>
        /// <param name="ids">Current List</param>
        /// <param name="thatiss">Objectd id list to search in the list</param>
        public static void AddIfs(this List<ObjectId> ids, params ObjectId[] thatiss)
        {
            // Null and erased ids are skipped, and ids already present are not added again; each
            // Contains call is a linear scan, so large merges grow quadratically.
            foreach (var that in thatiss)
                if (that != ObjectId.Null && !that.IsErased)
                    if (ids.Contains(that) == false) ids.Add(that);
        }

        /// <summary>
        /// Adds object id from the database if they are already not in the list
        /// </summary>
        /// <param name="ids">Current List</param>
        /// <param name="thatiss">Objectd id list to search in the list</param>
        public static void AddIfs(this List<ObjectId> ids, IEnumerable<ObjectId> thatiss)
        {
            // Same rules as the params overload: null and erased ids are skipped and duplicates
            // are not added.
            foreach (var that in thatiss)
                if (that != ObjectId.Null && !that.IsErased)
                    if (ids.Contains(that) == false) ids.Add(that);
        }

        /// <summary>
        /// Filters the object ids to specific type.
        /// </summary>
        /// <typeparam name="T">The filter type</typeparam>
        /// <param name="ids">List of Object IDs.</param>
        /// <returns>List of Object Ids</returns>
        public static List<ObjectId> Where<T>(this List<ObjectId> ids, Func<T, bool> predicate = default) where T : Entity
        {
            List<ObjectId> result = new List<ObjectId>();
            // An empty list returns an empty result without opening a transaction; otherwise every
            // id is opened in the first id's database.
            if (ids.Count > 0)
            {
                var db = ids[0].Database;
                using (var tr = db.TransactionManager.StartTransaction())
                {
                    var dbs = ids.ToDBS<T>(tr, OpenMode.ForRead, predicate);
                    foreach (var d in dbs)
                        result.Add(d.ObjectId);
                    tr.Commit();
                }
            }
            return result;
        }

        /// <summary>
        /// Filters the object ids to specific type.
        /// </summary>
        /// <typeparam name="T">The filter type</typeparam>
        /// <param name="ids">List of Object IDs.</param>
        /// <returns>List of Object Ids</returns>
        public static List<ObjectId> Where<T>(this ObjectIdCollection ids, Func<T, bool> predicate = default) where T : Entity
        {
            return ids.ToList().Where(predicate);
        }
        #endregion

        #region Last

        /// <summary>
        /// Gets the last entitiy from the model space
        /// </summary>
        /// <param name="ed"></param>
        public static ObjectId EntLast(this Editor ed)
        {
            var psr = ed.SelectLast();
            // SelectLast gives at most the single last entity, so the first element is the only
            // one read.
            if (psr.Status == PromptStatus.OK) return psr.Value[0].ObjectId;
            return ObjectId.Null;
        }

        /// <summary>
        /// Gets the last entitiy from the model space
        /// </summary>
        public static ObjectId EntLast()
        {
            // Same as the editor overload but uses the editor obtained from EDs.ED().
            var psr = EDs.ED().SelectLast();
            if (psr.Status == PromptStatus.OK) return psr.Value[0].ObjectId;
            return ObjectId.Null;
        }
        #endregion

        #region Mirror

        /// <summary>
        /// Mirrors object from point p1 to p2
        /// https://adndevblog.typepad.com/autocad/2013/05/netdataextensionsdatamirrorextensions.html
        /// </summary>
        public static List<ObjectId> Mirror(this List<ObjectId> ids, Point3d p1, Point3d p2)
        {
            // The mirror line runs through p1 and p2; the originals stay in place and the mirrored
            // copies are returned.
            return Duplicate(ids.ToCollection(), Matrix3d.Mirroring(new Line3d(p1, p2))).ToList();
        }

        /// <summary>
        /// Mirrors object from point p1 to p2
        /// https://adndevblog.typepad.com/autocad/2013/05/netdataextensionsdatamirrorextensions.html
        /// </summary>
        public static List<ObjectId> Mirror(this ObjectId ids, Point3d p1, Point3d p2)
        {
            return Duplicate(ids.ToCollection(), Matrix3d.Mirroring(new Line3d(p1, p2))).ToList();
        }

        #endregion

        #region CopyMove

        /// <summary>
        /// Does simple copy transform
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="ids"></param>
        /// <param name="v">3d vector</param>
        /// <returns>New object IDs</returns>
        public static List<ObjectId> CopyMove(this IEnumerable<ObjectId> ids, Vector3d v)
        {
            return ids.ToCollection().CopyMove(v.X, v.Y, v.Z).ToList();
        }

        /// <summary>
        /// Does simple copy transform
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="x">X displacement</param>
        /// <param name="y">Y displacement</param>
        /// <param name="z">Z displacement</param>
        /// <returns>New object IDs</returns>
        public static List<ObjectId> CopyMove(this IEnumerable<ObjectId> ids, double x = 0, double y = 0, double z = 0)
        {
            return ids.ToCollection().CopyMove(x, y, z).ToList();
        }


        /// <summary>
        /// Does simple copy transform
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="x">X displacement</param>
        /// <param name="y">Y displacement</param>
        /// <param name="z">Z displacement</param>
        /// <returns>New object IDs</returns>
        public static ObjectIdCollection CopyMove(this ObjectIdCollection ids, double x = 0, double y = 0, double z = 0)
        {
            // Each displacement defaults to zero, so a call with no arguments makes copies in
            // place.
            return CopyMove(ids, new Vector3d(x, y, z));
        }

        /// <summary>
        /// Does simple copy transform
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="v3d">3d vector</param>
        /// <returns>New object IDs</returns>
        public static ObjectIdCollection CopyMove(this ObjectIdCollection ids, Vector3d v3d)
        {
            return Duplicate(ids, Matrix3d.Displacement(v3d));
        }

        #endregion

        #region Duplicate

        /// <summary>
        /// Duplicates the specified entity using Matrix3d.
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="ids">Object IDs</param>
        /// <param name="m3d">Matrix 3d</param>
        /// <returns>New object IDs </returns>
        public static ObjectIdCollection Duplicate(this ObjectIdCollection ids, Matrix3d m3d)
        {
            // Returns an empty collection without starting a transaction when the input is null or
            // empty, or when the first id is not bound to any database, so callers always get a
            // non-null result.
            var ret = new ObjectIdCollection();
            if (ids == null || ids.Count == 0) return ret;
            if (ids[0].Database == null) return ret;

            // The clones are written into the active document's database and current space, not
            // into the database of the source ids; the ids passed in are expected to belong to
            // that same drawing.
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                IdMapping idMap = new IdMapping();
                // Passing false for deferTranslation means references between the cloned objects
                // are translated during the clone, so a cloned group of related entities points at
                // each other rather than at the originals.
                db.DeepCloneObjects(ids, db.CurrentSpaceId, idMap, false);


                // The mapping also holds secondary entries for owned or referenced objects cloned
                // along with the primaries; only the primary entries get the transform, because
                // the owned parts are expected to follow their owners.
                foreach (IdPair pair in idMap)
                {
                    if (pair.IsPrimary)
                    {
                        // A primary pair that was not cloned is skipped, so the returned
                        // collection can be shorter than the input and the positions of the two
                        // are not guaranteed to match.
                        if (pair.IsCloned)
                        {
                            // The cast to Entity throws for a non-entity primary, and the whole
                            // transaction then rolls back with no clones kept.
                            var cloned = (Entity)tr.GetObject(pair.Value, OpenMode.ForWrite, false);
                            cloned.TransformBy(m3d);
                            ret.Add(pair.Value);
                        }
                    }
                }
                tr.Commit();
            }
            return ret;
        }

        #endregion

        #region Move

        /// <summary>
        /// Transforms the specified entity.
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="ids">block reference ids</param>
        /// <param name="x">X displacement</param>
        /// <param name="y">Y displacement</param>
        /// <param name="z">Z displacement</param>
        public static void Move(this IEnumerable<ObjectId> ids, double x = 0, double y = 0, double z = 0)
        {
            ids.ToCollection().TransformBy(Matrix3d.Displacement(new Vector3d(x, y, z)));
        }

        /// <summary>
        /// Transforms the specified entity.
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="ids">block reference ids</param>
        /// <param name="x">X displacement</param>
        /// <param name="y">Y displacement</param>
        /// <param name="z">Z displacement</param>
        public static void Move(this ObjectIdCollection ids, double x = 0, double y = 0, double z = 0)
        {
            ids.TransformBy(Matrix3d.Displacement(new Vector3d(x, y, z)));
        }

        #endregion

        #region TransfromBy

        /// <summary>
        /// Transforms the specified entity.
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="ids">block reference ids</param>
        /// <param name="m3d">Matrix 3d</param>
        public static void TransformBy(this IEnumerable<ObjectId> ids, Matrix3d m3d)
        {
            ids.ToCollection().TransformBy(m3d);
        }

        /// <summary>
        /// Transforms the specified entity.
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="ids">block reference ids</param>
        /// <param name="m3d">Matrix 3d</param>
        public static void TransformBy(this ObjectIdCollection ids, Matrix3d m3d)
        {
            // Works in the active document's database whatever database the ids come from.
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in ids)
                {
                    if (id != ObjectId.Null)
                    {
                        if (!id.IsErased)
                        {
                            // Erased and null ids are skipped beforehand; the last argument also
                            // opens entities on locked layers, so they are moved as well. A
                            // non-entity id makes the cast throw and nothing is committed.
                            var ent = (Entity)tr.GetObject(id, OpenMode.ForWrite, false, true);
                            ent.TransformBy(m3d);
                        }
                    }
                }

                tr.Commit();
            }
        }

        /// <summary>
        /// Duplicates the specified entity using Matrix3d.
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="ids">Object IDs</param>
        /// <param name="m3d">Matrix 3d</param>
        /// <returns>New object IDs </returns>
        public static ObjectIdCollection Duplicate(this ObjectId ids, Matrix3d m3d)
        {
            return Duplicate(ids.ToCollection(), m3d);
        }

        #endregion

        #region Exceptions

        /// <summary>
        /// Removes the id's matching in the current ids
        /// </summary>
        /// <param name="thatids">That in the current.</param>
        public static ObjectIdCollection Remove(this ObjectIdCollection ids, params ObjectIdCollection[] thatids)
        {
            var r = new ObjectIdCollection();
            // An id is kept only when none of the given collections contains it; the order of the
            // kept ids is preserved.
            r.Add(ids.ToArray()
                .Where(x => !thatids.Any(x1 => x1.Contains(x))));
            return r;
        }

        /// <summary>
        /// Transforms the specified entity.
        /// http://through-the-interface.typepad.com/through_the_interface/2012/02/using-dotnet-to-move-or-copy-geometry-in-autocad-part-3-nested-blocks.html
        /// </summary>
        /// <param name="ids">block reference ids</param>
        /// <param name="m3d">Matrix 3d</param>
        private static void TransformBy1(this ObjectIdCollection ids, Matrix3d m3d)
        {
            if (ids == null || ids.Count == 0) return;

            var db = HostApplicationServices.WorkingDatabase;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in ids)
                {
                    try
                    {
                        var ent = tr.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
                        ent.TransformBy(m3d);
                    }
                    catch
                    {
                    }
                }
                tr.Commit();
            }
        }

        /// <summary>
        /// Adds the other object ids in the first if the objects are not already present.
        /// </summary>
        /// <param name="id2">The other object to copy.</param>
        public static void AddIfs(this ObjectIdCollection ids, IEnumerable<ObjectId> id2)
        {
            // Unlike the List overloads, these only skip null ids and still add erased ones.
            foreach (var that in id2)
                if (that != ObjectId.Null)
                    if (ids.Contains(that) == false) ids.Add(that);
        }

        /// <summary>
        /// Adds the other object ids in the first if the objects are not already present.
        /// </summary>
        /// <param name="id2">The other object to copy.</param>
        public static void AddIfs(this ObjectIdCollection ids, params ObjectId[] id2)
        {
            foreach (var that in id2)
                if (that != ObjectId.Null)
                    if (ids.Contains(that) == false) ids.Add(that);
        }

        /// <summary>
        /// Adds the other object id in the first if the objects are not already present.
        /// </summary>
        /// <param name="id">The other object to copy.</param>
        public static void AddIfs(this ObjectIdCollection ids, ObjectId id)
        {
            if (id != ObjectId.Null && ids.Contains(id) == false) ids.Add(id);
        }
        #endregion

        #region Group

        /// <summary>
        /// Adds the object to the group associated with the specified object.
        /// If the object is in no group, then the method will do nothing.
        /// </summary>
        public static void InviteToGroup(this ObjectId objectid, DBObject d)
        {
            // Nothing happens when the reference object belongs to no group or the object is null.
            var gid = objectid.GroupId();
            if (gid == ObjectId.Null || d == null) return;

            var db = HostApplicationServices.WorkingDatabase;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                var id = d.ObjectId;
                // An object not yet in the database is added first, so it has an id the group can
                // take.
                if (id == ObjectId.Null)
                    id = d.ToDatabase(tr);

                Group group = tr.GetObject(gid, OpenMode.ForWrite, false, true) as Group;
                // Members are inserted at position 0, so each new member goes to the front of the
                // group's order.
                group.InsertAt(0, id);

                tr.Commit();
            }
        }

        /// <summary>
        /// Adds the object to the specified group.
        /// </summary>
        public static void AddToGroup(this ObjectId id, ObjectId grid)
        {
            if (grid == ObjectId.Null || id == ObjectId.Null) return;

            var db = HostApplicationServices.WorkingDatabase;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                Group group = tr.GetObject(grid, OpenMode.ForWrite, false, true) as Group;
                group.InsertAt(0, id);
                tr.Commit();
            }

        }

        /// <summary>
        /// Adds the object to the specified group.
        /// </summary>
        public static void InviteToGroup(this ObjectId objectid, ObjectId id)
        {
            var gid = objectid.GroupId();
            if (gid == ObjectId.Null || id == ObjectId.Null) return;

            var db = HostApplicationServices.WorkingDatabase;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                Group group = tr.GetObject(gid, OpenMode.ForWrite, false, true) as Group;
                group.InsertAt(0, id);

                tr.Commit();
            }
        }

        /// <summary>
        /// Adds to my group.
        /// </summary>
        /// <param name="objectid">The objectid.</param>
        public static void InviteToGroup(this ObjectId objectid, ObjectIdCollection ids)
        {
            var gid = objectid.GroupId();
            if (gid == ObjectId.Null || ids.Count == 0) return;

            var db = HostApplicationServices.WorkingDatabase;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                Group group = tr.GetObject(gid, OpenMode.ForWrite, false, true) as Group;
                foreach (ObjectId id in ids)
                    group.InsertAt(0, id);

                tr.Commit();
            }
        }

        /// <summary>
        /// Adds to my group.
        /// </summary>
        /// <param name="objectid">The objectid.</param>
        public static void InviteToGroup(this ObjectIdCollection objectid, ObjectIdCollection ids)
        {
            // The group of the first id is the one that receives the new members.
            if (objectid == null || objectid.Count == 0) return;
            var gid = objectid[0].GroupId();
            objectid[0].InviteToGroup(ids);
        }

        #endregion

        #region Array

        #region Last

        public static ObjectId Last(this ObjectIdCollection ids)
        {
            // An empty collection makes the index -1, which throws.
            return ids[ids.Count - 1];
        }
        #endregion

        #region Swap
        /// <summary>
        /// Swaps the element at index one with another
        /// </summary>
        public static void Swap(this ObjectIdCollection ids, int i, int j)
        {
            // The swap happens only when both indexes are below the count; a negative index is not
            // caught here.
            if (ids != null && ids.Count > Math.Max(i, j))
            {
                var temp = ids[i];
                ids[i] = ids[j];
                ids[j] = temp;
            }
        }

        #endregion

        #region Add IDS
        public static void Add(this ObjectIdCollection ids, IEnumerable<ObjectId> o)
        {
            foreach (var id in o)
                ids.Add(id);
        }

        public static void Add(this List<ObjectId> ids, ObjectIdCollection o)
        {
            foreach (ObjectId id in o)
                ids.Add(id);
        }


        public static void Add(this ObjectIdCollection ids, ObjectIdCollection o)
        {
            foreach (ObjectId id in o)
                ids.Add(id);
        }

        public static ObjectIdCollection Skip(this ObjectIdCollection ids, ObjectIdCollection o)
        {
            var ret = new ObjectIdCollection();
            foreach (ObjectId otm in ids)
            {
                if (o.Contains(otm) == false)
                    ret.Add(otm);
            }
            return ret;
        }

        /// <summary>
        /// The returned collection is a copy of ids without o; the collection passed in is left as it is.
        /// </summary>
        public static ObjectIdCollection Skip(this ObjectIdCollection ids, ObjectId o)
        {
            var ret = new ObjectIdCollection(ids.ToArray());
            ret.Remove(o);
            return ret;
        }
        public static void Add(this ObjectIdCollection ids, DBObjectCollection dbs)
        {
            if (dbs == null || dbs.Count == 0) return;
            foreach (DBObject o in dbs)
            {
                // Objects that are not in the database, with a null id, are left out.
                if (o.ObjectId != ObjectId.Null) ids.Add(o.ObjectId);
            }
        }

        public static void Add(this ObjectIdCollection ids, IEnumerable<DBObject> dbs) { ids.Add(dbs.ToCollection()); }

        #endregion

        #region To Array

        public static ObjectId[] ToArray(this ObjectIdCollection ids)
        {
            List<ObjectId> result = new List<ObjectId>();
            foreach (ObjectId id in ids)
                result.Add(id);
            return result.ToArray();
        }

        public static List<ObjectId> ToList(this ObjectIdCollection ids)
        {
            List<ObjectId> result = new List<ObjectId>();
            foreach (ObjectId id in ids)
                result.Add(id);
            return result;
        }

        public static ObjectIdCollection ToCollection(this IEnumerable<ObjectId> ids)
        {
            ObjectIdCollection result = new ObjectIdCollection();
            foreach (ObjectId id in ids)
                result.Add(id);
            return result;

        }

        public static void SetImpiled(this ObjectId id)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            ed.SetImpliedSelection(new ObjectId[] { id });
        }

        public static ObjectIdCollection ToCollection(this ObjectId id)
        {
            ObjectIdCollection result = new ObjectIdCollection();
            result.Add(id);
            return result;
        }
        public static void SetImpiled(this ObjectIdCollection _ids, bool regen = false)
        {
            // Null and erased ids are dropped, and an empty result leaves the current selection as
            // it is.
            var ids = _ids.ToArray().Where(x => x != ObjectId.Null && !x.IsErased).ToArray();
            if (ids.Length == 0) return;

            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            ed.SetImpliedSelection(ids);

            if (regen) ed.Regen();
        }
        public static void SetImpiled(this IEnumerable<ObjectId> _ids, bool regen = false)
        {
            try
            {
                // Any failure while setting the selection is swallowed, so a call that fails looks
                // the same as one that succeeded.
                var ids = _ids.ToArray().Where(x => x != ObjectId.Null && !x.IsErased).ToArray();
                if (ids.Length == 0) return;

                var ed = Curs.Editor;
                ed.SetImpliedSelection(ids);

                if (regen) ed.Regen();
            }
            catch
            {
            }
        }
        #endregion

        #endregion

        #region (EXTENTS)

        public static Extents3d GetExtent(this ObjectIdCollection ids)
        {
            // Entities without bounds add nothing; if none have bounds, the default extents are
            // returned and the zoom uses them.
            Extents3d ext = new Extents3d();
            bool found = false;
            var db = HostApplicationServices.WorkingDatabase;

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in ids)
                {
                    // Ids are opened in the working database, so the ids have to belong to it.
                    var ent = tr.GetObject(id, OpenMode.ForRead);
                    if (ent == null) continue;
                    Entity e = ent as Entity;
                    if (e == null || e.Bounds == null) continue;
                    if (found) ext.AddExtents(e.Bounds.Value);
                    else ext = e.Bounds.Value;
                    found = true;
                }
                tr.Commit();
            }
            return ext;
        }

        public static Extents3d GetExtent(this ObjectId i)
        {
            Extents3d ext = new Extents3d();
            var db = HostApplicationServices.WorkingDatabase;

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                var ent = tr.GetObject(i, OpenMode.ForRead);
                if (ent != null)
                {
                    Entity e = ent as Entity;
                    if (e != null && e.Bounds != null) ext = e.Bounds.Value;
                }
                tr.Commit();
            }
            return ext;
        }

        private static void ZoomWin(Point3d min, Point3d max)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;

            // Only X and Y are used; the view is centred on the box, and Z is ignored.
            Point2d pmin2d = new Point2d(min.X, min.Y);
            Point2d pmax2d = new Point2d(max.X, max.Y);

            ViewTableRecord view = new ViewTableRecord();
            // Example: a box from (0,0) to (10,4) gives a centre at (5,2), a height of 4 and a
            // width of 10.
            view.CenterPoint = pmin2d + ((pmax2d - pmin2d) / 2);
            view.Height = pmax2d.Y - pmin2d.Y;
            view.Width = pmax2d.X - pmin2d.X;
            // A view the editor rejects is ignored, and the current view stays unchanged.
            try
            {
                ed.SetCurrentView(view);
            }
            catch { }
        }

        public static void ZoomTo(this ObjectIdCollection ids)
        {
            Extents3d ext = GetExtent(ids);
            ZoomWin(ext.MinPoint, ext.MaxPoint);
        }

        public static void ZoomTo(this ObjectId id)
        {
            Extents3d ext = GetExtent(id);
            ZoomWin(ext.MinPoint, ext.MaxPoint);
        }
        #endregion

        #region Erase

        public static void Delete(SelectionSet ss)
        {
            var ids = ss.IDS();
            Delete(ids);
        }

        public static void Delete(this List<ObjectIdCollection> idss)
        {
            foreach (var ids in idss)
                ids.Delete();
        }

        public static void Delete(this IEnumerable<ObjectId> ids)
        {
            ids.ToCollection().Delete();
        }

        public static void Delete(this ObjectIdCollection ids)
        {
            if (ids == null || ids.Count < 1) return;
            // All ids are erased in the first id's database; each one that fails to open or erase
            // is skipped, so the others still get erased.
            var db = ids[0].Database;
            Transaction tr = db.TransactionManager.StartTransaction();
            try
            {
                foreach (ObjectId id in ids)
                {
                    try
                    {
                        // Entities on locked layers are opened and erased as well.
                        var ent = tr.GetObject(id, OpenMode.ForWrite, false, true);
                        ent.Erase(true);
                    }
                    catch { }
                }
                tr.Commit();
            }
            finally
            {
                tr?.Dispose();
            }
        }

        public static void Delete(this ObjectId id)
        {
            // A failure to open or erase is swallowed, and the transaction is still committed.
            if (id != ObjectId.Null)
                using (Transaction tr = id.Database.TransactionManager.StartTransaction())
                {
                    try
                    {
                        var ent = tr.GetObject(id, OpenMode.ForWrite, false, true);
                        ent.Erase(true);
                    }
                    catch { }
                    tr.Commit();
                }
        }

        /// <summary>
        /// Uses the caller's transaction and does not commit it; errors are passed to the caller.
        /// </summary>
        public static void Delete(this ObjectId id, Transaction tr)
        {
            if (id != ObjectId.Null)
            {
                var ent = tr.GetObject(id, OpenMode.ForWrite, false, true);
                ent.Erase(true);
            }
        }
        #endregion
    }



}
