/*
 * Collects elevation points from AutoCAD drawing objects and writes or measures triangulation
 * faces. The GetPositions overloads pass ids or object collections down to the per-object
 * overload. For a text, curve, block reference or point it appends each accepted point to its own
 * result and the source ObjectId to the shared IDS list, so points and ids line up by index. Draw
 * writes a Triangulation's faces into the current space as closed 3D polylines, and Area gives a
 * triangle's plan area.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;

namespace lorlaVik.Triangulate
{
    public static class TriangulationExtensions
    {
        internal const double DefaultPlaneDistanceTolerance = 1e-10;
        /// <summary>
        /// Opens each id read-only in an open-close transaction on the working database and
        /// concatenates the per-object results in id order.
        /// </summary>
        public static List<Point3d> GetPositions(this ObjectIdCollection ids, ref List<ObjectId> IDS, bool skipzero = false, string attribute = "")
        {
            List<Point3d> pts = new List<Point3d>();
            // IDS is replaced even when ids is empty, so the caller never keeps ids from an
            // earlier call.
            IDS = new List<ObjectId>();

            if (ids.Count == 0) return pts;

            Database acCurDb = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase;
            using (Transaction acTrans = acCurDb.TransactionManager.StartOpenCloseTransaction())
            {
                for (int i = 0; i < ids.Count; i++)
                {
                    DBObject db = acTrans.GetObject(ids[i], OpenMode.ForRead, false);
                    pts.AddRange(db.GetPositions(ref IDS, skipzero, attribute));
                }
                // Only reads happen here, so committing just ends the transaction.
                acTrans.Commit();
            }
            return pts;
        }
        public static List<Point3d> GetPositions(this DBObjectCollection dbs, ref List<ObjectId> IDS, bool skipzero = false, string attribute = "")
        {
            List<Point3d> pts = new List<Point3d>();
            IDS = new List<ObjectId>();

            if (dbs.Count == 0) return pts;
            foreach (DBObject item in dbs) pts.AddRange(item.GetPositions(ref IDS, skipzero, attribute));
            return pts;
        }
        /// <summary>
        /// Reads the position or positions of one object. Only DBText, Curve, BlockReference and
        /// DBPoint yield points; any other type returns an empty list and adds nothing to IDS.
        /// </summary>
        public static List<Point3d> GetPositions(this DBObject d, ref List<ObjectId> IDS, bool skipzero = false, string attribute = "")
        {
            List<Point3d> PTS = new List<Point3d>();

            // A null object yields no points and leaves IDS unchanged.
            if (d == null) return PTS;

            var obj = d as DBText;
            if (obj != null)
            {
                DBText acText = obj;
                // The text content, read through Maths.CDouble, is taken as the elevation. When
                // that gives 0, the text's own insertion Z is used instead.
                double z = Maths.CDouble(acText.TextString, 0);
                if (z == 0) z = acText.Position.Z;
                Point3d p = new Point3d(acText.Position.X, acText.Position.Y, z);
                // PTS is local to this call, so the duplicate check compares only points of this
                // one object; points from different objects are not compared here.
                if (!(skipzero && z.Eq(0, DefaultPlaneDistanceTolerance)) && !PTS.Any(x => x.NoZ().DistanceTo(p.NoZ()) < DefaultPlaneDistanceTolerance))
                {
                    PTS.Add(p);
                    IDS.Add(d.ObjectId);
                }
            }
            else
            {
                var obj1 = d as Curve;
                if (obj1 != null)
                {
                    Curve acCurv = obj1;
                    // Each exploded piece contributes its start and end points. A vertex shared by
                    // consecutive pieces is kept once, by XY distance. The skipzero filter is not
                    // applied to curves.
                    foreach (Curve c0 in acCurv.Explode())
                    {
                        if (!PTS.Any(x => x.Dist2d(c0.StartPoint) < DefaultPlaneDistanceTolerance))
                        {
                            PTS.Add(c0.StartPoint);
                            IDS.Add(d.ObjectId);
                        }
                        if (!PTS.Any(x => x.Dist2d(c0.EndPoint) < DefaultPlaneDistanceTolerance))
                        {
                            PTS.Add(c0.EndPoint);
                            IDS.Add(d.ObjectId);
                        }
                    }
                }
                else
                {
                    var obj2 = d as BlockReference;
                    if (obj2 != null)
                    {
                        BlockReference acBlkRef = obj2;
                        double z = acBlkRef.Position.Z;
                        // With an attribute tag given and a non-empty value for it, that value
                        // read through Maths.CDouble replaces the block's insertion Z.
                        if (attribute != "")
                        {
                            string t = acBlkRef.Attribute(attribute);
                            if (t != "") z = Maths.CDouble(t, 0);
                        }
                        Point3d p = new Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, z);
                        if (!(skipzero && z.Eq(0, DefaultPlaneDistanceTolerance)) && !PTS.Any(x => x.NoZ().DistanceTo(p.NoZ()) < DefaultPlaneDistanceTolerance))
                        {
                            PTS.Add(p);
                            IDS.Add(d.ObjectId);
                        }
                    }
                    else
                    {
                        var obj4 = d as DBPoint;
                        if (obj4 != null)
                        {
                            DBPoint acPoint = obj4;
                            Point3d p = acPoint.Position;
                            double z = p.Z;
                            if (!(skipzero && z.Eq(0, DefaultPlaneDistanceTolerance)) && !PTS.Any(x => x.NoZ().DistanceTo(p.NoZ()) < DefaultPlaneDistanceTolerance))
                            {
                                PTS.Add(p);
                                IDS.Add(d.ObjectId);
                            }
                        }
                    }
                }
            }
            return PTS;
        }
        /// <summary>
        /// Adds one closed 3D polyline per face of cdtn to the active document's current space and
        /// returns their ids.
        /// </summary>
        public static ObjectIdCollection Draw(this Triangulation cdtn)
        {
            ObjectIdCollection ids = new ObjectIdCollection();
            // Any exception is caught and ignored, and whatever ids were gathered up to that point
            // are returned.
            try
            {
                var dm = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
                Document doc = dm.MdiActiveDocument;
                // The active document is locked before the transaction that writes to it.
                using (dm.MdiActiveDocument.LockDocument())
                {
                    using (Transaction tr = doc.TransactionManager.StartTransaction())
                    {
                        Database db = doc.Database;
                        BlockTableRecord ms = (BlockTableRecord)tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true);
                        foreach (Point3dCollection face in cdtn.Faces)
                        {
                            // A simple (unsplined) 3D polyline through the face's three points,
                            // closed back to the first.
                            Polyline3d poly3d = new Polyline3d(Poly3dType.SimplePoly, face, true);
                            poly3d.Closed = true;
                            ids.Add(poly3d.ToDatabase(tr, ms));
                        }
                        tr.Commit();
                    }
                }
            }
            catch { }
            return ids;
        }
        /// <summary>
        /// Plan area of a three-point face; points after the third are ignored.
        /// </summary>
        public static double Area(this Point3dCollection face)
        {
            return Area(face[0], face[1], face[2]);
        }
        public static double Area(Point3d A, Point3d B, Point3d C)
        {
            // Half the absolute XY cross product of AB and AC, so Z is ignored. Example: (0,0),
            // (2,0), (0,2) gives 0.5 × |2·2 − 0·0| = 2.
            return 0.5 * Math.Abs((B.X - A.X) * (C.Y - A.Y) - (C.X - A.X) * (B.Y - A.Y));
        }
    }
}
