/*
 * Lookups and edits keyed by ObjectId or entity: turning handle text into ids, finding owner and
 * block names, reading and writing text contents, combining extents, and moving, extending or
 * trimming lines against a boundary curve. Several id helpers open objects through GetDBObject,
 * while BlockName runs its own transaction. The text-extends helpers change a numeric property by
 * name through GetPropertyValue and SetPropertyValue and return the old value.
 */
using static Autodesk.AutoCAD.DatabaseServices.BlockTableRecord;
namespace lorlaVik.AutoCad
{
    public static class Ents
    {
        /// <summary>
        /// Parses the text as hexadecimal, so "1A3" becomes handle 419, and looks it up in the
        /// current database without creating an id. Empty input returns the null id. A parse or
        /// lookup failure shows the exception message and also returns the null id.
        /// </summary>
        public static ObjectId FromHandleText(string handle)
        {
            if (string.IsNullOrEmpty(handle)) return new ObjectId();
            try
            {
                return DBs.curDb().GetObjectId(false, new Handle(Convert.ToInt64(handle, 16)), 0);
            }
            catch (System.Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
            return new ObjectId();
        }

        /// <summary>
        /// A non-entity gives the origin.
        /// </summary>
        public static Point3d GeometryCenter(DBObject d)
        {
            if (d is Entity e) return e.GeometryCenter();
            return new ();
        }

        /// <summary>
        /// Centre of the combined extents of all entity members, including Z, whereas
        /// Entity.GeometryCenter sets Z to 0. A collection with no entities gives the origin.
        /// </summary>
        public static Point3d GeometryCenter(DBObjectCollection dbs)
        {
            var list = dbs.ToList<Entity>();
            if (list is null || list.Count == 0) return Point3d.Origin;
            var extents = list.GetExtents();
            return new Point3d((extents.MinPoint.X + extents.MaxPoint.X) / 2, 
                (extents.MinPoint.Y + extents.MaxPoint.Y) / 2,
                (extents.MinPoint.Z + extents.MaxPoint.Z) / 2);
        }

        /// <summary>
        /// Combined extents of the entity members, or a default Extents3d when there are none.
        /// </summary>
        public static Extents3d GeometricExtents(DBObjectCollection dbs)
        {
            var list = dbs.ToList<Entity>();
            if (list is null || list.Count == 0) return new ();
            var extents = list.GetExtents();
            return extents;
        }

        /// <summary>
        /// Returns null for a null or invalid id, and for an object that cannot be opened or is
        /// disposed.
        /// </summary>
        public static System.Type TypeOf(this ObjectId id)
        {
            if(id.IsNull || !id.IsValid) return default;
            var d = id.GetDBObject();
            if (d is null || d.IsDisposed) return default;
            return d.GetType();
        }

        /// <summary>
        /// Name of the block table record that owns the object, such as *Model_Space for
        /// model-space entities. An owner that is not a block table record, or no owner, gives an
        /// empty string.
        /// </summary>
        public static string OwnerBlockName(ObjectId m_objId)
        {
            var e = m_objId.GetDBObject();
            var btrId = e.OwnerId;
            if(btrId != ObjectId.Null)
            {
                if (btrId.GetDBObject() is BlockTableRecord block)
                    return block.Name;
            }
            return string.Empty;
        }

        public static ObjectId OwnerId(ObjectId m_objId)
        {
            var e = m_objId.GetDBObject();
            var btrId = e.OwnerId;
            if (btrId != ObjectId.Null) return btrId;
            return default(ObjectId);
        }

        /// <summary>
        /// For a dynamic block reference, the name comes from DynamicBlockTableRecord, which is the
        /// definition the reference was inserted from rather than an anonymous record it may point
        /// to. The id must be a BlockReference, because the cast throws otherwise. The transaction
        /// is disposed without a commit, which is enough for reading.
        /// </summary>
        public static string BlockName(ObjectId m_objId)
        {
            Transaction tr = ED().BeginTransaction();
            using (tr)
            {
                BlockTableRecord block;
                BlockReference blockRef = (BlockReference)tr.GetObject(m_objId, OpenMode.ForRead);
                if (blockRef.IsDynamicBlock)
                {
                    ObjectId btrID = blockRef.DynamicBlockTableRecord;
                    block = (BlockTableRecord)tr.GetObject(btrID, OpenMode.ForRead);
                }
                else
                {
                    ObjectId btrID = blockRef.BlockTableRecord;
                    block = (BlockTableRecord)tr.GetObject(btrID, OpenMode.ForRead);
                }
                return block.Name;
            }
        }

        public static void SetText(this ObjectId id, string str) => id.SetEntity(d => d.SetText(str));

        /// <summary>
        /// MText returns Contents, which keeps inline formatting codes; other types return an empty
        /// string.
        /// </summary>
        public static string GetText(this ObjectId id)
        {
            var d = id.GetDBObject();
            if (d is null || d.IsDisposed) return string.Empty;
            if (d is DBText t) return t.TextString;
            else if (d is MText m) return m.Contents;
            return string.Empty;
        }

        /// <summary>
        /// Only DBText and MText are changed; other entities are left as they are.
        /// </summary>
        public static void SetText(this Entity ent, string str)
        {
            switch (ent)
            {
                case DBText t:
                    t.TextString = str;
                    break;
                case MText m:
                    m.Contents = str;
                    break;
                default:
                    break;
            }
        }

        public static string GetText(this Entity ent)
        {
            switch (ent)
            {
                case DBText t: return t.TextString;
                case MText m: return m.Contents;
            }
            return string.Empty;
        }
        #region MoveAndExtendandTrim
        /// <summary>
        /// Moves the line by v3d and returns Move's code when it is non-zero. Otherwise it finds
        /// the boundary's closest point to the line start: if that point is one of the boundary's
        /// ends, the line's end point goes to MoveAndExtendTop, else its start point does. The code
        /// is 4 or 0 when the line's closest point to the boundary start is the other end of the
        /// line, 41 or 1 plus a Relation value when it is not, and 5 or 2 plus two Relation values
        /// when MoveAndExtendTop returns false. Null arguments or a zero vector return 0.
        /// </summary>
        public static int MoveAndExtend(this Line obj,
            Curve BoundaryObj, Vector3d v3d, ref Point3dCollection outpts)
        {
            if (obj == null || BoundaryObj == null || v3d == default) return default;
            int mas = obj.Move(v3d, out outpts);
            if (mas != 0) return mas;
            var btrPt = BoundaryObj.GetClosestPointTo(obj.StartPoint, false);
            var liPt = obj.GetClosestPointTo(BoundaryObj.StartPoint, false);
            return
                //bt
                btrPt.IsEqualTo(BoundaryObj.StartPoint, Epsilon) ||
                    btrPt.IsEqualTo(BoundaryObj.EndPoint, Epsilon) ? obj.MoveAndExtendTop(obj.EndPoint, btrPt, v3d) ?
                //bs
                liPt.IsEqualTo(obj.StartPoint) ?
                                                             4 : 41 + obj.EndPoint.Relation(BoundaryObj) :
                //bm
                5 + btrPt.Relation(obj) + obj.EndPoint.Relation(BoundaryObj) : obj.MoveAndExtendTop(obj.StartPoint, btrPt, v3d) ?
                //s
                liPt.IsEqualTo(obj.EndPoint) ?
                       0 : 1 + obj.StartPoint.Relation(BoundaryObj) :
                //m
                2 + btrPt.Relation(obj) + obj.StartPoint.Relation(BoundaryObj);
        }

        /// <summary>
        /// Moves the line and, unless Move reports true, extends it to the boundary using the given
        /// Intersect mode. Null arguments or a zero vector return false.
        /// </summary>
        public static bool MoveAndExtend(this Line obj,
            Curve BoundaryObj, Vector3d v3d, Intersect intersect = Intersect.ExtendThis)
        {
            if (obj == null || BoundaryObj == null || v3d == default) return default;
            if (obj.Move(v3d, "MoveAndTrim", out var _1, out var _2)) return true;
            return BoundaryObj.Extend(obj, intersect);
        }

        public static bool MoveAndExtend(this Line obj,
            Curve BoundaryObj, Intersect intersect = Intersect.ExtendThis)
        {
            if (obj == null || BoundaryObj == null) return default;
            return BoundaryObj.Extend(obj, intersect);
        }

        /// <summary>
        /// Collects the points where obj meets the boundary under the given Intersect mode and
        /// trims obj at them with TrimSurplus. No intersections, or a null, erased or disposed
        /// curve, give false.
        /// </summary>
        public static bool Trim(Curve obj,
            Curve BoundaryObj, Intersect intersect = Intersect.ExtendThis)
        {
            if (obj == null || obj.Erased || obj.IsDisposed ||
                BoundaryObj == null || BoundaryObj.Erased || BoundaryObj.IsDisposed) return default;
            Point3dCollection pts = new();
            obj.IntersectWith(BoundaryObj, intersect, pts, default, default);
            return pts.Count != 0 ? obj.TrimSurplus(pts) : default;
        }
        #endregion
        #region TextExtends

        /// <summary>Extends the width of text.</summary>
        /// <param name="e">The entity.</param>
        /// <param name="value">The amount to add.</param>
        /// <exception cref="System.ArgumentException"></exception>
        public static double ExtendWidth(Entity e, double value = 0)
        {
            if (e.GetPropertyValue("Width", out object value2))
                e.SetPropertyValue("Width", value2.CastTo<double>() + value);
            else throw new System.ArgumentException($"{e.Handle} -> No applicable property");
            // Returns the width read before the change: a width of 2 with value 0.5 becomes 2.5
            // and 2 is returned. With the default value of 0, the property is written back
            // unchanged, so the call only reads it.
            return value2.CastTo<double>();
        }

        /// <summary>Extends the height.</summary>
        /// <param name="e">The entity.</param>
        /// <param name="value">The amount to add.</param>
        /// <exception cref="System.ArgumentException"></exception>
        public static double ExtendHeight(Entity e, double value = 0)
        {
            if (e.GetPropertyValue("Height", out object value2))
                e.SetPropertyValue("Height", value2.CastTo<double>() + value);
            else throw new System.ArgumentException($"{e.Handle} -> No applicable property");
            // Returns the height read before the change; for example, height 3 with value -1
            // becomes 2 and 3 is returned.
            return value2.CastTo<double>();
        }

        /// <summary>Extends the text height.</summary>
        /// <param name="e">The entity.</param>
        /// <param name="value">The amount to add.</param>
        /// <exception cref="System.ArgumentException"></exception>
        public static double TextHeight(this Entity e, double value = 0)
        {
            if (e.GetPropertyValue("TextHeight", out object value2))
                e.SetPropertyValue("TextHeight", value2.CastTo<double>() + value);
            else throw new System.ArgumentException($"{e.Handle} -> No applicable property");
            // Returns the text height read before the change; for example, 2.5 with value 0.5
            // becomes 3 and 2.5 is returned.
            return value2.CastTo<double>();
        }
        #endregion
    }
}
