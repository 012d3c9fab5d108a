/*
 * Tags closed shapes as floors. It takes polylines, regions or hatches, either given as ids or
 * picked by the user. Regions are cloned and hatches converted to regions, and both are turned
 * into a single polyline. Each source entity then receives its own copy of the floor segment,
 * saved onto it, plus Floor Xdata holding the segment's text form.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using System;
using System.Collections.Generic;
using System.Linq;
using lorlaVik.AutoCad;

namespace PrireTia
{
    internal static class FloorConvert
    {
        public static List<ObjectId> BRRecognizeFloors(this ItemSegment pp, List<ObjectId> ids = null)
        {
            List<ObjectId> result = new();
            var ed = Curs.Editor;
            if (ids == null) ids = ed.Select(0, "*POLYLINE,REGION,HATCH");
            // When nothing is given or picked, nothing is opened and an empty list is returned.
            if (ids.Count < 1) return result;

            using (Curs.LockDocument())
            {
                var db = Curs.Database;
                using (var tr = Curs.StartTransaction(db))
                {
                    BlockTableRecord btr = tr.GetBlockTableRecord(OpenMode.ForWrite);
                    var errs = new Dictionary<Curve, Entity>();
                    foreach (ObjectId id in ids)
                    {
                        var ent = tr.GetObject(id, OpenMode.ForWrite) as Entity;
                        // Entities without bounds are skipped.
                        if (ent == null || ent.Bounds == null) continue;
                        switch (ent)
                        {
                            case Curve cc:
                                // The key is the outline curve, and the value is the entity that
                                // receives the tags. For a curve, both are the same object.
                                errs.Add(cc, ent);
                                break;
                            default:
                                Region? reg = null;
                                if (ent is Region rg) reg = rg.Clone() as Region;
                                else if (ent is Hatch ha) reg = ha.ToRegion();
                                if (reg != null) errs.Add(reg.ToPolylineSingle(), ent);
                                break;
                        }
                    }

                    foreach (var item in errs)
                    {
                        // Each entity gets its own clone, so saving onto one entity does not
                        // change the shared pp.
                        ItemSegment pk = pp.Clone();
                        pk.Save(item.Value);
                        item.Value.AddXdata(ItemType.Floor.XName(), ObjectId.Null, pk.ToString());
                    }

                    tr.Commit();
                }
            }

            return result;
        }


    }
}
