/*
 * Finds closed outlines formed by AutoCAD curves using NetTopologySuite. LineToGeometry reduces
 * the curves to rounded, deduplicated two-point LineStrings, and NTS's Polygonizer assembles them
 * into polygons. The exterior ring of each polygon is turned back into a Polyline, and a run of
 * points whose segment lengths match a fixed pattern becomes a single bulged vertex.
 * FindBroundaries drives this inside a transaction, keeps outlines that Boundary reports as
 * square, and then either acts on the source curves lying on them or highlights what was found.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.BaseObjects;
using lorlaVik.AutoCad.Debug;
using lorlaVik.AutoCad.ObjectExtents;
using NetTopologySuite.Geometries;
using NetTopologySuite.Operation.Polygonize;
using System;
using System.Collections.Generic;
using System.Linq;
using Polyline = Autodesk.AutoCAD.DatabaseServices.Polyline;

namespace lorlaVik.NTS
{
    public static class NTSExtensions
    {
        /// <summary>
        /// Runs the whole search on the given ids: curves are exploded into Lines and traced with 5
        /// decimal places of rounding. The result is reported in three tiers. If any source curve
        /// lies on a square outline, those ids go to SetImpiled(false). Otherwise the square
        /// outlines are highlighted. Otherwise a message is printed and every traced outline is
        /// highlighted.
        /// </summary>
        public static void FindBroundaries(this List<ObjectId> ids)
        {
            lhStopwatch aJob = new lhStopwatch("DrawRegions", true);
            List<ObjectId> matchids = new List<ObjectId>();
            List<Curve> recs = new List<Curve>();
            List<Polyline> pls = new List<Polyline>();
            using (var tr = Curs.Start())
            {
                var src = ids.ToDBS<Curve>(tr);
                var lss = src.Explode<Curve,Line>();
                aJob.StopPeriod("Cloned", 0);
                pls = lss.FindContours<Line>(5);
                foreach (var pl in pls)
                {
                    Boundary b=new Boundary(pl);
                    if (b.IsSquare())
                    {
                        recs.Add(b.Curve);
                        // A source curve is matched only when it passes both CanIntersectsWith and
                        // IsLieOn against the outline; ids are gathered across all square
                        // outlines.
                        matchids.AddIfs(src
                            .Where(x => x.CanIntersectsWith(pl) && x.IsLieOn(pl))
                                .Select(x => x.ObjectId));
                    }
                }
                tr.Commit();
            }
            EDs.Princ("FindContours result: matchids=" + matchids.Count.ToString() +" pls=" + pls.Count.ToString() + " recs=" + recs.Count.ToString());
            if (matchids.Any())
                matchids.SetImpiled(false);
            else if (recs.Any())
                recs.Markup(TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.AnyCommand);
            else
            {
                EDs.Princ("Không tìm thấy Rectangle. Vui lòng kiểm tra lại!");
                pls.Markup(TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.AnyCommand);
            }
            aJob.EndJob();
        }
        /// <summary>
        /// Same pipeline as TraceBoundarySimple, but polygons go through CombineToPolygon before
        /// their rings are converted, and no ordering is applied. The flags are passed unchanged to
        /// LineToGeometry.
        /// </summary>
        public static List<Polyline> FindContours<T>(this List<T> inputdbs,
                                      int smooth = 5,
                                      bool clone = false,
                                      bool extend = false,
                                      bool breakit = false,
                                      bool explode = false,
                                      bool toline = false) where T : Curve
        {
            var outputs = new List<Polyline>();
            // The progress meter exists only for more than 1000 inputs; every call on it uses ?.
            // so smaller runs skip reporting.
            lhProgressMeter pm = inputdbs.Count > 1000 ? new lhProgressMeter("CurveToRegion", 7, true) : null;
            List<Geometry> lstLine = inputdbs.LineToGeometry(smooth, clone,extend,breakit, explode, toline);
            pm?.StopPeriod("LineToGeometry", 5);
            // With fewer than three segments nothing is polygonized and an empty list is returned.
            if (lstLine.Count >= 3)
            {
                // false asks Polygonizer for all polygons rather than only a polygonal subset; the
                // filter below still keeps only Polygon results.
                Polygonizer c = new Polygonizer(false);
                c.Add(lstLine);
                pm?.StopPeriod("Adding lstLine", 5);
                var polys = c.GetPolygons().Where(x => x is Polygon && x.GeometryType == "Polygon").Cast<Polygon>().ToList();
                pm?.StopPeriod("GetPolygons", 5);
                foreach (var poly in polys.CombineToPolygon())
                {
                    // Only the outer ring is converted; holes are dropped.
                    LineString lstr = poly.ExteriorRing;
                    Polyline pl = lstr.LineStringToPolyline();
                    if (pl != null)
                        outputs.Add(pl);
                }
                pm?.StopPeriod("LineStringToPolyline", 5);
            }
            pm?.EndJob("Eding Count=" + outputs.Count);
            return outputs;
        }
        public static List<Polyline> TraceBoundarySimple(this List<Curve> inputdbs,
                                                int smooth = 10,
                                                bool clone = false,
                                                bool extend = false,
                                                bool breakit = false,
                                                bool explode = false,
                                                bool toline = false)
        {
            var outputs = new List<Polyline>();
            lhProgressMeter pm = inputdbs.Count > 1000 ? new lhProgressMeter("CurveToRegion", 7, true) : null;
            List<Geometry> lstLine = inputdbs.LineToGeometry(smooth, clone, extend, breakit, explode, toline);
            pm?.StopPeriod("LineToGeometry", 5);
            if (lstLine.Count >= 3)
            {
                Polygonizer c = new Polygonizer(false);
                c.Add(lstLine);
                pm?.StopPeriod("Adding lstLine", 5);
                ICollection<Geometry> polys = c.GetPolygons();
                pm?.StopPeriod("GetPolygons", 5);
                // Sorted by centroid X ascending, then by centroid Y descending, so for equal X
                // the upper polygon comes first.
                foreach (Geometry g in polys.OrderBy(x => x.Centroid.X).ThenBy(x => -x.Centroid.Y))
                {
                    Polygon p = g as Polygon;
                    if (p != null && p.GeometryType == "Polygon")
                    {
                        LineString lstr = p.ExteriorRing;
                        Polyline pl = lstr.LineStringToPolyline();
                        if (pl != null)
                            outputs.Add(pl);
                    }
                }
                pm?.StopPeriod("LineStringToPolyline", 5);
            }
            pm?.EndJob("Eding Count=" + outputs.Count);
            return outputs;
        }
        /// <summary>
        /// Converts a closed ring to a polyline whose first vertex is the start of its longest
        /// edge. Consecutive identical points are dropped, and ix0 records the index of the point
        /// before the longest step, with ties keeping the first. Example: ring A B C D A with C to
        /// D longest gives ix0=2 and the rotated list C D A B C. The list stays closed because the
        /// first loop stops before the repeated end point and the second loop re-adds C.
        /// </summary>
        private static Polyline LineStringToPolyline(this LineString lstr)
        {
            var st1 = new Point3dCollection();
            Coordinate[] gs = lstr.Coordinates;
            int ix0 = 0;
            double max = 0;
            for (int i = 0; i < gs.Length; i++)
            {
                Point3d ps1 = new Point3d(gs[i].X, gs[i].Y, 0);
                if (st1.Count > 0)
                {
                    if (ps1.DistanceTo(st1.Last()) == 0) continue;
                    if (ps1.DistanceTo(st1.Last()) > max)
                    {
                        max = ps1.DistanceTo(st1.Last());
                        ix0 = st1.Count - 1;
                    }
                }
                st1.Add(ps1);
            }
            var sts2 = new Point3dCollection();
            for (int i = ix0; i < st1.Count - 1; i++) sts2.Add(st1[i]);
            for (int i = 0; i <= ix0; i++) sts2.Add(st1[i]);
            return sts2.LineStringToPolyline();
        }
        /// <summary>
        /// Adds a vertex for each point but the last, then appends the last point with zero bulge;
        /// the polyline is not set closed here, so a ring closes only through its repeated end
        /// point. A point whose next segment is shorter than 1e-10 gets no vertex at all.
        /// </summary>
        public static Polyline LineStringToPolyline(this Point3dCollection pts)
        {
            Polyline polyline = new Polyline();
            for (int i = 0; i < pts.Count - 1; i++)
            {
                // The start test reads up to pts[i+3] and the search up to pts[j+3], so a bulge is
                // only tried when more than six points follow i.
                if (i < pts.Count - 7)
                {
                    double c12 = pts[i].DistanceTo(pts[i + 1]);
                    if (c12 < 0.0000000001) continue;
                    // Start pattern, with a tolerance of 0.1% of c12: segment i has length c12,
                    // segment i+1 half of it, and segment i+2 equal to it again. With c12=10,
                    // lengths 10, 5, 10 pass, while 10, 5, 9 fail because 9 is 1 away and the
                    // tolerance is 0.01.
                    if (Math.Abs(c12 - 2 * pts.Dist(i + 1, i + 2)) < 0.001 * c12 && Math.Abs(c12 - pts.Dist(i + 3, i + 2)) < 0.001 * c12)
                    {
                        int j = i + 4;
                        bool found = false;
                        for (; j < pts.Count - 3; j++)
                        {
                            // End pattern is the same shape: lengths c12, c12/2, c12 at segments
                            // j, j+1, j+2. The first j from i+4 that matches is used.
                            if (Math.Abs(c12 - pts.Dist(j, j + 1)) < 0.001 * c12 && Math.Abs(c12 - 2 * pts.Dist(j + 2, j + 1)) < 0.001 * c12 && Math.Abs(c12 - pts.Dist(j + 2, j + 3)) < 0.001 * c12)
                            {
                                found = true;
                                break;
                            }
                        }

                        if (found)
                        {
                            // The arc passes through pts[i], the point at the truncated middle
                            // index, and pts[j+3]; for example i=0, j=6 gives middle index 4 and
                            // end index 9.
                            CircularArc3d arc = new CircularArc3d(pts[i], pts[(int)(0.5 * (i + j + 3))], pts[j + 3]);
                            // The sign of the bulge comes from the orientation of the three
                            // defining points via IsClockwise.
                            double buldge = BulgeFromCurve(arc, (new Point3dCollection() { pts[i], pts[(int)(0.5 * (i + j + 3))], pts[j + 3] }).IsClockwise());
                            polyline.AddVertexAt(polyline.NumberOfVertices, pts[i].To2d(), buldge, 0, 0);
                            // After the loop increment i becomes j+3, so the next vertex is the
                            // arc end and every point in between is replaced by the one bulged
                            // vertex.
                            i = j + 2;
                            continue;
                        }
                    }
                }
                polyline.AddVertexAt(polyline.NumberOfVertices, pts[i].To2d(), 0, 0, 0);
            }
            polyline.AddVertexAt(polyline.NumberOfVertices, pts.Last().To2d(), 0, 0, 0);
            return polyline;
        }
        /// <summary>
        /// Turns curves into two-point NTS LineStrings in XY, dropping Z. Without toline each curve
        /// becomes the chord from StartPoint to EndPoint. With toline only the first two points of
        /// each ExplodeToLines entry are used. BreakInSets runs only when breakit and extend are
        /// both true.
        /// </summary>
        static List<Geometry> LineToGeometry<T>(this List<T> _dbs,
                                                int smooth,
                                                bool clone = false,
                                                bool extend = false,
                                                bool breakit = false,
                                                bool explode = false,
                                                bool toline = false) where T : Curve
        {
            var outputs = new List<Geometry>();
            lhProgressMeter pm = _dbs.Count > 1000 ? new lhProgressMeter("LineToGeometry Count=" + _dbs.Count, 7, true) : null;
            List<T> cs = _dbs;
            if (clone)
            {
                cs = cs.Clone();
                pm?.StopPeriod("Clone Count=" + cs.Count, 5);
            }
            if (explode)
            {
                cs = cs.Explode();
                pm?.StopPeriod("Exploded Count=" + cs.Count, 5);
            }
            if (breakit && extend)
            {
                cs = cs.BreakInSets();
                pm?.StopPeriod("BreakInSets Count=" + cs.Count, 5);
            }
            var aPs = new List<List<Point3d>>();
            if (toline)
                aPs = cs.ExplodeToLines().Select(x => x.ToList()).ToList();
            else
                aPs = cs.Select(x => new List<Point3d>() { x.StartPoint, x.EndPoint }).ToList();
            pm?.StopPeriod("ExplodeToLines Count=" + aPs.Count, 5);
            var pas = new List<List<Point3d>>();//ignores duplicated
            var lstPts = new List<Point3d>();
            // ex is the tolerance matching the rounding: smooth=5 rounds points to 5 decimals and
            // gives ex = 1e-5.
            double ex = Math.Pow(0.1, smooth);
            foreach (var ps in aPs)
            {
                Point3d ps1 = ps[0].Round(smooth);
                Point3d ps2 = ps[1].Round(smooth);
                // Segments that collapse after rounding are dropped.
                if (ps1.DistanceTo(ps2) < ex) continue;
                // A segment counts as a duplicate when its endpoints match an earlier one in
                // either direction within the summed tolerance 2*ex. This scans every kept
                // segment, so the cost grows with the square of the count.
                if (pas.Any(x => x[0].DistanceTo(ps1) + x[1].DistanceTo(ps2) < 2 * ex || x[1].DistanceTo(ps1) + x[0].DistanceTo(ps2) < 2 * ex)) continue;
                pas.Add(new List<Point3d> { ps1, ps2 });
                LineString gm = new LineString(new[] { new NetTopologySuite.Geometries.Coordinate(ps1.X, ps1.Y), new NetTopologySuite.Geometries.Coordinate(ps2.X, ps2.Y) });
                outputs.Add(gm);
            }
            pm?.StopPeriod("ExplodeToLines Count=" + outputs.Count, 5);
            pm?.EndJob("Ending");
            return outputs;
        }
        /// <summary>
        /// 8*atan(1) is 2π: when the start angle exceeds the end angle, the start is moved back one
        /// full turn so the sweep is positive. The bulge is tan(sweep/4), negated for clockwise.
        /// For example, start 3π/2 and end π/2 give a start of -π/2, a sweep of π and a bulge of 1.
        /// </summary>
        public static double BulgeFromCurve(CircularArc3d a, bool clockwise)
        {
            double bulge = 0;
            double fw0;
            if (a.StartAngle > a.EndAngle)
                fw0 = a.StartAngle - 8 * Math.Atan(1);
            else fw0 = a.StartAngle;
            bulge = Math.Tan((a.EndAngle - fw0) / (double)4);
            if (clockwise) bulge = -bulge;
            return bulge;
        }
    }
}
