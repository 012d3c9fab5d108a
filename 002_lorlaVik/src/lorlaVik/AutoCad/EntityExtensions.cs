/*
 * Extension methods for AutoCAD entities that find a reference point, make mirrored copies,
 * resolve ByLayer line type and color, assign layer, text style and line type, explode entities,
 * and append new objects to a drawing. BasePoint falls back to GeometryCenter for types it doesn't
 * handle. The DuplicateBy overloads all reduce to the single-matrix Entity version, which makes
 * one transformed clone. The ToDatabase overloads end in appending the object to a block table
 * record inside a transaction.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Internal;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public static class EntityExtensions
    {
        /// <summary>
        /// 반환 객체의 기준점을 반환합니다.
        /// MText,DBText,AttRef,Circle,Arc
        /// BlockReference,DBPoint
        /// </summary>
        /// <param name="ent">검토 대상</param>
        /// <returns></returns>
        public static Point3d BasePoint(this Entity ent)
        {
            // The first matching case wins, so the order of the cases decides which point is
            // returned for a type that matches more than one of them.
            switch (ent)
            {
                case DBText txt:
                    // Any justification other than baseline-left anchors the text at
                    // AlignmentPoint. Position is used only for plain left-baseline text.
                    if (txt.VerticalMode != TextVerticalMode.TextBase
                        || txt.HorizontalMode != TextHorizontalMode.TextLeft)
                        return txt.AlignmentPoint;
                    return txt.Position;

                case BlockReference blk:
                    return blk.Position;

                case DBPoint pnt:
                    return pnt.Position;

                case MText mTxt:
                    return mTxt.Location;
                case AttributeReference attRef:
                    if (attRef.VerticalMode != TextVerticalMode.TextBase
                        || attRef.HorizontalMode != TextHorizontalMode.TextLeft)
                        return attRef.AlignmentPoint;
                    return attRef.Position;

                case Circle cir:
                    return cir.Center;

                case Arc arc:
                    return arc.Center;
                default:
                    // Other entity types fall back to the center of their bounding extents.
                    return ent.GeometryCenter();
            }
        }

        /// <summary>
        /// 반환된 데이터베이스 ObjectID에 전달된 Transform것으로 이동한다.        
        /// SS.ToDatabase 전에 transform 한다.
        /// </summary>
        /// <param name="e"></param>
        /// <param name="m3d"></param>
        /// <returns></returns>
        public static ObjectId ToDatabase(this Entity e, Matrix3d m3d)
        {
            // The entity itself is moved, not a copy, so the caller's object keeps the transform
            // after it is added.
            e.TransformBy(m3d);
            return SS.ToDatabase(e);
        }

        public static DBObjectCollection DuplicateBy(this Entity e, Point3d p1, Point3d p2, Point3d p3, Point3d p4) => e.DuplicateBy(Matrix3d.Mirroring(new Line3d(p1, p2)), Matrix3d.Mirroring(new Line3d(p3, p4)));

        /// <summary>
        /// The second mirror line is perpendicular to p1–p2 and passes through p1.MidPointTo(p2,
        /// 0.5). Its direction is the p1→p2 vector turned a quarter turn about Z. For p1=(0,0),
        /// p2=(10,0) the first mirror line is y=0 and the second runs through that point along
        /// (0,10).
        /// </summary>
        public static DBObjectCollection DuplicateBy2x(this Entity e, Point3d p1, Point3d p2) => e.DuplicateBy(Matrix3d.Mirroring(new Line3d(p1, p2)), Matrix3d.Mirroring(new Line3d(p1.MidPointTo(p2, 0.5), p1.MidPointTo(p2, 0.5) + p1.GetVectorTo(p2).RotateBy(Math.PI / 2, Vector3d.ZAxis))));

        /// <summary>
        /// The result is built from e's flipx duplicate and from the flipx duplicate of a clone
        /// that was first transformed by flipy.
        /// </summary>
        public static DBObjectCollection DuplicateBy(this Entity e, Matrix3d flipx, Matrix3d flipy)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            dbs.Add(e.DuplicateBy(flipx));
            // The clone keeps e unchanged, so flipy is applied only to the copy.
            var e2 = e.Clone() as Entity;
            e2.TransformBy(flipy);
            dbs.Add(e2.DuplicateBy(flipx));
            return dbs;
        }


        public static DBObjectCollection DuplicateBy(this Entity e, Matrix3d flipx)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            // The mirrored clone is added first and the original second. The original goes in as
            // the same object, not a copy, so a caller adding the whole result to a database
            // should expect e to be in it.
            var e2 = e.Clone() as Entity;
            e2.TransformBy(flipx);
            dbs.Add(e2);
            dbs.Add(e);
            return dbs;
        }

        public static DBObjectCollection DuplicateBy(this Entity e, Point3d p1, Point3d p2) => e.DuplicateBy(Matrix3d.Mirroring(new Line3d(p1, p2)));
        public static DBObjectCollection DuplicateBy(this DBObjectCollection ds, Point3d p1, Point3d p2) => ds.DuplicateBy(Matrix3d.Mirroring(new Line3d(p1, p2)));
        public static DBObjectCollection DuplicateBy(this DBObjectCollection ds, Matrix3d flipx)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            // Each entity is processed with the single-entity overload, and each per-entity result
            // is added in input order.
            foreach (Entity e in ds)
            {
                dbs.Add(e.DuplicateBy(flipx));
            }

            return dbs;
        }

        public static DBObjectCollection DuplicateBy(this DBObjectCollection ds, Matrix3d flipx, Matrix3d flipy)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            foreach (Entity e in ds)
            {
                dbs.Add(e.DuplicateBy(flipx, flipy));
            }

            return dbs;
        }

        public static List<T> DuplicateBy<T>(this IEnumerable<T> ds, Point3d p1, Point3d p2) where T : Entity => ds.DuplicateBy<T>(Matrix3d.Mirroring(new Line3d(p1, p2)));
        public static List<T> DuplicateBy<T>(this IEnumerable<T> ds, Matrix3d flipx) where T : Entity
        {
            List<T> dbs = new List<T>();
            foreach (T e in ds)
            {
                Entity e0 = (Entity)e;
                dbs.Add(e0.DuplicateBy(flipx));
            }

            return dbs;
        }

        public static List<T> DuplicateBy<T>(this IEnumerable<T> ds, Matrix3d flipx, Matrix3d flipy) where T : Entity
        {
            List<T> dbs = new List<T>();
            foreach (T e in ds)
            {
                Entity e0 = (Entity)e;
                dbs.Add(e0.DuplicateBy(flipx, flipy));
            }

            return dbs;
        }


        /// <summary>
        /// 객체 경계의 중심점을 구합니다.
        /// </summary>
        /// <param name="e">객체</param>
        /// <returns>중심점</returns>
        public static Point3d GeometryCenter(this Entity e)
        {
            // Bounds is nullable, and .Value throws InvalidOperationException for an entity that
            // reports no extents.
            return e.Bounds.Value.Center();
        }

        /// <summary>
        /// REALLINETYPE
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        public static string RealLineType(this Entity e)
        {
            string layerLineType = Tbls.LayerLineType(e);
            // The comparison is an exact, case-sensitive string match on "ByLayer". The layer's
            // line type is looked up even when it is not used.
            return e.Linetype == "ByLayer" ? layerLineType : e.Linetype;
        }

        public static int RealColorIndex(this Entity e)
        {
            int layerColorIndex = Tbls.LayerColorIndex(e);
            // In the AutoCAD color index, 256 means ByLayer, so only that value is replaced by the
            // layer's color. Other values, including 0 (ByBlock), are returned as stored.
            return e.ColorIndex == 256 ? layerColorIndex : e.ColorIndex;
        }

        public static void SetLayer(this Entity e, string kpath, string kname, string def = "0") // 초기치 레이어명,
        {
            // The layer name comes from the setting at kpath/kname, with def used as its fallback.
            string ln = Regs.Get<string>(kpath, kname, def, RegTFType.YesNo);
            Tbls.SetLayer(e, ln);
        }

        public static void SetTextStyle(this Entity e, string def = "Standard")
        {
            Database db = e.Database;
            // An entity not yet added to a drawing has no Database, so the style is searched in
            // the working database instead.
            if (db == null) db = HostApplicationServices.WorkingDatabase;

            if (e is DBText txt)
            {
                var id = Tbls.Search(db, def, Tbls.TBType.TextStyle);
                // The style is set only on DBText, and only when a style named def exists.
                // Otherwise the entity keeps its current style.
                if (id != ObjectId.Null) txt.TextStyleId = id;
            }
        }

        /// <summary>
        /// 초기치  0
        /// </summary>
        /// <param name="e"></param>
        /// <param name="def"></param>
        /// <param name="db"></param>
        public static void SetLayer(this Entity e, string def = "0", Database? db = null)
        {
            // An empty name does nothing. The layer is assigned only when AddLayer returns a
            // non-null id. Without db, the overload that takes no database is used, whatever
            // database the entity belongs to.
            if (def.Length > 0)
                if ((db == null ? Tbls.AddLayer(def, true, 0, "CONTINUOUS", false)
                     : Tbls.AddLayer(db, def, true, 0, "CONTINUOUS", false))
                    != ObjectId.Null) e.Layer = def;
        }

        public static void SetLinetype(this Entity e, string def)
        {
            Database db = e.Database;
            if (db == null) db = HostApplicationServices.WorkingDatabase;

            // The line type must already exist in the table. An empty or unknown name leaves
            // e.Linetype unchanged.
            if (def.Length > 0)
                if (Tbls.Search(db, def, Tbls.TBType.LineType) != ObjectId.Null) e.Linetype = def;
        }

        /// <summary>
        /// 4017 eExplodeBeforeNestedEntity
        /// </summary>
        /// <param name="e">객체</param>
        /// <returns>분해패스</returns>
        public static DBObjectCollection Explode(this Entity e)
        {
            DBObjectCollection collection = new DBObjectCollection();
            try
            {
                // These simple types are cloned instead of exploded, so the caller always gets new
                // objects in the collection and never the entity itself.
                if (e is Line || e is Arc
                    || e is Circle || e is Ellipse
                    || e is DBText)
                    collection.Add(e.Clone() as DBObject);
                else
                    e.Explode(collection);
            }
            catch (Exception ex)
            {
                // For the non-uniform-scale error, the collection is returned as it stands, with
                // no fallback clone. Any other failure returns a single clone of the entity.
                var check = ex.Message.Any("eCannotScaleNonUniformly");
                if (check == true) return collection;
                collection.Add(e.Clone() as DBObject);
            }


            return collection;
        }

        /// <summary>
        ///  4017 eExplodeBeforeNestedEntity
        /// </summary>
        /// <typeparam name="T">출력형태</typeparam>
        /// <param name="e">객체</param>
        /// <param name="predicate"></param>
        /// <returns>분해형상</returns>
        public static List<T> Explode<T>(this Entity e, Func<T, bool>? predicate = null) where T : DBObject
        {
            DBObjectCollection dbs = e.Explode();
            // The exploded objects are converted to T by ToList, with the optional predicate
            // passed along.
            return dbs.ToList<T>(predicate);
        }


        /// <summary>
        /// 반환된 데이터베이스 ObjectID를 반환한다        
        /// </summary>
        /// <param name="d"></param>
        /// <returns></returns>
        public static ObjectId ToDatabase(this DBObject d, Transaction? tr = null, BlockTableRecord? btr = null)
        {
            // An object that already has an ObjectId is returned as is, so calling this twice
            // never appends it twice.
            if (d == null) return ObjectId.Null;
            ObjectId id = d.ObjectId;
            if (id != ObjectId.Null) return id;
            // With neither a transaction nor a target record, a transaction of its own is opened
            // on the working database, the object is appended to the current space, and the
            // transaction is committed here.
            if (tr == null && btr == null)
            {
                var dBase = HostApplicationServices.WorkingDatabase;
                using (Transaction tr_ = dBase.TransactionManager.StartTransaction())
                {

                    var cbtr = tr_.GetObject(dBase.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord; // 현재공간을 가져온다.
                    id = cbtr.AppendEntity(d as Entity);             // 드로잉에 출력
                    tr_.AddNewlyCreatedDBObject(d, true);         // 트렌젝션에 추가
                    tr_.Commit();
                }
            }
            else if (btr == null)
            {
                // With a caller's transaction only, the object goes into the current space of d's
                // Database. Nothing is committed here, so the caller must commit tr.
                btr = tr.GetObject(d.Database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord; // 현재공간을 가져온다.
                id = btr.AppendEntity(d as Entity);             // 드로잉에 출력
                tr.AddNewlyCreatedDBObject(d, true);         // 트렌젝션에 추가               
            }
            else
            {
                // With both given, the object is appended to btr and registered with tr.
                // Committing is again left to the caller.
                id = btr.AppendEntity(d as Entity);             // 드로잉에 출력
                tr.AddNewlyCreatedDBObject(d, true);         // 트렌젝션에 추가             
            }
            return id;
        }
    }
}
