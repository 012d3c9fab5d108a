/*
 * Extension methods that create, find and copy AutoCAD groups in the database's group dictionary.
 * Lookups go from an entity to its groups through the persistent reactors a group attaches to its
 * members, and GroupId takes the first of these. Creation either bursts block references in the
 * current space and groups each one's pieces, or groups a given id list directly. Both paths give
 * the new group a random dictionary key, register it with the transaction and only then insert
 * members. Most methods open and commit their own transaction.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;

namespace lorlaVik.AutoCad
{
    public static class Groups
    {
        /// <summary>
        /// Copies each member of the group into a new collection. The copies are read-only clones
        /// that are not added to any database, so the caller owns them and must add or dispose
        /// them.
        /// </summary>
        public static DBObjectCollection GroupClone(this ObjectId objectId)
        {
            var dBObjectCollection = new DBObjectCollection();
            using (var tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                var tempGroup = tr.GetObject(objectId, OpenMode.ForRead) as Group;
                foreach (ObjectId ent in tempGroup.GetAllEntityIds())
                {
                    dBObjectCollection.Add(tr.GetObject(ent, OpenMode.ForRead).Clone() as DBObject);
                }
                tr.Commit();
            }
            return dBObjectCollection;
        }
        /// <summary>
        /// Uses the group's own bounds when it reports them.
        /// </summary>
        public static Extents3d GetGroupExtents(this Group grp)
        {
            // With no group bounds, the first member that has bounds seeds the extents and later
            // ones widen them. With no bounded member, a default Extents3d comes back.
            // id.GetObject needs a transaction already open by the caller.
            if (grp.Bounds == null)
            {
                var extents = new Extents3d();
                var hasExtents = false;
                foreach (ObjectId id in grp.GetAllEntityIds())
                {
                    var ent = (Entity)id.GetObject(OpenMode.ForRead);
                    if (ent.Bounds != null)
                    {
                        if (hasExtents) extents.AddExtents(ent.GeometricExtents);
                        else extents = ent.GeometricExtents;
                        hasExtents = true;
                    }
                }
                return extents;
            }
            else
            {
                return grp.Bounds.Value;
            }
        }
        /// <summary>
        /// Returns the first group found in the entity's reactor list, or ObjectId.Null when the
        /// entity belongs to no group.
        /// </summary>
        public static ObjectId GroupId(this ObjectId objectId)
        {
            var gps = GroupIdsFromEntity(objectId);
            return gps.Count > 0 ? gps[0] : ObjectId.Null;
        }
        /// <summary>
        /// A group registers itself as a persistent reactor on each member, so scanning the
        /// entity's reactors finds its groups.
        /// </summary>
        public static ObjectIdCollection GroupIdsFromEntity(this ObjectId objectId)
        {
            var objs = new ObjectIdCollection();
            var db = HostApplicationServices.WorkingDatabase;

            using (var tr = db.TransactionManager.StartTransaction())
            {
                var reactors = tr.GetObject(objectId, OpenMode.ForRead).GetPersistentReactorIds();
                foreach (var id in reactors)
                {
                    var dbObj = tr.GetObject((ObjectId)id, OpenMode.ForRead);
                    // The exact type test skips other reactor objects, such as dictionaries, and
                    // any subclass of Group.
                    if (dbObj.GetType() == typeof(Group)) objs.Add(dbObj.ObjectId);
                }
                tr.Commit();
            }
            return objs;
        }
        /// <summary>
        /// Bursts every block reference in ids into the current space and groups each one's pieces.
        /// Ids that are not block references are skipped, and only ids of groups actually made are
        /// returned.
        /// </summary>
        public static ObjectIdCollection ToGroup(this ObjectIdCollection ids, string des = "")
        {
            var ids_ = new ObjectIdCollection();
            // This uses the active document's database, while most other methods here use the
            // working database.
            var db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                // The current space is opened for write, even on a locked layer, so Burst can add
                // the exploded pieces to it.
                var spc = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                foreach (ObjectId id in ids)
                {
                    var br = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                    if (br == null) continue;
                    var grpobjid = br.ToGroup(tr, spc);
                    if (grpobjid != ObjectId.Null) ids_.Add(grpobjid);
                }
                tr.Commit();
            }
            return ids_;
        }
        /// <summary>
        /// Runs inside the caller's transaction. If Burst yields no ids, nothing is created and
        /// ObjectId.Null is returned.
        /// </summary>
        public static ObjectId ToGroup(this BlockReference br, Transaction tr, BlockTableRecord btr)
        {
            var grpobjid = ObjectId.Null;
            var idsBurst = br.Burst(tr, btr);
            if (idsBurst.Count > 0)
            {

                // The key is the block's name, an underscore and 8 random characters, for example
                // "Door_" plus 8 characters for a block named Door.
                var groupkey = (br.RealName()) + "_" + Maths.RandomString(8);
                var gd = tr.GetObject(br.Database.GroupDictionaryId, OpenMode.ForRead) as DBDictionary;
                // The key is checked once for a valid symbol name and against existing keys. A
                // clash or a rejected name swaps in a fresh random suffix.
                do
                {
                    try
                    {
                        SymbolUtilityServices.ValidateSymbolName(groupkey, false);
                        if (gd.Contains(groupkey)) groupkey = (br.RealName()) + "_" + Maths.RandomString(8);
                    }
                    catch
                    {
                        groupkey = (br.RealName()) + "_" + Maths.RandomString(8);
                    }
                } while (groupkey == "");

                // The block name becomes the group description, and true makes the group
                // selectable.
                var pk = new Group(br.RealName(), true);
                gd.UpgradeOpen();
                grpobjid = gd.SetAt(groupkey, pk);
                tr.AddNewlyCreatedDBObject(pk, true);
                // Members are inserted only after the group is in the dictionary and the
                // transaction, because a group must be in the database before entities can be
                // added to it.
                pk.InsertAt(0, idsBurst);
            }
            return grpobjid;
        }
        /// <summary>
        /// Converts the sequence and defers to the collection overload.
        /// </summary>
        public static ObjectId Group(this IEnumerable<ObjectId> iss, string discribe = "NEO") => Group(iss.ToCollection(), discribe);
        /// <summary>
        /// Groups the given ids under a random "NEO_" key and returns the new group's id. For an
        /// empty collection it returns ObjectId.Null and opens no transaction.
        /// </summary>
        public static ObjectId Group(this ObjectIdCollection iss, string discribe = "NEO")
        {
            var grpobjid = ObjectId.Null;
            // Null ids are removed from the caller's own collection in place before grouping.
            if (iss.Count > 0)
            {
                while (iss.Contains(ObjectId.Null)) iss.Remove(ObjectId.Null);
                var groupkey = "NEO_" + Maths.RandomString(8);
                using (var tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    var gd = tr.GetObject(HostApplicationServices.WorkingDatabase.GroupDictionaryId, OpenMode.ForRead) as DBDictionary;
                    do
                    {
                        try
                        {
                            SymbolUtilityServices.ValidateSymbolName(groupkey, false);
                            if (gd.Contains(groupkey)) groupkey = "NEO_" + Maths.RandomString(8);
                        }
                        catch
                        {
                            groupkey = "NEO_" + Maths.RandomString(8);
                        }
                    } while (groupkey == "");

                    // The description defaults to "NEO", separate from the key, which always
                    // starts with "NEO_".
                    var pk = new Group(discribe, true);
                    gd.UpgradeOpen();
                    grpobjid = gd.SetAt(groupkey, pk);
                    tr.AddNewlyCreatedDBObject(pk, true);
                    pk.InsertAt(0, iss);
                    tr.Commit();
                }
            }
            return grpobjid;
        }
    }
}
