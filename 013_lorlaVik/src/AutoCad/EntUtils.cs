using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace lorlaVik.AutoCad
{



    using ADB = Autodesk.AutoCAD.DatabaseServices;
    using ADW = Autodesk.AutoCAD.Windows;
    using Autodesk.AutoCAD.GraphicsInterface;

    public static class Ents
    {
        public static ADB.ObjectId FromHandleText(string handle)
        {
            ADB.ObjectId id = ADB.ObjectId.Null;
            try
            {
                // The handle text is parsed as hexadecimal, so "1A" is read as handle 26. Any
                // parse or lookup failure falls through to ObjectId.Null.
                id = HostApplicationServices.WorkingDatabase.GetObjectId(false, new ADB.Handle(long.Parse(handle, System.Globalization.NumberStyles.AllowHexSpecifier)), 0);
            }
            catch { }
            return id;
        }

        /// <summary>
        /// 取實體幾何中心點，實體尺寸要有寬高，如塊、圖檔等
        /// </summary>
        public static Point3d GeometryCenter(this DBObject d)
        {
            Entity ent = d as Entity;
            // Bounds.Value throws when the entity has no extents, so this overload needs an entity
            // with width and height.
            return Coords.MidPoint(ent.Bounds.Value);
        }

        public static Point3d GeometryCenter(DBObjectCollection dbs)
        {
            Extents3d ext = GeometricExtents(dbs);
            return Coords.MidPoint(ext);
        }

        public static Extents3d GeometricExtents(DBObjectCollection dbs)
        {
            Extents3d ext = new Extents3d();
            bool found = false;
            foreach (DBObject db in dbs)
            {
                Entity ent = db as Entity;
                // Entities without bounds are skipped. If none have bounds, the default Extents3d
                // is returned unchanged.
                if (ent != null && ent.Bounds.HasValue)
                {
                    if (found) ext.AddExtents(ent.Bounds.Value);
                    else ext = ent.Bounds.Value;
                    found = true;
                }
            }
            return ext;
        }


        /// <summary>
        /// 物件類別
        /// </summary>
        public static System.Type TypeOf(this ObjectId id)
        {
            System.Type r = null;
            using (Transaction t = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                DBObject dbObj = t.GetObject(id, OpenMode.ForRead) as DBObject;
                r = dbObj.GetType();
                t.Commit();
            }
            return r;
        }


        /// <summary>
        /// 取塊參考的名稱
        /// </summary>
        public static string OwnerBlockName(ObjectId m_objId)
        {
            string Relstr = "";
            using (Transaction trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                Entity ent = trans.GetObject(m_objId, OpenMode.ForRead) as Entity;
                if (ent != null)
                {
                    // The owner is looked up as a BlockReference. An entity owned by a block table
                    // record yields an empty name.
                    BlockReference br = trans.GetObject(ent.OwnerId, OpenMode.ForRead) as BlockReference;
                    if (br != null) Relstr = br.Name;
                }

                trans.Abort();
            }
            return Relstr;
        }

        public static ObjectId OwnerId(ObjectId m_objId)
        {
            // If the id does not open as an Entity, the current space id is returned instead.
            ObjectId rid = Application.DocumentManager.MdiActiveDocument.Database.CurrentSpaceId;
            using (Transaction trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                Entity ent = trans.GetObject(m_objId, OpenMode.ForRead) as Entity;
                if (ent != null)
                {
                    rid = ent.OwnerId;
                }
                trans.Abort();
            }
            return rid;
        }

        /// <summary>
        /// 取塊參考記錄名稱
        /// </summary>
        public static string BlockName(ObjectId m_objId)
        {
            string r = "";
            using (Transaction trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                Entity ent = trans.GetObject(m_objId, OpenMode.ForRead) as Entity;
                if (ent != null)
                {
                    try
                    {
                        // A failed cast is caught, so entities that are not block references give
                        // an empty string.
                        var br = (BlockReference)(object)ent;
                        r = br.Name;
                    }
                    catch { }
                }
                trans.Abort();
            }
            return r;
        }

        /// <summary>
        /// 設定文字內容(單行)
        /// </summary>
        public static void SetText(this ADB.ObjectId id, string str)
        {
            Textstring(id, str);
        }

        /// <summary>
        /// 取文字內容(單行)
        /// </summary>
        public static string GetText(this ADB.ObjectId id)
        {
            return Textstring(id);
        }

        private static string Textstring(this ADB.ObjectId id, string str = null)
        {
            using (Transaction trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                var Text = trans.GetObject(id, OpenMode.ForRead) as Entity;
                // On a read, the value is returned while the transaction is still open, so it is
                // disposed without a commit.
                if (str == null) return Textstring(Text);
                Textstring(Text, str);
                trans.Commit();
            }
            return "";
        }

        /// <summary>
        /// 設定文字內容(單行)
        /// </summary>
        public static void SetText(this ADB.Entity ent, string str)
        {
            Textstring(ent, str);
        }

        /// <summary>
        /// 取文字內容(單行)
        /// </summary>
        public static string GetText(this ADB.Entity ent)
        {
            return Textstring(ent);
        }

        private static string Textstring(this Entity ent, string str = null)
        {
            if (str == null)
            {
                var AttributeReference = ent as AttributeReference;
                if (AttributeReference != null) return AttributeReference.TextString;
                var AttributeDefinition = ent as AttributeDefinition;
                // For an attribute definition, the tag is read and written rather than its default
                // text.
                if (AttributeDefinition != null) return AttributeDefinition.Tag;
                var MText = ent as MText;
                if (MText != null) return MText.Text;
                var DBText = ent as DBText;
                if (DBText != null) return DBText.TextString;
            }
            else
            {
                // UpgradeOpen is attempted so a write works whether the entity was opened for read
                // or already for write. The failure is ignored.
                try { ent.UpgradeOpen(); } catch { }
                var AttributeReference = ent as AttributeReference;
                if (AttributeReference != null) AttributeReference.TextString = str;
                var AttributeDefinition = ent as AttributeDefinition;
                if (AttributeDefinition != null) AttributeDefinition.Tag = str;
                var MText = ent as MText;
                // MText is written through Contents but read through Text, so formatting codes
                // passed in are kept. What is read back may differ from what was written.
                if (MText != null) MText.Contents = str;
                var DBText = ent as DBText;
                if (DBText != null) DBText.TextString = str;
            }
            return "";
        }

        /// <summary>
        /// 只在 line_a 目前的角度上調整長度，使 line_a 與 BoundaryObj 相交，x1,y1,x2,y2 都會變動
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="BoundaryObj"></param>
        /// <param name="v3d"></param>
        /// <param name="outpts"></param>
        /// <returns></returns>
        public static int MoveAndExtend(this Line obj, Curve BoundaryObj, Vector3d v3d, ref Point3dCollection outpts)
        {
            var i = 0;
            // The loop keeps going for as long as each shift still yields two intersections, and
            // every pass adds the shifted line's two endpoints to outpts. The count returned is
            // the number of passes, which is half the number of points added.
            while (MoveAndExtend(obj, BoundaryObj, v3d))
            {
                outpts.Add(obj.StartPoint);
                outpts.Add(obj.EndPoint);
                i++;
                if (v3d.Length <= 1E-10) break;
            }
            return i;
        }

        /// <summary>
        /// 只在 line_a 目前的角度上調整長度，使 line_a 與 BoundaryObj 相交，x1,y1,x2,y2 都會變動
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="BoundaryObj"></param>
        /// <param name="v3d"></param>
        /// <param name="intersect"></param>
        /// <returns></returns>
        public static bool MoveAndExtend(this Line obj, Curve BoundaryObj, Vector3d v3d, Intersect intersect = Intersect.ExtendThis)
        {
            // Shifts below 1E-10 are skipped, so a zero vector only re-fits the line where it
            // lies.
            if (v3d.Length > 1E-10) obj.TransformBy(Matrix3d.Displacement(v3d));
            return MoveAndExtend(obj, BoundaryObj, intersect);
        }

        public static bool MoveAndExtend(this Line obj, Curve BoundaryObj, Intersect intersect = Intersect.ExtendThis)
        {
            Point3dCollection pts = new Point3dCollection();
            obj.IntersectWith(BoundaryObj, intersect, pts, IntPtr.Zero, IntPtr.Zero);
            // The line is reset only when the boundary is met at exactly two points. With one,
            // three or more intersections it is left unchanged and false is returned.
            if (pts.Count == 2)
            {
                var v1 = new Vector2d(pts[1].X - pts[0].X, pts[1].Y - pts[0].Y);
                var v2 = new Vector2d(obj.EndPoint.X - obj.StartPoint.X, obj.EndPoint.Y - obj.StartPoint.Y);
                // A positive dot product means the intersection pair already runs the same way as
                // the line, so the start stays on the start side. Otherwise the pair is swapped so
                // the line keeps its direction.
                if (v1.X * v2.X + v1.Y * v2.Y > 0)
                {
                    obj.StartPoint = pts[0];
                    obj.EndPoint = pts[1];
                }
                else
                {
                    obj.StartPoint = pts[1];
                    obj.EndPoint = pts[0];
                }
                return true;
            }
            else return false;
        }

        /// <summary>
        /// 只在 line_a 目前的角度上調整長度，使 line_a 與 BoundaryObj 相交，x1,y1,x2,y2 都會變動
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="BoundaryObj"></param>
        /// <param name="m3d"></param>
        /// <param name="intersect"></param>
        /// <returns></returns>
        public static bool MoveAndExtend(Polyline obj, Curve BoundaryObj, Matrix3d m3d, Intersect intersect = Intersect.ExtendThis)
        {
            obj.TransformBy(m3d);

            Point3dCollection pts = new Point3dCollection();
            obj.IntersectWith(BoundaryObj, intersect, pts, IntPtr.Zero, IntPtr.Zero);
            var vs = Coords.Get(obj);
            // At least two intersections are needed. When there are fewer, the polyline stays
            // transformed but its vertices are not rewritten.
            if (pts.Count >= 2)
            {
                // Each end vertex snaps to the intersection point nearest to it. The inner
                // vertices keep their positions, so only the two ends of the polyline move.
                vs[0] = Sorts.NearestPoint(obj.StartPoint, pts);
                vs[vs.Count - 1] = Sorts.NearestPoint(obj.EndPoint, pts);
                Coords.Set(obj, vs, null);
                return true;
            }
            else return false;
        }

        /// <summary>
        /// 只在 line_a 目前的角度上調整長度，使 line_a 與 lineBoundary 相交，x1,y1,x2,y2 都會變動
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="BoundaryObj"></param>
        /// <returns></returns>
        public static bool Trim(Curve obj, Curve BoundaryObj, Intersect intersect = Intersect.ExtendThis)
        {
            Point3dCollection pts = new Point3dCollection();
            obj.IntersectWith(BoundaryObj, intersect, pts, IntPtr.Zero, IntPtr.Zero);
            // Only the first two intersection points are used, even when more are found. The dot
            // product against the start-to-end direction keeps the curve's orientation.
            if (pts.Count >= 2)
            {
                var v1 = new Vector2d(pts[1].X - pts[0].X, pts[1].Y - pts[0].Y);
                var v2 = new Vector2d(obj.EndPoint.X - obj.StartPoint.X, obj.EndPoint.Y - obj.StartPoint.Y);
                if (v1.X * v2.X + v1.Y * v2.Y > 0)
                {
                    obj.StartPoint = pts[0];
                    obj.EndPoint = pts[1];
                }
                else
                {
                    obj.StartPoint = pts[1];
                    obj.EndPoint = pts[0];
                }
                return true;
            }
            else return false;
        }

        public static double ExtendWidth(ADB.Entity e, double value = 0)
        {
            double r = value;
            if (e != null && e.Bounds != null)
                r = e.Bounds.Value.MaxPoint.X - e.Bounds.Value.MinPoint.X;
            return r;
        }

        public static double ExtendHeight(ADB.Entity e, double value = 0)
        {
            double r = value;
            if (e != null && e.Bounds != null)
                r = e.Bounds.Value.MaxPoint.Y - e.Bounds.Value.MinPoint.Y;
            return r;
        }

        /// <summary>
        /// 文字高度
        /// </summary>
        public static double TextHeight(this ADB.Entity e, double value = 0)
        {
            double r = value;
            // The bounding box height is only the fallback for entities that are not text or
            // attribute types. For those types the nominal Height replaces it.
            if (e != null && e.Bounds != null)
                r = e.Bounds.Value.MaxPoint.Y - e.Bounds.Value.MinPoint.Y;

            var dbt = e as ADB.DBText;
            if (dbt != null) r = dbt.Height;
            else
            {
                var mtext = e as ADB.MText;
                if (mtext != null)
                {
                    r = mtext.Height;
                }
                else
                {
                    var attdef = e as ADB.AttributeDefinition;
                    if (attdef != null) r = attdef.Height;
                    else
                    {
                        var attref = e as ADB.AttributeReference;
                        if (attref != null) r = attref.Height;
                    }
                }
            }
            return r;
        }

    }

    public static partial class GeometryExtensions
    {
#if false // repeats of 002's GeometryExtensions members (GeometryExtensions.cs), which the build takes
        public static bool InsideP(this Point3d pt, Extents3d ext2)
        {
            return Coords.Inside(pt, new Point3dCollection { ext2.MaxPoint, ext2.TopLeft(), ext2.MinPoint, ext2.BottomRight() });
        }
#endif

        /// <summary>
        /// ext1 與 ext2 範圍相交
        /// </summary>
        public static bool CrossP(this IEnumerable<Point3d> ext1, IEnumerable<Point3d> ext2)
        {
            var e1 = ext1.ToList(); var e2 = ext2.ToList();
            // Consecutive points form the segments, so a list of n points gives n-1 segments. A
            // list of fewer than two points yields false.
            for (int i = 0; i < e1.Count - 1; i++)
            {
                for (int j = 0; j < e2.Count - 1; j++)
                {
                    Point3d pt = new Point3d();
                    if (Intersect2dExtension.CrossP(e1[i], e1[i + 1], e2[j], e2[j + 1], out pt, Intersect.OnBothOperands, false))
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// ext1 與 ext2 範圍相交
        /// </summary>
        public static bool CrossP(this Extents3d ext1, Extents3d ext2)
        {
            // Each outline runs corner to corner round the box, back to MaxPoint, then through
            // Center to MinPoint. A box lying wholly inside the other is caught by the corner
            // test after CrossP.
            var p1 = new List<Point3d> { ext1.MaxPoint, ext1.TopLeft(), ext1.MinPoint, ext1.BottomRight(), ext1.MaxPoint, ext1.Center(), ext1.MinPoint };
            var p2 = new List<Point3d> { ext2.MaxPoint, ext2.TopLeft(), ext2.MinPoint, ext2.BottomRight(), ext2.MaxPoint, ext2.Center(), ext2.MinPoint };
            return p1.CrossP(p2) || ext1.MinPoint.InsideP(ext2) || ext2.MinPoint.InsideP(ext1);
        }

#if false // repeats of 002's GeometryExtensions members (GeometryExtensions.cs), which the build takes
        public static Point3dCollection Bound(this Extents3d ext)
        {
            return new Point3dCollection() { ext.MinPoint, ext.BottomRight(), ext.MaxPoint, ext.TopLeft() };
        }

        public static Point3dCollection Bound(this Entity ext)
        {
            return new Point3dCollection() { ext.MinPoint(), ext.BottomRight(), ext.MaxPoint(), ext.TopLeft() };
        }
#endif
    }

}
