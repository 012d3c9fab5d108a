/*
 * Four overloads turn a list of object ids into Insert snapshots, either returning Insert or a
 * subtype T, and either opening through a given transaction or without one. Each opens the id,
 * skips anything that is not a BlockReference, copies its geometry, attributes, attribute ids,
 * dynamic properties and XData, and keeps the item only when CheckDynamicBlockIsLayoutLayout
 * returns true. Only the generic overloads set LayerId. The OpenMode is passed to the attribute
 * reads and, in the transaction overloads, also to opening the object.
 */
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik.Common;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad.BaseObject
{
    public static class InsertExtensions
    {
        /// <summary>
        /// Objects are opened with Utils.GetObject(id) and no mode, so om affects only the
        /// attribute reads here. An empty list gives an empty result.
        /// </summary>
        public static List<Insert> ReadInserts(this List<ObjectId> ids, OpenMode om = OpenMode.ForRead)
        {
            var trs = new List<Insert>();
            foreach (var id in ids)
                if (Utils.GetObject(id) is BlockReference br)
                {
                    // Values are copied at read time, so later edits to the block show only
                    // through the stored BlockReference.
                    Insert item = new()
                    {
                        BlockReference = br,
                        Position = br.Position,
                        Layer = br.Layer,
                        ObjectId = br.ObjectId,
                        Extents3d = br.GetExtents3d(),
                        ScaleFactors = br.ScaleFactors,
                        BlockTransform = br.BlockTransform,
                        Rotation = br.Rotation,
                        RealName = br.RealName(),
                    };


                    item.BlockTableRecord = br.BlockTableRecord;
                    item.Attributes = br.AttributeCollection.ToDictionary(id, om);
                    item.AttributeIDs = br.AttributeCollection.ToDictionaryOfId(id, om);
                    item.DynamicProperties = br.DynamicProperties();
                    item.XData = br.XData;

                    // The item is fully built before this check, and it is dropped when the check
                    // fails.
                    if (br.CheckDynamicBlockIsLayoutLayout())
                        trs.Add(item);
                }
            return trs;
        }

        /// <summary>
        /// Objects are opened through tr with om, so the BlockReference stored in each item comes
        /// from that transaction and is meant to be used while it is open.
        /// </summary>
        public static List<Insert> ReadInserts(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead)
        {
            var trs = new List<Insert>();
            foreach (var id in ids)
                if (Utils.GetObject(id, tr, om) is BlockReference br)
                {
                    Insert item = new()
                    {
                        BlockReference = br,
                        Position = br.Position,
                        Layer = br.Layer,
                        ObjectId = br.ObjectId,
                        Extents3d = br.GetExtents3d(),
                        ScaleFactors = br.ScaleFactors,
                        BlockTransform = br.BlockTransform,
                        Rotation = br.Rotation,
                        RealName = br.RealName(),
                    };


                    item.BlockTableRecord = br.BlockTableRecord;
                    item.Attributes = br.AttributeCollection.ToDictionary(id, om);
                    item.AttributeIDs = br.AttributeCollection.ToDictionaryOfId(id, om);
                    item.DynamicProperties = br.DynamicProperties();
                    item.XData = br.XData;

                    if (br.CheckDynamicBlockIsLayoutLayout())
                        trs.Add(item);
                }
            return trs;
        }
        /// <summary>
        /// The out value from GetObject is discarded.
        /// </summary>
        public static List<T> ReadInserts<T>(this List<ObjectId> ids, OpenMode om = OpenMode.ForRead) where T : Insert
        {
            var trs = new List<T>();
            foreach (var id in ids)
                if (Utils.GetObject(id, out _, om) is BlockReference br)
                {
                    // T is created by reflection; if GetInstance fails, `as T` yields null and the
                    // next assignment throws.
                    T item = typeof(T).GetInstance() as T;
                    item.BlockReference = br;
                    item.Position = br.Position;
                    item.Layer = br.Layer;
                    item.ObjectId = br.ObjectId;
                    item.Extents3d = br.GetExtents3d();
                    item.ScaleFactors = br.ScaleFactors;
                    item.BlockTransform = br.BlockTransform;
                    item.Rotation = br.Rotation;
                    item.RealName = br.RealName();


                    item.LayerId = ids[trs.Count].GetLayerID(item.Layer);
                    item.BlockTableRecord = br.BlockTableRecord;
                    item.Attributes = br.AttributeCollection.ToDictionary(id, om);
                    item.AttributeIDs = br.AttributeCollection.ToDictionaryOfId(id, om);
                    item.DynamicProperties = br.DynamicProperties();
                    item.XData = br.XData;

                    if (br.CheckDynamicBlockIsLayoutLayout())
                        trs.Add(item);
                }
            return trs;
        }


        /// <summary>
        /// The same as the generic overload above, but opening each id through tr with om.
        /// </summary>
        public static List<T> ReadInserts<T>(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead) where T : Insert
        {
            var trs = new List<T>();
            foreach (var id in ids)
                if (Utils.GetObject(id, tr, om) is BlockReference br)
                {
                    T item = typeof(T).GetInstance() as T;
                    item.BlockReference = br;
                    item.Position = br.Position;
                    item.Layer = br.Layer;
                    item.ObjectId = br.ObjectId;
                    item.Extents3d = br.GetExtents3d();
                    item.ScaleFactors = br.ScaleFactors;
                    item.BlockTransform = br.BlockTransform;
                    item.Rotation = br.Rotation;
                    item.RealName = br.RealName();


                    item.LayerId = ids[trs.Count].GetLayerID(item.Layer);
                    item.BlockTableRecord = br.BlockTableRecord;
                    item.Attributes = br.AttributeCollection.ToDictionary(id, om);
                    item.AttributeIDs = br.AttributeCollection.ToDictionaryOfId(id, om);
                    item.DynamicProperties = br.DynamicProperties();
                    item.XData = br.XData;

                    if (br.CheckDynamicBlockIsLayoutLayout())
                        trs.Add(item);
                }
            return trs;
        }
    }
}
