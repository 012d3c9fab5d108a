/*
 * Writes edited item data back to drawing entities under a document lock and a single write
 * transaction. `SyncPipeProperties` rebuilds a segment from each entity, applies name/value pairs
 * to it and saves it back. Along the way it adjusts multiline scale and type XData where the edit
 * calls for it. `Sync` saves already-built segments to the entities their `ObjectId` points at.
 */
using System;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;
using lorlaVik;
using System.Collections.Generic;

namespace PrireTia
{
    internal static class BRTSync
    {
        /// <summary>
        /// `pairs` is a flat list that alternates property name and value. For example
        /// ("dimension", "200x300", "ItemType", ItemType.Wall) applies two edits to every id in
        /// order. The lock is held around the whole transaction because entities are opened for
        /// write.
        /// </summary>
        public static void SyncPipeProperties(this ObjectIdCollection ids, params object[] pairs) // propertyName, value
        {
            if (ids.Count == 0) return;
            var doc = EDs.DOC();
            using (doc.LockDocument())
            {
                var csy = new ObjectIdCollection();
                EDs.Princ($"\nSyncPipeProperties: try to set to: " + string.Join(",", ids.ToList().Select(x => x.Handle)));
                EDs.Princ($"SyncPipeProperties: try to set pro/val: " + string.Join(",", pairs));
                var db = HostApplicationServices.WorkingDatabase;
                using (var tr = db.TransactionManager.StartTransaction())
                {
                    foreach (var id in ids)
                    {
                        // get object to write
                        var ent = tr.GetObject(id, OpenMode.ForWrite) as Entity;
                        if (ids.Count < 5) EDs.Princ($"SyncPipeProperties: " + ent + " " + ent.Bounds.HasValue);
                        // try point3d with no coordinate
                        if (ent != null && ent.Bounds.HasValue)
                        {
                            // Each entity is reread unrotated, so saved values stay in drawing
                            // coordinates.
                            var seg = new ItemSegment(ent, Matrix3d.Identity);
                            var B0 = seg.B;
                            // The loop steps by two and stops before the last index, so an odd
                            // trailing name without a value is ignored. With five entries, only
                            // pairs (0,1) and (2,3) are applied.
                            for (var i = 0; i < pairs.Length - 1; i += 2)
                            {
                                var propertyName = pairs[i].ToString();
                                var valueAfter = pairs[i + 1];

                                var valueBefore = seg.GetProperty(propertyName.ToString());

                                // Z12 values go through `ReadZ12` only and are never passed to
                                // `SetProperty`.
                                if (propertyName.Any("Z12"))
                                {
                                    seg.ReadZ12(valueAfter.ToString());
                                }
                                else
                                {
                                    seg.SetProperty(propertyName.ToString(), valueAfter);
                                    if (propertyName.Any("dimension"))
                                    {
                                        // The dimension text is parsed into B and H after the raw
                                        // value is stored. A wall drawn as an `Mline` has its
                                        // scale set to the new width, but only when the width
                                        // exceeds 1 and actually changed from the value read at
                                        // the start.
                                        seg.ReadBxH(valueAfter.ToString());
                                        EDs.Princ($" B/pp.B=" + B0 + "/" + seg.B + " e=" + ent?.GetType());
                                        if (seg.ItemType == ItemType.Wall && seg.B > 1 
                                            && !seg.B.Eq(B0) 
                                            && ent is Mline mline)
                                        {
                                            mline.Scale = seg.B;
                                        }
                                    }
                                    // change ItemType
                                    if (propertyName.Any("ItemType"))
                                    {
                                        // Khi hiệu chỉnh sẽ thêm xdata mới nhưng vẫn còn xdata cũ: cần xóa trước khi flag
                                        foreach (var iT in ItemBase.SupportItemType) ent.RemoveXdata(iT.XName());
                                        // All supported type tags are removed first.
                                        // `ReadProfiles` classifies by the first tag it finds, so
                                        // a leftover old tag could win over the new one.
                                        ent.AddXdata(seg.ItemType.XName(), new object[] { seg.ItemType.ToString(), propertyName });
                                    }
                                }
                                // Diagnostic output only for the first id of a small selection, to
                                // keep the command line short.
                                if (ids.Count < 10 && ids.IndexOf(id) == 0)
                                {
                                    var valueE = seg.GetProperty(propertyName.ToString());
                                    EDs.Princ($"Set pros=" + propertyName + " " + seg.GetProperty(propertyName.ToString()));
                                    if (valueBefore is List<string> value0List) EDs.Princ($" list0=" + value0List.Join(", "));
                                    if (valueAfter is List<string> value1List) EDs.Princ($" ss=" + value1List.Join(", "));
                                    if (valueE is List<string> value1List1) EDs.Princ($" list1=" + value1List1.Join(", "));
                                }
                            }

                            if (ids.Count == 1)
                            {
                                EDs.Princ($"SyncPipeProperties: \n" + seg.ToString());
                            }
                            // Floor segments are saved with empty item and coordinate lists.
                            if (seg.ItemType == ItemType.Floor)
                            {
                                seg.Items = new List<NamedLine>();
                                seg.Coordinates = new List<Point3d>();
                            }
                            // Each entity is saved inside the shared transaction. Nothing is
                            // written to the drawing unless the final commit runs.
                            seg.Save(ent);
                        }
                    }
                    tr.Commit();
                }
            }
        }

        /// <summary>
        /// Saves each segment onto the entity its `ObjectId` refers to, in one transaction. A null
        /// or empty list does nothing.
        /// </summary>
        public static void Sync(this List<ItemSegment> PlotTypes)
        {
            if (PlotTypes == null || PlotTypes.Count == 0) return;
            var doc = EDs.DOC();
            using (doc.LockDocument())
            {
                var pl = new ObjectIdCollection();
                var ed = doc.Editor;
                var db = HostApplicationServices.WorkingDatabase;
                using (var tr = db.TransactionManager.StartTransaction())
                {
                    var btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                    foreach (var i in PlotTypes)
                    {
                        EDs.Princ($"Sync: Preapare to sync id=" + i.ObjectId + " " + i.ToString());
                        var id = i.ObjectId;
                        // Null or erased ids are logged and skipped. The remaining segments are
                        // still saved.
                        if (id == ObjectId.Null || id.IsErased)
                        {
                            EDs.Princ($"Sync: Not found id=" + id + " " + id.Handle);
                        }
                        else
                        {
                            var ent = tr.GetObject(id, OpenMode.ForWrite) as Entity;
                            // Objects that are not entities, or that have no bounds, are skipped
                            // as well.
                            if (ent == null || !ent.Bounds.HasValue)
                            {
                                EDs.Princ($"Sync: Not found object null or not Bounds.HasValue=" + ent.ToXY());
                                continue;
                            }
                            i.Save(ent);
                        }
                    }
                    tr.Commit();
                }
            }
        }
    }
}
