/*
 * Gathers helpers that look up drawing objects, measure them, read or write their text and reshape
 * lines against a boundary. The ObjectId helpers open their own short transactions, so callers
 * pass only ids. FromHandleText, GetText and SetText use the working database, while TypeOf,
 * OwnerBlockName, OwnerId and BlockName use the active document's database. The Entity overloads
 * work on objects the caller already holds open. MoveAndExtend and Trim change the geometry of the
 * object passed in, and the caller keeps ownership of it.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;

namespace lorlaVik.AutoCad
{
    public static class Ents
    {

        /// <summary>
        /// Parses the handle as hexadecimal, so "1A" becomes handle 26. A parse failure, or a
        /// handle with no object, is swallowed and leaves ObjectId.Null.
        /// </summary>
        public static ObjectId FromHandleText(string handle)
        {
            ObjectId id = ObjectId.Null;
            try
            {
                var db = HostApplicationServices.WorkingDatabase;
                id = db.GetObjectId(false, new Handle(long.Parse(handle, System.Globalization.NumberStyles.AllowHexSpecifier)), 0);
            }
            catch { }
            return id;
        }

        // 230228 get GeometryCenter
        public static Point3d GeometryCenter(DBObject d)
        {
            var ent = d as Entity;
            return Coords.MidPoint(ent.Bounds.Value);
        }
        public static Point3d GeometryCenter(DBObjectCollection dbs)
        {
            var box = GeometricExtents(dbs);
            return Coords.MidPoint(box);
        }
        /// <summary>
        /// Builds one box from the bounds of every entity that has bounds, skipping anything else.
        /// The first such box seeds the result because a default Extents3d would otherwise add a
        /// spurious corner. When nothing qualifies, the default Extents3d is returned.
        /// </summary>
        public static Extents3d GeometricExtents(DBObjectCollection dbs)
        {
            Extents3d box = new Extents3d();
            bool first = true;
            foreach (DBObject db in dbs)
            {
                Entity entity = db as Entity;
                if (entity != null && entity.Bounds.HasValue)
                {
                    if (first)
                    {
                        box = entity.Bounds.Value;
                        first = false;
                    }
                    else
                        box.AddExtents(entity.Bounds.Value);
                }
            }
            return box;
        }

        public static System.Type TypeOf(this ObjectId id)
        {
            System.Type t = null;
            using (Transaction tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                DBObject d = tr.GetObject(id, OpenMode.ForRead);
                t = d.GetType();
                tr.Commit();
            }
            return t;
        }
        /// <summary>
        /// Returns the name only when the entity's owner opens as a BlockReference; any other
        /// owner, or a non-entity id, gives "". The transaction is aborted because nothing was
        /// changed.
        /// </summary>
        public static string OwnerBlockName(ObjectId m_objId)
        {
            string name = "";
            using (Transaction tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                var ent = tr.GetObject(m_objId, OpenMode.ForRead) as Entity;
                if (ent != null)
                {
                    var brf = tr.GetObject(ent.OwnerId, OpenMode.ForRead) as BlockReference;
                    if (brf != null)
                        name = brf.Name;
                }
                tr.Abort();
            }
            return name;
        }
        public static ObjectId OwnerId(ObjectId m_objId)
        {
            // CurrentSpaceId is the fallback that comes back when the id does not open as an
            // Entity.
            ObjectId name = Application.DocumentManager.MdiActiveDocument.Database.CurrentSpaceId;
            using (Transaction tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                var ent = tr.GetObject(m_objId, OpenMode.ForRead) as Entity;
                if (ent != null)
                {
                    name = (ent as DBObject).OwnerId;
                }
                tr.Abort();
            }
            return name;
        }

        public static string BlockName(ObjectId m_objId)
        {
            string name = "";
            using (Transaction tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                var ent = tr.GetObject(m_objId, OpenMode.ForRead) as Entity;
                if (ent != null)
                {
                    // The cast throws for any entity that is not a BlockReference, and the catch
                    // leaves the name as "".
                    try
                    {
                        var brf = (BlockReference)ent;
                        name = brf.Name;
                    }
                    catch { }
                }
                tr.Abort();
            }
            return name;
        }
        #region SET GET TEXT
        //   220623 Ents
        public static void SetText(this ObjectId id, string str) => Textstring(id, str);
        public static string GetText(this ObjectId id) => Textstring(id);
        /// <summary>
        /// A null str selects reading: the text is returned from inside the using block, so that
        /// transaction ends without a commit. Otherwise the entity, opened for read, is handed to
        /// the Entity overload, which upgrades it before writing, and the change is committed. The
        /// setter path returns "".
        /// </summary>
        private static string Textstring(this ObjectId id, string str = null)
        {
            using (var trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                var ent = trans.GetObject(id, OpenMode.ForRead) as Entity;
                if (str == null) return Textstring(ent);
                Textstring(ent, str);
                trans.Commit();
            }
            return "";
        }
        public static void SetText(this Entity ent, string str) => Textstring(ent, str);
        public static string GetText(this Entity ent) => Textstring(ent);
        private static string Textstring(this Entity ent, string str = null)
        {

            // AttributeReference and AttributeDefinition derive from DBText, so they are tested
            // first. An attribute definition therefore yields its Tag rather than its TextString.
            // An entity of any other type reads as "".
            if (str == null)
            {
                AttributeReference attr = ent as AttributeReference;
                if (attr != null)
                    return attr.TextString;
                AttributeDefinition attdef = ent as AttributeDefinition;
                if (attdef != null)
                    return attdef.Tag;
                MText mt = ent as MText;
                if (mt != null)
                    return mt.Text;
                DBText dt = ent as DBText;
                if (dt != null)
                    return dt.TextString;
            }
            else
            {
                // The upgrade is attempted blindly; if it throws, for example because the entity
                // is already open for write, the error is ignored and the assignments are still
                // tried.
                try { ent.UpgradeOpen(); } catch { }
                AttributeReference attr = ent as AttributeReference;
                if (attr != null)
                    attr.TextString = str;
                // These are separate ifs, so an AttributeDefinition also has its TextString set by
                // the DBText check below, and an AttributeReference is assigned twice through the
                // same property.
                AttributeDefinition attdef = ent as AttributeDefinition;
                if (attdef != null)
                    attdef.Tag = str;
                MText mt = ent as MText;
                if (mt != null)
                    mt.Contents = str;
                DBText dt = ent as DBText;
                if (dt != null)
                    dt.TextString = str;
            }
            return "";
        }
        #endregion
        #region MoveAndExtend
        /// <summary>
        /// Repeats the displacement and extension for as long as the line meets the boundary
        /// exactly twice. Each pass records the new end points and counts one step. The loop also
        /// stops once a pass leaves the end points where they were.
        /// </summary>
        public static int MoveAndExtend(this Line obj, Curve BoundaryObj, Vector3d v3d, ref Point3dCollection outpts) 
        {
            int count = 0;
            while (MoveAndExtend(obj, BoundaryObj, v3d, Intersect.ExtendThis))
            {
                // With count > 0 this call has already added a pair, so the last two entries exist
                // and are compared with the new end points.
                if (count > 0 && obj.StartPoint.IsEqualTo(outpts[outpts.Count - 2]) && obj.EndPoint.IsEqualTo(outpts[outpts.Count - 1]))
                    break;
                outpts.Add(obj.StartPoint);
                outpts.Add(obj.EndPoint);
                count++;
            }
            return count;
        }
        public static bool MoveAndExtend(this Line obj, Curve BoundaryObj, Vector3d v3d, Intersect intersect = Intersect.ExtendThis)
        {
            // Vectors shorter than 1e-10 skip the displacement, so a zero vector only re-extends
            // the line in place.
            if (v3d.Length > 1e-10)
                obj.TransformBy(Matrix3d.Displacement(v3d));
            return MoveAndExtend(obj, BoundaryObj, intersect);
        }
        public static bool MoveAndExtend(this Line obj, Curve BoundaryObj, Intersect intersect = Intersect.ExtendThis)
        {
            Point3dCollection p3ds = new Point3dCollection();
            // ExtendThis lets the line be treated as unbounded when it is intersected with the
            // boundary, so a line that is short of the boundary still finds its crossings.
            obj.IntersectWith(BoundaryObj, intersect, p3ds, IntPtr.Zero, IntPtr.Zero);

            if (p3ds.Count == 2)
            {
                // The dot product of the crossing direction and the line direction, in XY only,
                // keeps the line's orientation. For example, a line from (0,0) to (10,0) with
                // crossings (5,0) and (-3,0) gives (-8,0)·(10,0) = -80, so the start becomes
                // (-3,0) and the end becomes (5,0).
                Vector2d v2dtar = new Vector2d(p3ds[1].X - p3ds[0].X, p3ds[1].Y - p3ds[0].Y);
                Vector2d v2dsrc = new Vector2d(obj.EndPoint.X - obj.StartPoint.X, obj.EndPoint.Y - obj.StartPoint.Y);
                var anspro = v2dtar.X * v2dsrc.X + v2dtar.Y * v2dsrc.Y;
                if (anspro > 0)
                {
                    obj.StartPoint = p3ds[0];
                    obj.EndPoint = p3ds[1];
                }
                else
                {
                    obj.StartPoint = p3ds[1];
                    obj.EndPoint = p3ds[0];
                }
                return true;
            }
            else
                return false;
        }
        public static bool Trim(Curve obj, Curve BoundaryObj, Intersect intersect = Intersect.ExtendThis)
        {
            Point3dCollection p3ds = new Point3dCollection();
            obj.IntersectWith(BoundaryObj, intersect, p3ds, IntPtr.Zero, IntPtr.Zero);

            // Unlike MoveAndExtend, this accepts any curve and two or more crossings, but only the
            // first two are used for the new ends.
            if (p3ds.Count >= 2)
            {
                Vector2d v2dtar = new Vector2d(p3ds[1].X - p3ds[0].X, p3ds[1].Y - p3ds[0].Y);
                Vector2d v2dsrc = new Vector2d(obj.EndPoint.X - obj.StartPoint.X, obj.EndPoint.Y - obj.StartPoint.Y);
                var anspro = v2dtar.X * v2dsrc.X + v2dtar.Y * v2dsrc.Y;
                if (anspro > 0)
                {
                    obj.StartPoint = p3ds[0];
                    obj.EndPoint = p3ds[1];
                }
                else
                {
                    obj.StartPoint = p3ds[1];
                    obj.EndPoint = p3ds[0];
                }
                return true;
            }
            else
                return false;
        }
        #endregion

        #region TEXT SIZE       
        /// <summary>
        /// The value argument is returned unchanged when the entity is null or has no bounds.
        /// </summary>
        public static double ExtendWidth(Entity e, double value = 0)
        {
            double v = value;
            if (e != null && e.Bounds.HasValue)
                v = e.Bounds.Value.MaxPoint.X - e.Bounds.Value.MinPoint.X;
            return v;
        }
        public static double ExtendHeight(Entity e, double value = 0)
        {
            double v = value;
            if (e != null && e.Bounds.HasValue)
                v = e.Bounds.Value.MaxPoint.Y - e.Bounds.Value.MinPoint.Y;
            return v;
        }

        public static double TextHeight(this Entity e, double value = 0)
        {
            double v = value;

            // The bounding-box height is the default. For the text types below, the stored text
            // height replaces it; for example, a DBText with Height 2.5 whose box is 3.1 tall
            // gives 2.5.
            if (e != null && e.Bounds.HasValue)
                v = e.Bounds.Value.MaxPoint.Y - e.Bounds.Value.MinPoint.Y;

            DBText ss = e as DBText;
            if (ss != null)
                v = ss.Height;
            else
            {
                MText mt = e as MText;
                if (mt != null)
                {
                    v = mt.Height;
                }
                else
                {
                    AttributeDefinition ad = e as AttributeDefinition;
                    if (ad != null)
                        v = ad.Height;
                    else
                    {
                        AttributeReference ar = e as AttributeReference;
                        if (ar != null)
                            v = ar.Height;
                    }
                }
            }
            return v;
        }
        #endregion
    }
}
