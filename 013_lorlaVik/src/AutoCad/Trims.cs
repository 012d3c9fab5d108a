/*
 * Sorts a set of drawing objects against a closed polyline, returning a new collection that holds
 * only the objects or curve pieces that pass a side test. TrimInside and TrimOutside share one
 * pass and differ only in which result of each test they keep. Text, leaders, circles and block
 * references are judged whole by the midpoint of their bounds against the polyline's bounding box.
 * Curves are broken at their crossings with the polyline, and each piece is judged by whether it
 * meets an offset copy of the boundary. Each wipeout is rebuilt as a fresh rectangle and placed at
 * the front of the result, and objects of any other kind are left out.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public static class Trims
    {
        /// <summary>
        /// A listed annotation is kept when its bounds midpoint lies strictly within the polyline's
        /// bounding box. A curve that never meets the polyline is kept when InsideP says its start
        /// point is not inside. A piece of a crossing curve is kept when it does not meet the
        /// offset curve. Annotations are added as clones, but a non-crossing curve is added as the
        /// input object itself.
        /// </summary>
        public static DBObjectCollection TrimInside(this Polyline pl, DBObjectCollection indbs)
        {
            DBObjectCollection outdbs = new DBObjectCollection();
            DBObjectCollection outdbsWipe = new DBObjectCollection();
            // The check below compares exact runtime types, so a subtype not in this list is
            // handled by the later branches instead.
            List<Type> types = new List<Type> { typeof(DBText), typeof(MText), typeof(Circle), typeof(Leader), typeof(BlockReference) };
            var plcoords = pl.Get();
            // Bounds is read through Value, so a polyline with no extents throws here.
            Autodesk.AutoCAD.DatabaseServices.Extents3d ext = pl.Bounds.Value;
            Log loc = new Log("Triminside", true, "log");

            // The pieces of crossing curves are later tested against this curve, not against the
            // polyline itself.
            var crv = pl.GetFirstOffsetCurve(-0.1);

            foreach (DBObject db in indbs)
            {
                loc.LogWrite("d=" + db.GetType()?.ToString());
                if (types.Contains(db.GetType()))
                {

                    Entity ent = db as Entity;
                    if (ent == null || ent.Bounds == null) continue;
                    Point3d p = ent.Bounds.Value.MidPoint();
                    // The comparisons are strict. With a box from (0,0) to (100,50), a text whose
                    // midpoint is (100,20) sits on the edge and is not added.
                    if (p.X < ext.MaxPoint.X && p.Y < ext.MaxPoint.Y && p.X > ext.MinPoint.X && p.Y > ext.MinPoint.Y)
                        outdbs.Add(db.Clone() as DBObject);
                }
                else if (db.GetType() == typeof(Wipeout))
                {
                    Wipeout wpimport = db as Wipeout;
                    Autodesk.AutoCAD.DatabaseServices.Extents3d wpExt = wpimport.Bounds.Value;
                    // Only the input's extents are used; the result is a new wipeout with
                    // working-database defaults.
                    wpimport = new Wipeout();
                    wpimport.SetDatabaseDefaults(HostApplicationServices.WorkingDatabase);
                    // Example: with the polyline top at Y=50 and a wipeout spanning Y 10 to 200,
                    // 200 > 150, so the rectangle runs from the wipeout's max corner to (its min
                    // X, 50). Otherwise the rectangle runs from (wipeout max X, polyline min Y) to
                    // the wipeout's min corner.
                    if (wpExt.MaxPoint.Y > ext.MaxPoint.Y + 100) wpimport.SetFrom(wpExt.MaxPoint.FromRectang(new Point3d(wpExt.MinPoint.X, ext.MaxPoint.Y, 0)),
                        new Vector3d(0, 0, 0.1));
                    else wpimport.SetFrom(new Point3d(wpExt.MaxPoint.X, ext.MinPoint.Y, 0).FromRectang(wpExt.MinPoint),
                        new Vector3d(0, 0, 0.1));
                    outdbsWipe.Add(wpimport);
                    continue;
                }
                else
                {
                    Autodesk.AutoCAD.DatabaseServices.Curve cur = db as Autodesk.AutoCAD.DatabaseServices.Curve;
                    if (cur != null)
                    {
                        // A two-point curve with both ends within 0.1 of the polyline is taken as
                        // lying along the boundary and is skipped.
                        if (cur.Get().Count == 2 && pl.MinDist(cur.StartPoint) < 0.1 && pl.MinDist(cur.EndPoint) < 0.1) continue;
                        Point3dCollection pts = new Point3dCollection();
                        // OnBothOperands counts only real crossings, not crossings on extensions
                        // of either curve.
                        pl.IntersectWith(cur, Intersect.OnBothOperands, new Plane(), pts, IntPtr.Zero, IntPtr.Zero);
                        if (pts.Count == 0)
                        {
                            // With no crossing, the curve lies wholly on one side, so its start
                            // point decides its side.
                            if (!cur.StartPoint.InsideP(plcoords)) outdbs.Add(cur);
                        }
                        else
                        {
                            DBObjectCollection outdbsC = cur.BreakByPoints(pts);
                            foreach (DBObject curC in outdbsC)
                            {
                                var coordscurC = curC.Get();
                                // This two-point skip uses a looser tolerance of 1, not the 0.1
                                // used for whole curves.
                                if (coordscurC.Count == 2 && pl.MinDist(coordscurC[0]) < 1 && pl.MinDist(coordscurC[1]) < 1)
                                    continue;
                                Point3dCollection ptsC = new Point3dCollection();
                                var cc = curC as Entity;
                                // Any piece that touches the offset curve is dropped.
                                cc.IntersectWith(crv, Intersect.OnBothOperands, new Plane(), ptsC, IntPtr.Zero, IntPtr.Zero);
                                if (ptsC.Count > 0)
                                    continue;
                                outdbs.Add(curC);
                            }
                        }
                    }
                }
            }
            // Each wipeout is inserted at index 0, so all wipeouts come before the other objects,
            // in reverse input order: W1 then W2 ends up as W2, W1, and then the rest.
            foreach (DBObject db in outdbsWipe)
            {
                if (outdbs.Count > 0) outdbs.Insert(0, db);
                else outdbs.Add(db);
            }
            return outdbs;
        }

        /// <summary>
        /// Runs the same pass as TrimInside with each keep test inverted. An annotation is kept
        /// when its midpoint is not strictly inside the box. A non-crossing curve is kept when its
        /// start is inside. A piece is kept only when it meets the offset curve. Wipeout rebuilding
        /// and the two-point skips are unchanged.
        /// </summary>
        public static DBObjectCollection TrimOutside(this Polyline pl, DBObjectCollection indbs)
        {
            DBObjectCollection outdbs = new DBObjectCollection();
            DBObjectCollection outdbsWipe = new DBObjectCollection();
            List<Type> types = new List<Type> { typeof(DBText), typeof(MText), typeof(Circle), typeof(Leader), typeof(BlockReference) };
            var plcoords = pl.Get();
            Autodesk.AutoCAD.DatabaseServices.Extents3d ext = pl.Bounds.Value;
            Log loc = new Log("Triminside", true, "log");

            var crv = pl.GetFirstOffsetCurve(-0.1);

            foreach (DBObject db in indbs)
            {
                loc.LogWrite("d=" + db.GetType()?.ToString());
                if (types.Contains(db.GetType()))
                {

                    Entity ent = db as Entity;
                    if (ent == null || ent.Bounds == null) continue;
                    Point3d p = ent.Bounds.Value.MidPoint();
                    if (!(p.X < ext.MaxPoint.X && p.Y < ext.MaxPoint.Y && p.X > ext.MinPoint.X && p.Y > ext.MinPoint.Y))
                        outdbs.Add(db.Clone() as DBObject);
                }
                else if (db.GetType() == typeof(Wipeout))
                {
                    Wipeout wpimport = db as Wipeout;
                    Autodesk.AutoCAD.DatabaseServices.Extents3d wpExt = wpimport.Bounds.Value;
                    wpimport = new Wipeout();
                    wpimport.SetDatabaseDefaults(HostApplicationServices.WorkingDatabase);
                    if (wpExt.MaxPoint.Y > ext.MaxPoint.Y + 100) wpimport.SetFrom(wpExt.MaxPoint.FromRectang(new Point3d(wpExt.MinPoint.X, ext.MaxPoint.Y, 0)),
                        new Vector3d(0, 0, 0.1));
                    else wpimport.SetFrom(new Point3d(wpExt.MaxPoint.X, ext.MinPoint.Y, 0).FromRectang(wpExt.MinPoint),
                        new Vector3d(0, 0, 0.1));
                    outdbsWipe.Add(wpimport);
                    continue;
                }
                else
                {
                    Autodesk.AutoCAD.DatabaseServices.Curve cur = db as Autodesk.AutoCAD.DatabaseServices.Curve;
                    if (cur != null)
                    {
                        if (cur.Get().Count == 2 && pl.MinDist(cur.StartPoint) < 0.1 && pl.MinDist(cur.EndPoint) < 0.1) continue;
                        Point3dCollection pts = new Point3dCollection();
                        pl.IntersectWith(cur, Intersect.OnBothOperands, new Plane(), pts, IntPtr.Zero, IntPtr.Zero);
                        if (pts.Count == 0)
                        {
                            // This is the inverse of the start-point test in TrimInside.
                            if (cur.StartPoint.InsideP(plcoords)) outdbs.Add(cur);
                        }
                        else
                        {
                            DBObjectCollection outdbsC = cur.BreakByPoints(pts);
                            foreach (DBObject curC in outdbsC)
                            {
                                var coordscurC = curC.Get();
                                if (coordscurC.Count == 2 && pl.MinDist(coordscurC[0]) < 1 && pl.MinDist(coordscurC[1]) < 1)
                                    continue;
                                Point3dCollection ptsC = new Point3dCollection();
                                var cc = curC as Entity;
                                cc.IntersectWith(crv, Intersect.OnBothOperands, new Plane(), ptsC, IntPtr.Zero, IntPtr.Zero);
                                // Pieces that miss the offset curve are dropped here, the reverse
                                // of TrimInside.
                                if (ptsC.Count == 0)
                                    continue;
                                outdbs.Add(curC);
                            }
                        }
                    }
                }
            }
            // As in TrimInside, the wipeouts are placed first, in reversed order.
            foreach (DBObject db in outdbsWipe)
            {
                if (outdbs.Count > 0) outdbs.Insert(0, db);
                else outdbs.Add(db);
            }
            return outdbs;
        }


    }
}
