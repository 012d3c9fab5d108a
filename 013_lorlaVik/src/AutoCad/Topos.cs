/*
 * Turns a set of AutoCAD curves into closed regions. The curves are exploded into two-point
 * segments whose endpoints are rounded, snapped and deduplicated, passed to the NetTopologySuite
 * polygonizer, and each resulting polygon is rebuilt as polylines. Arcs are cut into a marked
 * pattern of chords so that, when a ring is rebuilt, the chord run can be recognised and written
 * back as one bulged vertex. Callers can collect each region's centroid and area in lists that
 * stay index-aligned with the returned regions. Edges the polygonizer leaves unused are only
 * printed to the editor.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using NetTopologySuite.Operation.Polygonize;
using static lorlaVik.AutoCad.Curves;
using NTSGeometries = NetTopologySuite.Geometries;
using static lorlaVik.AutoCad.CurveExtensions;
using static lorlaVik.AutoCad.Point3dCollectionExtensions;
using static lorlaVik.AutoCad.DBObjectCollectionExtensions;
using lorlaVik.AutoCad.ObjectExtents;
using Microsoft.Win32;

namespace lorlaVik.AutoCad
{
    public static class Topos
    {
        /// <summary>
        /// Extension entry point; centroids and areas are gathered into local collections and then
        /// dropped.
        /// </summary>
        public static List<DBObjectCollection> CurveToRegion(this DBObjectCollection inputdbs, int smooth = 10)
        {
            Point3dCollection pts = new Point3dCollection();
            List<double> dS = new List<double>();
            return CurveToRegion(inputdbs, pts, ref dS, smooth);
        }
        /// <summary>
        /// Keeps centroids in the caller's collection, but areas are dropped.
        /// </summary>
        public static List<DBObjectCollection> CurveToRegion(DBObjectCollection inputdbs, Point3dCollection centerpts, int smooth = 10)
        {
            List<double> dS = new List<double>();
            return CurveToRegion(inputdbs, centerpts, ref dS, smooth);
        }
        /// <summary>
        /// Each returned collection is one region: the outer boundary polyline first, then one
        /// polyline per hole. For every kept region the centroid is appended to centerpts and the
        /// area to ds, so index k in all three refers to the same region. Existing contents of
        /// centerpts and ds are not cleared.
        /// </summary>
        public static List<DBObjectCollection> CurveToRegion(DBObjectCollection inputdbs, Point3dCollection centerpts, ref List<double> ds, int smooth)
        {
            List<DBObjectCollection> rs = new List<DBObjectCollection>();
            // The progress meter exists only for inputs over 1000 objects, which is why every
            // later use is null-checked.
            lhProgressMeter pm = inputdbs.Count > 1000 ? new lhProgressMeter("CurveToRegion", 7, true) : null;
            List<NTSGeometries.Geometry> lstLine = inputdbs.LineToGeometry(smooth);
            if (pm != null) pm.StopPeriod("LineToGeometry", 5);

            // Fewer than three straight segments cannot enclose an area, so the result stays
            // empty.
            if (lstLine.Count >= 3)
            {
                Polygonizer polygonizer = new Polygonizer(false);
                polygonizer.Add(lstLine);
                if (pm != null) pm.StopPeriod("Adding lstLine", 5);
                var polygons = polygonizer.GetPolygons();
                if (pm != null) pm.StopPeriod("GetPolygons", 5);
                // Sorting by centroid X ascending, then by negated Y, gives a left-to-right order,
                // with higher centroids first when X ties.
                foreach (NTSGeometries.Geometry polygon in polygons.OrderBy(x => x.Centroid.X).ThenBy(x => -x.Centroid.Y))
                {
                    DBObjectCollection dbs = new DBObjectCollection();
                    if (!(polygon is NTSGeometries.Polygon poly)) continue;
                    if (poly.GeometryType == "Polygon")
                    {
                        NTSGeometries.LineString lineString = poly.ExteriorRing;
                        NTSGeometries.LineString[] lineStrings = poly.InteriorRings;

                        // The outer ring is added first so that dbs[0] is the outer boundary,
                        // which CurveToPolygonizer relies on.
                        Polyline curve = LineStringToPolyline(lineString);
                        
                        if (curve != null)
                        {
                            dbs.Add(curve);
                            foreach (NTSGeometries.LineString lineString1 in lineStrings)
                            {
                                Polyline rcurve = LineStringToPolyline(lineString1);
                                if (rcurve != null) dbs.Add(rcurve);
                            }
                            // Centroid, area and region are appended together, keeping the three
                            // lists aligned.
                            Point3d pt = new Point3d(poly.Centroid.X, poly.Centroid.Y, 0);
                            centerpts.Add(pt);
                            ds.Add(poly.Area);
                            rs.Add(dbs);
                        }
                    }
                }
                if (pm != null) pm.StopPeriod("LineStringToPolyline", 5);

                // Cut edges and dangles are reported but never returned; only LineString results
                // are printed.
                foreach (var cutEdges in polygonizer.GetCutEdges())
                {
                    switch(cutEdges.OgcGeometryType)
                    {
                        case NTSGeometries.OgcGeometryType.LineString:
                            var lineString = cutEdges;
                            EDs.Princ("Đường giao cắt, chồng nhau: " + lineString.ToText(), "");
                            break;
                        default:
                            break;
                    }
                }
                foreach (var danglingLine in polygonizer.GetDangles())
                {
                    switch(danglingLine.OgcGeometryType)
                    {
                        case NTSGeometries.OgcGeometryType.LineString:
                            var lineString = danglingLine;
                            EDs.Princ("Đường treo: " + string.Join(" ", lineString.Coordinates.Select(x=>x.X.ToString()+","+ x.Y.ToString())), "");
                            break;
                        default:
                            break;
                    }
                }
                if (pm != null) pm.StopPeriod("Reporting", 5);
            }
            if (pm != null) pm.EndJob("Eding Count=" + rs.Count.ToString());
            return rs;
        }

        /// <summary>
        /// Builds the polygonizer input. The curves are exploded, passed through BreakInSets, cut
        /// into two-point segments, then each endpoint is rounded to smooth decimals and snapped
        /// onto an earlier endpoint.
        /// </summary>
        private static List<NTSGeometries.Geometry> LineToGeometry(this DBObjectCollection dbs, int smooth)
        {
            var vie = Regs.Get<string>("MIVELIA\\lorlaVik\\", "Language", "VIE", RegTFType.YesNo) == "VIE";

            List<NTSGeometries.Geometry> lstLine = new List<NTSGeometries.Geometry>();
            lhProgressMeter pm = dbs.Count > 1000 ? new lhProgressMeter("LineToGeometry Count=" + dbs.Count.ToString(), 7, true) : null;
            DBObjectCollection dbsnew = dbs.Clone().Explode();
            if (pm != null) pm.StopPeriod("Exploded Count=" + dbsnew.Count.ToString(), 5);
            DBObjectCollection dbs2 = dbsnew.BreakInSets();
            if (pm != null) pm.StopPeriod("BreakInSets Count=" + dbs2.Count.ToString(), 5);
            List<Point3dCollection> ptss = dbs2.ExplodeToLines();
            if (pm != null) pm.StopPeriod("ExplodeToLines Count=" + ptss.Count.ToString(), 5);

            List<Point3dCollection> tempss = new List<Point3dCollection>();
            List<Point3d> tempspts = new List<Point3d>();
            // Example: smooth = 10 gives MinLenAllowed = 1e-10 and a snap radius of 1000 * 1e-10 =
            // 1e-7.
            double MinLenAllowed = Math.Pow(.1, smooth);
            foreach (Point3dCollection pts in ptss)
            {
                // The endpoint snaps to the first stored point within the radius, not the nearest
                // one, so the result depends on segment order.
                Point3d p1 = pts[0].Round(smooth);
                foreach (Point3d pt1 in tempspts)
                {
                    if (pt1.DistanceTo(p1) < 1000 * MinLenAllowed)
                    {
                        p1 = pt1;
                        break;
                    }
                }
                Point3d p2 = pts[1].Round(smooth);
                foreach (Point3d pt1 in tempspts)
                {
                    if (pt1.DistanceTo(p2) < 1000 * MinLenAllowed)
                    {
                        p2 = pt1;
                        break;
                    }
                }
                if (!tempspts.Contains(p1)) tempspts.Add(p1);
                if (!tempspts.Contains(p2)) tempspts.Add(p2);
                // A segment that collapses after snapping is skipped, but its endpoints have
                // already been stored for later snapping.
                if (p1.DistanceTo(p2) == 0) continue;
                // Both directions of each kept segment are stored, so a reversed copy is also
                // caught. The test sums the two endpoint distances against MinLenAllowed.
                if (tempss.Any(x => x[0].DistanceTo(p1) + x[1].DistanceTo(p2) < MinLenAllowed))
                    continue;
                tempss.Add(new Point3dCollection() { p1, p2 });
                tempss.Add(new Point3dCollection() { p2, p1 });
                NTSGeometries.LineString lineString = new NTSGeometries.LineString(new[] { new NTSGeometries.Coordinate(p1.X, p1.Y), new NTSGeometries.Coordinate(p2.X, p2.Y) });
                lstLine.Add(lineString);
            }
            if (pm != null) pm.StopPeriod("ExplodeToLines Count=" + lstLine.Count.ToString(), 5);
            if (pm != null) pm.EndJob("Ending");
            return lstLine;
        }
        /// <summary>
        /// 8 * Atan(1) is 2π. When the start angle is past the end angle, it is moved back one turn
        /// so the sweep stays positive. The bulge is tan(sweep / 4); for a half circle, tan(π / 4)
        /// = 1. The sign is negated for clockwise.
        /// </summary>
        public static double BulgeFromCurve(CircularArc3d curve, bool clockwise)
        {
            double bulge = 0;
            double startAngle;
            if (curve.StartAngle > curve.EndAngle)
                startAngle = curve.StartAngle - 8 * Math.Atan(1);
            else
                startAngle = curve.StartAngle;
            bulge = Math.Tan((curve.EndAngle - startAngle) / 4);
            if (clockwise) bulge = -bulge;
            return bulge;
        }
        /// <summary>
        /// Removes repeated consecutive coordinates, finds the longest edge, and rotates the closed
        /// ring so that it starts and ends at that edge's first point. Example: ring A,B,C,D,A with
        /// longest edge C→D gives indlong = 2 and pts2 = C,D,A,B,C. The last point is skipped in
        /// the first loop because it repeats the first.
        /// </summary>
        private static Polyline LineStringToPolyline(NTSGeometries.LineString lstr)
        {
            Point3dCollection pts = new Point3dCollection();
            var coors = lstr.Coordinates;

            int indlong = 0;
            double longD = 0;
            for (int i = 0; i < coors.Length; i++)
            {
                Point3d pt = new Point3d(coors[i].X, coors[i].Y, 0);
                if (pts.Count > 0 && pt.DistanceTo(pts.Last(1)) == 0) continue;
                if (pts.Count > 0 && pt.DistanceTo(pts.Last(1)) > longD)
                {
                    longD = pt.DistanceTo(pts.Last(1));
                    indlong = pts.Count - 1;
                }
                pts.Add(pt);
            }
            Point3dCollection pts2 = new Point3dCollection();
            for (int i = indlong; i < pts.Count - 1; i++)
            {
                pts2.Add(pts[i]);
            }
            for (int i = 0; i <= indlong; i++)
            {
                pts2.Add(pts[i]);
            }
            return LineStringToPolyline(pts2);
        }
        /// <summary>
        /// Adds one vertex per point. Where a run matches the chord pattern made by ExplodeToLines
        /// for an arc, the run becomes a single vertex with a bulge. With n = 10, an arc starting
        /// at point i has chords 0.4l, 0.2l, 0.4l, then seven of length l, then 0.4l, 0.2l, 0.4l,
        /// so it ends at point i+14.
        /// </summary>
        public static Polyline LineStringToPolyline(Point3dCollection pts)
        {
            Polyline pLine = new Polyline();
            for (int i = 0; i < pts.Count - 1; i++)
            {
                // Keeps i+3 in range for the start-marker test.
                if (i < pts.Count - 7)
                {
                    double dis = pts[i].DistanceTo(pts[i + 1]);
                    // A near-zero segment adds no vertex for its first point.
                    if (dis < 0.0000000001) continue;
                    // Start marker: the next chord is half of dis and the one after equals dis,
                    // each within 0.1% of dis.
                    if (Math.Abs(dis - 2 * pts.Dist(i + 1, i + 2)) < 0.001 * dis &&
                        Math.Abs(dis - pts.Dist(i + 3, i + 2)) < 0.001 * dis)
                    {
                        int j = i + 4;
                        bool wbulge = false;
                        // Searches for the mirrored end marker: equal, half, equal. The bound
                        // keeps j+3 inside the collection.
                        for (; j < pts.Count - 3; j++)
                        {
                            if (Math.Abs(dis - pts.Dist(j, j + 1)) < 0.001 * dis &&
                                Math.Abs(dis - 2 * pts.Dist(j + 2, j + 1)) < 0.001 * dis &&
                                Math.Abs(dis - pts.Dist(j + 2, j + 3)) < 0.001 * dis)
                            {
                                wbulge = true;
                                break;
                            }
                        }
                        if (wbulge)
                        {
                            // The arc passes through the middle point of the run. For the n = 10
                            // pattern, j = i+11 and (i + j + 3) / 2 = i+7, which is the point at
                            // 5l, half the arc length.
                            CircularArc3d arc = new CircularArc3d(pts[i], pts[(int)(0.5 * (i + j + 3))], pts[j + 3]);
                            double bulge = BulgeFromCurve(arc, Coords.IsClockwise(new Point3dCollection() { pts[i], pts[(int)(0.5 * (i + j + 3))], pts[j + 3] }));

                            pLine.AddVertexAt(pLine.NumberOfVertices, pts[i].To2d(), bulge, 0, 0);
                            // The loop increment moves i to j+3, so the next vertex is the arc's
                            // end point.
                            i = j + 2;
                            continue;
                        }
                    }
                }
                pLine.AddVertexAt(pLine.NumberOfVertices, pts[i].To2d(), 0, 0, 0);
            }

            // The final point always closes the polyline with no bulge.
            pLine.AddVertexAt(pLine.NumberOfVertices, pts.Last(1).To2d(), 0, 0, 0);
            return pLine;
        }

        /// <summary>
        /// Keeps the first occurrence of each segment. Endpoints are rounded to smooth decimals for
        /// comparison only, and the original unrounded ps is kept. Zero-length segments are
        /// dropped.
        /// </summary>
        public static List<Point3dCollection> PurgePtss(List<Point3dCollection> ptss, int smooth = 7)
        {
            List<Point3dCollection> ptss2 = new List<Point3dCollection>();
            string tempstr = "";
            foreach (Point3dCollection ps in ptss)
            {
                Point3d p1 = ps[0].Round(smooth);
                Point3d p2 = ps[1].Round(smooth);
                if (p1.DistanceTo(p2) == 0) continue;
                string t = p1.X.ToString() + "," + p1.Y.ToString() + " " + p2.X.ToString() + "," + p2.Y.ToString();
                string t2 = p2.X.ToString() + "," + p2.Y.ToString() + " " + p1.X.ToString() + "," + p1.Y.ToString();
                // Each key is stored as a whole line ending in a newline. Prefixing a newline to
                // both sides makes the first entry matchable and prevents partial matches.
                if (("\n" + tempstr).Contains("\n" + t + "\n") || ("\n" + tempstr).Contains("\n" + t2 + "\n"))
                    continue;
                tempstr += t + "\n";
                tempstr += t2 + "\n";
                ptss2.Add(ps);
            }
            return ptss2;
        }
        /// <summary>
        /// Same purge with a distance tolerance: ps is dropped if a kept entry matches both ends
        /// within tol, in either direction. Each check scans all kept entries.
        /// </summary>
        public static List<Point3dCollection> PurgePtss(List<Point3dCollection> ptss, double tol)
        {
            List<Point3dCollection> ptss2 = new List<Point3dCollection>();
            foreach (Point3dCollection ps in ptss)
            {
                if (!ptss2.Any(x => x.First().DistanceTo(ps.First()) < tol && x.Last(1).DistanceTo(ps.Last(1)) < tol) &&
                    !ptss2.Any(x => x.First().DistanceTo(ps.Last(1)) < tol && x.Last(1).DistanceTo(ps.First()) < tol))
                    ptss2.Add(ps);
            }
            return ptss2;
        }
        /// <summary>
        /// Wraps the list in a DBObjectCollection and reuses the overload below.
        /// </summary>
        public static List<Point3dCollection> ExplodeToLines<T>(this List<T> dbs) where T : Curve
                => dbs.ToList<DBObject>().ToCollection().ExplodeToLines();
        /// <summary>
        /// Returns two-point segments. A Line stays whole, an Arc gets the marker chord pattern
        /// recognised by LineStringToPolyline, and any other curve is cut into n equal lengths
        /// along the curve.
        /// </summary>
        public static List<Point3dCollection> ExplodeToLines(this DBObjectCollection dbs)
        {
            int n = 10; // Độ path của curve
            List<Point3dCollection> lstpts = new List<Point3dCollection>();
            foreach (var item in dbs.Explode())
            {
                var curve = item as Curve;
                double len = curve.Length();
                if (curve == null) continue;
                var line = curve as Line;
                if (line != null) lstpts.Add(new Point3dCollection() { line.StartPoint, line.EndPoint });
                else
                {
                    var arc = curve as Arc;
                    if (arc != null)
                    {
                        // l is one tenth of the arc length. The first and last tenths are split at
                        // 0.4l and 0.6l into three chords, and the middle eight tenths become
                        // plain chords.
                        double l = arc.Length / n;
                        lstpts.Add(new Point3dCollection() { arc.StartPoint, arc.GetPointAtDist(0.4 * l) });
                        lstpts.Add(new Point3dCollection() { arc.GetPointAtDist(0.4 * l), arc.GetPointAtDist(0.6 * l) });
                        lstpts.Add(new Point3dCollection() { arc.GetPointAtDist(0.6 * l), arc.GetPointAtDist(l) });
                        for (int i = 1; i < n - 1; i++)
                        {
                            lstpts.Add(new Point3dCollection() { curve.GetPointAtDist(i * len / n), curve.GetPointAtDist((i + 1) * len / n) });
                        }
                        lstpts.Add(new Point3dCollection() { curve.GetPointAtDist((n - 1) * len / n), arc.GetPointAtDist((n - 1) * len / n + 0.4 * l) });
                        lstpts.Add(new Point3dCollection() { curve.GetPointAtDist((n - 1) * len / n + 0.4 * l), arc.GetPointAtDist((n - 1) * len / n + 0.6 * l) });
                        lstpts.Add(new Point3dCollection() { arc.GetPointAtDist((n - 1) * len / n + 0.6 * l), arc.EndPoint });
                    }
                    else
                    {
                        // Each piece spans len / n, measured as distance along the curve.
                        for (int i = 0; i < n; i++)
                        {
                            lstpts.Add(new Point3dCollection() { curve.GetPointAtDist(i * len / n), curve.GetPointAtDist((i + 1) * len / n) });
                        }
                    }
                }
            }
            return lstpts;
        }

        /// <summary>
        /// Extension wrapper that throws away centroids and areas.
        /// </summary>
        public static DBObjectCollection CurveToPolygonizer(this DBObjectCollection dbs, int smooth)
        {
            Point3dCollection pts = new Point3dCollection();
            List<double> dS = new List<double>();
            return CurveToPolygonizer(dbs, pts, ref dS, smooth);
        }
        /// <summary>
        /// Keeps only the Polyline entries from CurveToPolygonizer, which are each region's outer
        /// boundary.
        /// </summary>
        public static List<Polyline> CurveToPolylineList(DBObjectCollection dbs, Point3dCollection centerpts, ref List<double> ds, int smooth)
        {
            List<Polyline> polylines = new List<Polyline>();
            DBObjectCollection dbs2 = CurveToPolygonizer(dbs, centerpts, ref ds, smooth);
            if (dbs2.Count > 0)
            {
                foreach (DBObject o in dbs2)
                {
                    if (o is Polyline poly)
                        polylines.Add(poly);
                }
            }
            return polylines;
        }
        /// <summary>
        /// Wraps a single object, runs the region pipeline, and returns the first result whose
        /// exact runtime type is Polyline, or null.
        /// </summary>
        public static Polyline CurveToPolyline(DBObject db, int smooth)
        {
            Point3dCollection centerpts = new Point3dCollection();
            List<double> ds = new List<double>();
            Polyline polyline = null;
            DBObjectCollection dbs = new DBObjectCollection() { db };
            DBObjectCollection dbs2 = CurveToPolygonizer(dbs, centerpts, ref ds, smooth);
            if (dbs2.Count > 0)
            {
                foreach (DBObject o in dbs2)
                {
                    // The exact type comparison excludes subclasses of Polyline.
                    if (typeof(Polyline) == o.GetType())
                    {
                        polyline = o as Polyline;
                        break;
                    }
                }
            }
            return polyline;
        }
        /// <summary>
        /// Takes only dbs[0] of each region, the outer boundary, so holes are dropped. centerpts
        /// and ds still get one entry per region, matching the output order whenever every region
        /// is non-empty.
        /// </summary>
        public static DBObjectCollection CurveToPolygonizer(DBObjectCollection dbs, Point3dCollection centerpts, ref List<double> ds, int smooth)
        {
            DBObjectCollection dbs2 = new DBObjectCollection();
            List<DBObjectCollection> rsdbss = CurveToRegion(dbs, centerpts, ref ds, smooth);
            foreach (var rsdbs in rsdbss)
                if (rsdbs.Count > 0) dbs2.Add(rsdbs[0]);
            return dbs2;
        }
    }
}
