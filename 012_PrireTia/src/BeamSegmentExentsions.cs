/*
 * Helpers that read the direction at either end of a point run after dropping points that nearly
 * coincide with the end point, and that splice a second run onto whichever end of a first run is
 * nearest. VectorLast and VectorFirst remove points from the collection they are given, so
 * TryToConnect trims its own dictionary entry as a side effect.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PrireTia
{
    public static class BeamSegmentExentsions
    {
        /// <summary>
        /// True when a master is found for every base level; with no base levels it returns true,
        /// because Any on an empty sequence is false.
        /// </summary>
        public static bool HasFullMaster(this ItemSegment seg, List<ItemSegment> Masters)
        {
            return !seg.GetBaseLevels.Select(x => seg.FindMasterIn(Masters, x)).Any(x => x == null);
        }
        public static Vector3d VectorLast(this Point3dCollection pts)
        {
            Point3d pt1 = Point3d.Origin,
                    pt2 = Point3d.Origin;
            return pts.VectorLast(ref pt1, ref pt2);
        }
        public static Vector3d VectorFirst(this Point3dCollection pts)
        {
            Point3d pt1 = Point3d.Origin,
                    pt2 = Point3d.Origin;
            return pts.VectorFirst(ref pt1, ref pt2);
        }
        public static Vector3d VectorLast(this Point3dCollection pts, ref Point3d p01, ref Point3d p02)
        {
            p01 = pts.Last(2);
            p02 = pts.Last();
            // Removes the point at Count - 2 while it lies within 0.1 of the end point. For
            // example, (0,0),(10,0),(10.05,0) loses (10,0) and yields the vector (10.05,0).
            while (p01.Dist2d(p02).Eq(0,0.1))
            {
                pts.RemoveAt(pts.Count - 2);
                p01 = pts.Last(2);
            }
            return p01.GetVectorTo(p02);
        }
        /// <summary>
        /// Works like VectorLast at the start: the vector runs from pts[1] to pts[0], pointing out
        /// of the first end.
        /// </summary>
        public static Vector3d VectorFirst(this Point3dCollection pts, ref Point3d p01, ref Point3d p02)
        {
            p01 = pts[1];
            p02 = pts[0];
            while (p01.Dist2d(p02).Eq(0, 0.1))
            {
                pts.RemoveAt(1);
                p01 = pts[1];
            }
            return p01.GetVectorTo(p02);
        }
        public static void TryToConnect(this Curve cv, Dictionary<Curve,Point3dCollection> cpts, double MaxDistance2)
        {
            // Throws KeyNotFoundException when cv is not a key in cpts.
            var pts = cpts[cv];
            var Vx = pts.VectorLast();
            var p02 = pts.Last();
            // The body leaves the dictionary and p02 unchanged, so it is run once, not looped
            // while another curve that is not erased has a point within MaxDistance2 of the end.
            if (cpts.Any(x => x.Key != cv && !x.Key.IsErased && x.Value.Any(x1 => x1.Dist2d(p02) < MaxDistance2)))
            {
                var f = cpts.Where(x => x.Key != cv && !x.Key.IsErased && x.Value.Any(x1 => x1.Dist2d(p02) < MaxDistance2));
            }
        }
        /// <summary>
        /// Duplicates are removed first with tolerance dup, then straight points with tolerance
        /// str.
        /// </summary>
        public static Point3dCollection RemoveDupStr(this List<Point3d> pts, double dup = 1, double str = 0.01) => pts.RemoveDuplicate(dup).RemoveStraight(str).ToCollection();
        public static Point3dCollection RemoveDupStr(this Point3dCollection pts, double dup = 1, double str = 0.01) => pts.ToList().RemoveDuplicate(dup).RemoveStraight(str).ToCollection();
        /// <summary>
        /// Returns a new collection. The four end pairings are tried in order against their
        /// minimum, so one of them always matches and a tie goes to the earlier case. Both touching
        /// end points are kept.
        /// </summary>
        public static Point3dCollection JoinPts(this Point3dCollection _pts, Point3dCollection ps)
        {
            var pts = new Point3dCollection(); pts.Add(_pts);
            var p = pts;
            var mpx = Maths.Min(new[] { ps[0].Dist2d(p[0]), ps[0].Dist2d(p.Last()), ps.Last().Dist2d(p[0]), ps.Last().Dist2d(p.Last()) });
            // Inserting each point at index 0 reverses ps: with p = A..B and ps = C..D, where C is
            // next to A, the result is D..C,A..B.
            if (ps[0].Dist2d(p[0]).Eq(mpx, 0.1)) foreach (var p1 in ps) p.Insert(0, p1);
            else if (ps[0].Dist2d(p.Last()).Eq(mpx, 0.1)) p.Add(ps);
            else if (ps.Last().Dist2d(p[0]).Eq(mpx, 0.1))
            {
                ps = ps.Reverse();
                foreach (var p1 in ps) p.Insert(0, p1);
            }
            else if (ps.Last().Dist2d(p.Last()).Eq(mpx, 0.1)) p.Add(ps.Reverse());
            return p;
        }
        /// <summary>
        /// Edits pts in place and seeds it from cv0 when it is empty. Because md comes from
        /// cv.MinDist, a branch runs only when an end point of cv lies within 0.1 of md; otherwise
        /// pts is left unchanged.
        /// </summary>
        public static void GetJoinPts(this Curve cv0, ref Point3dCollection pts, Curve cv)
        {
            if (pts.Count == 0) pts = cv0.Coordinates();
            var ps = cv.Coordinates();
            var md = Math.Min(cv.MinDist(pts[0]),cv.MinDist(pts.Last()));
            if (ps[0].Dist2d(pts[0]).Eq(md, 0.1)) foreach (var p1 in ps) pts.Insert(0, p1);
            else if (ps[0].Dist2d(pts.Last()).Eq(md, 0.1)) pts.Add(ps);
            else if (ps.Last().Dist2d(pts[0]).Eq(md, 0.1)) foreach(var p1 in ps.Reverse()) pts.Insert(0, p1);
            else if (ps.Last().Dist2d(pts.Last()).Eq(md, 0.1)) pts.Add(ps.Reverse());
        }
    }
}
