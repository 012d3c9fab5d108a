/*
 * Extension methods for AutoCAD entities that pick a representative base point, make mirrored
 * copies, resolve ByLayer or ByBlock properties through Tbls, explode entities without failing,
 * and append new objects to a drawing. The mirror overloads turn pairs of points into mirroring
 * matrices and pass down to DuplicateBy(Entity, Matrix3d), which clones and transforms. ToDatabase
 * either uses the caller's transaction and block table record or opens and commits its own
 * transaction on the current space of the working database.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public static class EntityExtensions
    {
        /// <summary>
        /// True for every justification except baseline-left, for example Middle/Center or
        /// Baseline/Right.
        /// </summary>
        public static bool HasAlignment(this DBText txt) => txt.VerticalMode != TextVerticalMode.TextBase ||
                                                            txt.HorizontalMode != TextHorizontalMode.TextLeft;

        /// <summary>
        /// Uses the natural insertion point of each known type and falls back to the centre of the
        /// entity's bounding box for any other type.
        /// </summary>
        public static Point3d BasePoint(this Entity ent)
        {
            if (ent is DBText txt)
            {
                // A justified text is anchored at AlignmentPoint, while baseline-left text is
                // anchored at Position.
                return txt.HasAlignment() ? txt.AlignmentPoint : txt.Position;
            }

            if (ent is BlockReference blk)
                return blk.Position;
            if (ent is DBPoint dp)
                return dp.Position;
            if (ent is MText txtm)
                return txtm.Location;
            if (ent is AttributeReference att)
                return att.HasAlignment() ? att.AlignmentPoint : att.Position;
            if (ent is Circle cir)
                return cir.Center;
            if (ent is Arc arc)
                return arc.Center;
            // Bounds is nullable, so Value throws for an entity that has no extents.
            return ent.GeometryCenter();
        }

        public static ObjectId ToDatabase(this Entity e, Matrix3d m3d)
        {
            // The caller's entity itself is transformed, not a copy.
            e.TransformBy(m3d);
            return SS.ToDatabase(e);
        }

        public static DBObjectCollection DuplicateBy(this Entity e, Point3d p1, Point3d p2, Point3d p3, Point3d p4)
        {
            return e.DuplicateBy(Matrix3d.Mirroring(new Line3d(p1, p2)), Matrix3d.Mirroring(new Line3d(p3, p4)));
        }
        public static DBObjectCollection DuplicateBy2x(this Entity e, Point3d p1, Point3d p2)
        {
            // The second mirror line passes through p1.MidPointTo(p2, 0.5) and points along p1→p2
            // turned a quarter turn about Z, so (4,0,0) becomes (0,4,0).
            return e.DuplicateBy(Matrix3d.Mirroring(new Line3d(p1, p2)), Matrix3d.Mirroring(new Line3d(
                p1.MidPointTo(p2, 0.5), p1.MidPointTo(p2, 0.5) + p1.GetVectorTo(p2).RotateBy(Math.PI / 2, Vector3d.ZAxis))));
        }

        public static DBObjectCollection DuplicateBy(this Entity e, Matrix3d flipx, Matrix3d flipy)
        {
            var dbs = new DBObjectCollection();
            dbs.Add(e.DuplicateBy(flipx));
            var ent = (e.Clone() as Entity);
            ent.TransformBy(flipy);
            dbs.Add(ent.DuplicateBy(flipx));
            return dbs;
        }

        /// <summary>
        /// The result holds the mirrored clone first and then the original entity itself, which is
        /// not copied.
        /// </summary>
        public static DBObjectCollection DuplicateBy(this Entity e, Matrix3d flipx)
        {
            var dbs = new DBObjectCollection();
            var ent = (e.Clone() as Entity);
            ent.TransformBy(flipx);
            dbs.Add(ent);
            dbs.Add(e);
            return dbs;
        }



        /// <summary>
        /// Mirrors across the line through p1 and p2.
        /// </summary>
        public static DBObjectCollection DuplicateBy(this Entity e, Point3d p1, Point3d p2)
        {
            return e.DuplicateBy(Matrix3d.Mirroring(new Line3d(p1, p2)));
        }

        public static DBObjectCollection DuplicateBy(this DBObjectCollection ds, Point3d p1, Point3d p2)
        {
            return ds.DuplicateBy(Matrix3d.Mirroring(new Line3d(p1, p2)));
        }

        public static DBObjectCollection DuplicateBy(this DBObjectCollection ds, Matrix3d flipx)
        {
            var dbs = new DBObjectCollection();
            foreach (Entity e in ds) dbs.Add(e.DuplicateBy(flipx));
            return dbs;
        }

        public static DBObjectCollection DuplicateBy(this DBObjectCollection ds, Matrix3d flipx, Matrix3d flipy)
        {
            var dbs = new DBObjectCollection();
            foreach (Entity e in ds) dbs.Add(e.DuplicateBy(flipx, flipy));
            return dbs;
        }
        
        public static List<T> DuplicateBy<T>(this IEnumerable<T> ds, Point3d p1, Point3d p2) where T : Entity
        {
            return ds.DuplicateBy(Matrix3d.Mirroring(new Line3d(p1, p2)));
        }
        public static List<T> DuplicateBy<T>(this IEnumerable<T> ds, Matrix3d flipx) where T : Entity
        {
            var dbs = new List<T>();
            foreach (T e in ds)
            {
                var el=(Entity)e;
                dbs.Add(el.DuplicateBy(flipx));
            }

            return dbs;
        }

        public static List<T> DuplicateBy<T>(this IEnumerable<T> ds, Matrix3d flipx, Matrix3d flipy) where T : Entity
        {
            var dbs = new List<T>();
            foreach (T e in ds)
            {
                var el = (Entity)e;
                dbs.Add(el.DuplicateBy(flipx,flipy));
            }

            return dbs;
        }

        public static Point3d GeometryCenter(this Entity e)
        {
            return e.Bounds.Value.Center();
        }

        /// <summary>
        /// Both ByLayer and ByBlock weights are resolved with the layer lookup.
        /// </summary>
        public static LineWeight RealLineWeight(this Entity e)
        {
            return e.LineWeight == LineWeight.ByLayer || e.LineWeight == LineWeight.ByBlock
                ? Tbls.LayerLineWeight(e)
                : e.LineWeight;
        }

        public static string RealLineType(this Entity e)
        {
            return e.Linetype.Any("ByLayer") ? Tbls.LayerLineType(e) : e.Linetype;
        }

        /// <summary>
        /// Colour index 256 means ByLayer, so the layer's colour is returned instead.
        /// </summary>
        public static int RealColorIndex(this Entity e)
        {
            return e.ColorIndex == 256 ? Tbls.LayerColorIndex(e) : e.ColorIndex;
        }
        /// <summary>
        /// A null entity gives an empty collection, and the method never throws to its caller.
        /// </summary>
        public static DBObjectCollection Explode(this Entity e)
        {
            var colle = new DBObjectCollection();
            if(e == null) return colle;
            try
            {
                if (e != null)
                {

                    // These types are cloned as they are instead of being exploded.
                    if (e is Line || e is Arc || e is Circle || e is Ellipse || e is DBText)
                    {
                        colle.Add(e.Clone() as DBObject);
                    }
                    else
                    {
                        e.Explode(colle);
                    }
                }
                
            }
            catch (Exception ex)
            {
               
                // After printing the error, the method tries to return a plain clone. If that also
                // fails, the collection is returned with whatever it holds at that point.
                EDs.Princ("Explode: " + ex.Message, "");
                try
                {
                    colle.Add(e.Clone() as DBObject);
                }
                catch
                {

                }
            }

            return colle;
        }
        
        /// <summary>
        /// The exploded objects are passed to ToList with the optional predicate.
        /// </summary>
        public static List<T> Explode<T>(this Entity e,Func<T,bool> predicate = null) where T:DBObject
        {
            return e.Explode().ToList(predicate);
        }

        /// <summary>
        /// Returns the object's id without changes when it is already in a database, and
        /// ObjectId.Null for null input. A color from 0 to 256 is applied before appending, and the
        /// default -1 leaves the colour unchanged.
        /// </summary>
        public static ObjectId ToDatabase(this DBObject d, Transaction tr = null, BlockTableRecord btr = null,
            int color = -1)
        {
            if (d == null) return ObjectId.Null;
            ObjectId obj;
            obj = d.ObjectId;
            if (obj != ObjectId.Null) return obj;
            // With neither a transaction nor a block table record given, the method opens its own
            // transaction on the current space and commits it.
            if (tr == null && btr == null)
            {
                var db = HostApplicationServices.WorkingDatabase;
                using (var t = db.TransactionManager.StartTransaction())
                {
                    var btr1 = t.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                    var ent = d as Entity;
                    if (color >= 0 && color < 257) ent.ColorIndex = color;
                    obj = btr1.AppendEntity(ent);
                    t.AddNewlyCreatedDBObject(ent, true);
                    t.Commit();
                }
            }
            else

            if (btr == null)
            {

                var db = HostApplicationServices.WorkingDatabase;
                btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                var ent = d as Entity;
                if (color >= 0 && color < 257) ent.ColorIndex = color;
                obj = btr.AppendEntity(ent);
                tr.AddNewlyCreatedDBObject(ent, true);
            }
            else
            {
                
                var ent = d as Entity;
                if (color >= 0 && color < 257)
                    ent.ColorIndex = color;
                
                obj = btr.AppendEntity(ent);
                // With no transaction passed, the new entity is registered with the database's top
                // transaction, if there is one.
                if (tr != null) tr.AddNewlyCreatedDBObject(ent, true);
                else if (btr.Database.TransactionManager.TopTransaction != null)
                    btr.Database.TransactionManager.AddNewlyCreatedDBObject(ent, true);
            }

            return obj;
        }
    }
}
