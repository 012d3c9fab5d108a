/*
 * Gives AutoCAD's non-generic Point3dCollection LINQ-style queries by casting its items to
 * Point3d, plus copy-and-transform helpers that build new collections instead of changing the
 * input. It also holds a small set of planar geometry routines. The cleanup chain starts at
 * RemoveStraight on a collection: it copies the points to a list, drops near-consecutive
 * duplicates, then repeatedly removes interior points whose Project result lies within tolerance.
 * Project is built on the signed DistanceTo and GetVectorTo helpers. Project sets the ANGBASE
 * system variable to 0 and puts the old value back before returning.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad;

public static class Point3dCollectionExtensions
{
    /// <summary>
    /// A null predicate is replaced by one that matches every point. An empty collection therefore
    /// yields default(Point3d), which is (0,0,0).
    /// </summary>
    public static Point3d FirstOrDefault(this Point3dCollection pts, Func<Point3d, bool>? predicate = null)
        => pts.Cast<Point3d>().FirstOrDefault(predicate?? (p => true));

    /// <summary>
    /// Despite its name this filters rather than projects, exactly like Where below; the result is
    /// a new list.
    /// </summary>
    public static List<Point3d> Select(this Point3dCollection pts, Func<Point3d, bool>? predicate = null)
        => pts.Cast<Point3d>().Where(predicate ?? (p => true)).ToList();
    public static List<Point3d> Where(this Point3dCollection pts, Func<Point3d, bool>? predicate = null)
        => pts.Cast<Point3d>().Where(predicate ?? (p => true)).ToList();
    /// <summary>
    /// Counts the points that pass the predicate; with no predicate it counts every point.
    /// </summary>
    public static int Count(this Point3dCollection pts, Func<Point3d, bool>? predicate = null)
        => pts.Cast<Point3d>().Where(predicate ?? (p => true)).Count();
    public static bool Any(this Point3dCollection pts, Func<Point3d, bool>? predicate = null) 
        => pts.Cast<Point3d>().Any(predicate ?? (p => true));

    /// <summary>
    /// The match is inclusive: with tol 1, a point exactly 1 away counts. The List/IEnumerable
    /// versions in Point3dExtensions use a strict &lt; instead.
    /// </summary>
    public static bool Any(this Point3dCollection pts, Point3d pt, double tol) 
        => pts.Cast<Point3d>().Any(p => p.DistanceTo(pt) <= tol);
    public static bool Contains(this Point3dCollection pts, Point3d pt, double tol) 
        => pts.Cast<Point3d>().Any(p => p.DistanceTo(pt) <= tol);

    /// <summary>
    /// Builds a new collection in reverse index order; the input is left as it was.
    /// </summary>
    public static Point3dCollection Reverse(this Point3dCollection pts)
    {
        var newPts = new Point3dCollection();
        for (int i = pts.Count - 1; i >= 0; i--)
            newPts.Add(pts[i]);
        return newPts;
    }

    /// <summary>
    /// Each point contributes its own ToString text, and the texts are separated by commas.
    /// </summary>
    public static string StringJoin(this Point3dCollection pts)
        => string.Join(",", pts.Cast<Point3d>());
    public static string StringJoin(this IEnumerable<Point3d> pts)
        => string.Join(",", pts);

    /// <summary>
    /// Keeps X and Y and drops Z, so points that differ only in Z become equal 2D points.
    /// </summary>
    public static Point2dCollection To2d(this Point3dCollection pts)
    {
        var pt2ds = new Point2dCollection();
        foreach (Point3d pt in pts)
            pt2ds.Add(new Point2d(pt.X, pt.Y));
        return pt2ds;
    }

    /// <summary>
    /// Indexes Count - 1 directly, so there is no empty-collection fallback, unlike First, which
    /// returns Point3d.Origin when the collection is empty.
    /// </summary>
    public static Point3d Last(this Point3dCollection pts)
        => pts[pts.Count - 1];
    public static Point3d First(this Point3dCollection pts)
        => pts.Count > 0 ? pts[0] : Point3d.Origin;

    public static void Add(this Point3dCollection pts, params Point3d[] ps)
    {
        foreach (var p in ps)
            pts.Add(p);
    }
    public static void Add(this List<Point3d> pts, params Point3d[] ps)
    {
        foreach (var p in ps)
            pts.Add(p);
    }
    public static void Add(this List<Point3d> pts, Point3dCollection ps)
    {
        foreach (Point3d p in ps)
            pts.Add(p);
    }
    
    /// <summary>
    /// Point i is dropped when a later point lies within tol, so of a near-duplicate pair the later
    /// one survives. The inner loop stops before the final index, so the final point is never among
    /// the points compared.
    /// </summary>
    public static Point3dCollection RemoveDuplicate1(this Point3dCollection pts, double tol = 0.001)
    {
        var newpts = new Point3dCollection();
        for (int i = 0; i < pts.Count; i++)
        {
            bool add = true;
            for (int j = i + 1; j < pts.Count - 1; j++)
            {
                if (pts[i].DistanceTo(pts[j]) <= tol)
                {
                    add = false;
                    break;
                }
            }
            if (add) newpts.Add(pts[i]);
        }
        return newpts;
    }
    /// <summary>
    /// Works on a copy and compares each point with the last point kept. Example with tol 1 and X
    /// values 0, 0.5, 0.9, 3: 0.5 is removed, 0.9 is then compared with 0 and removed, and 3 stays,
    /// giving 0, 3.
    /// </summary>
    public static List<Point3d> RemoveDuplicate(this List<Point3d> pts, double tol = 1)
    {
        var newpts = pts.ToList();
        for (int i = 1; i < newpts.Count; i++)
        {
            if (newpts[i - 1].DistanceTo(newpts[i]) > tol)
                continue;
            // The i-- makes the next iteration look at the same index again, which now holds the
            // following point.
            newpts.RemoveAt(i--);
        }
        return newpts;
    }
    /// <summary>
    /// Compares each point with its original predecessor rather than the last kept point, using a
    /// strict &lt; tol. The first and last points are always kept. With tol 1 and X values 0, 0.5,
    /// 0.9, 3, the result is 0, 3, because 0.9 is only 0.4 from 0.5.
    /// </summary>
    public static Point3dCollection RemoveDuplicate(this Point3dCollection pts, double tol)
    {
        var newpts = new Point3dCollection();
        for (int i = 0; i < pts.Count; i++)
        {
            bool add = true;
            if (i > 0 && pts[i - 1].DistanceTo(pts[i]) < tol)
            {
                add = false;
            }
            if (add || i == 0 || i == pts.Count - 1)
                newpts.Add(pts[i]);
        }

        return newpts;
    }

    /// <summary>
    /// The same tol is used for both the duplicate pass (inclusive, list version) and the
    /// straightness pass.
    /// </summary>
    public static Point3dCollection RemoveStraight(this Point3dCollection pts, double tol = 0.001)
    {
        var newpts = pts.ToList()
            .RemoveDuplicate(tol)
            .RemoveStraight(tol);

        var pur = new Point3dCollection();
        newpts.ForEach(q => pur.Add(q));
        return pur;
    }
    /// <summary>
    /// Remove the point that the 3 points are straight
    /// </summary>
    /// <param name="_pts"></param>
    /// <param name="tol"></param>
    /// <returns></returns>
    public static List<Point3d> RemoveStraight(this List<Point3d> _pts, double tol = 0.01)
    {
        // The caller's list is copied, so removals never touch it.
        var pts = _pts.ToList();
        int infi = 0;
        bool removed = true;
        // Each pass removes at most one point and then restarts the scan, because removal shifts
        // the indices. The loop ends after a pass that removes nothing, or after 999 passes.
        while (removed && ++infi <= 999)
        {
            removed = false;
            for (int i = 0; i < pts.Count; i++)
            {
                // The first and last points are never candidates, so the ends of an open run
                // always survive.
                if (i == 0 || i == pts.Count - 1)
                    continue;

                // Only interior indices get here, so o is i - 1 and n is i + 1.
                int o = i == 0 ? pts.Count - 1 : i - 1;
                int n = i == pts.Count - 1 ? 0 : i + 1;
                Point3d p1 = pts[o];
                Point3d p0 = pts[i];
                Point3d p2 = pts[n];
                // A point is removed when the point that Project returns for it lies within tol of
                // it.
                var ppt = p0.Project(p1, p2);
                if (ppt.DistanceTo(pts[i]) > tol)
                    continue;
                pts.RemoveAt(i);
                removed = true;
                break;
            }
        }

        return pts;
    }

    public static Point3d Project(this Point3d pt, Point3d p1, Point3d p2, bool extend)
    {
        // ANGBASE is read first so it can be written back after the construction.
        double u = Sysvar.Double("ANGBASE");
        Sysvar.Set("ANGBASE", 0);
        double d = pt.DistanceTo(p1, p2);
        var vec = pt.GetVectorTo(p1, p2);
        // Starts at p1 and moves in the direction of GetVectorTo's vector, a distance of the
        // signed offset d plus 0.12. Example: pt (1,0.005), p1 (0,0), p2 (2,0) gives d 0.005 and
        // vector (1,0), so ppt is (0.125,0,0).
        var ppt = p1.Polar(vec.AngleOnPlane(new Plane()), d + 0.12);
        if (extend == false)
        {
            // The result is replaced by p2's X and Y at p1's Z when the line through ppt and pt
            // meets line p1–p2 outside p1–p2's bounding box. In the example the lines meet at X
            // 0.125, which lies inside 0..2, so ppt is kept.
            if (!IsCross(ppt, pt, p1, p2))
                ppt = p1.Polar(p1.GetAngleTo(p2), p1.DistanceTo(p2));
        }
        Sysvar.Set("ANGBASE", u);
        return ppt;

        static bool IsCross(Point3d p, Point3d p2, Point3d p3, Point3d p4)
        {
            double denominator = (p.X - p2.X) * (p3.Y - p4.Y) - (p.Y - p2.Y) * (p3.X - p4.X);
            // A near-zero denominator means the lines are parallel and is treated as
            // "no crossing".
            if (Math.Abs(denominator) <= 0.00001) return false;
            // This is the intersection of the two infinite lines by the determinant formula. Only
            // the p3–p4 bounding box is then checked, not the p–p2 segment.
            double pX = ((p.X * p2.Y - p2.X * p.Y) * (p3.X - p4.X) - (p.X - p2.X) * (p3.X * p4.Y - p4.X * p3.Y)) / denominator;
            double pY = ((p.X * p2.Y - p2.X * p.Y) * (p3.Y - p4.Y) - (p.Y - p2.Y) * (p3.X * p4.Y - p4.X * p3.Y)) / denominator;
            return pX >= Math.Min(p3.X, p4.X) && pX <= Math.Max(p3.X, p4.X)
                && pY >= Math.Min(p3.Y, p4.Y) && pY <= Math.Max(p3.Y, p4.Y);
        }
    }

    public static Point3d Project(this Point3d pt, Point3d p1, Point3d p2) => pt.Project(p1, p2, false);

    /// <summary>
    /// The vector starts as p1→p2 and is scaled by half the ratio of the shorter to the longer
    /// distance from pt. It is reversed when pt is nearer p1. Example: pt (1,1), p1 (0,0), p2 (4,0)
    /// gives d1 ≈ 1.414 and d2 ≈ 3.162, so the result is (-4,0) × 0.2236 ≈ (-0.894,0).
    /// </summary>
    public static Vector3d GetVectorTo(this Point3d pt, Point3d p1, Point3d p2)
    {
        double d1 = pt.DistanceTo(p1);
        double d2 = pt.DistanceTo(p2);
        Vector3d resultV = p1.GetVectorTo(p2);
        if (d1 < d2)
            resultV = resultV.RotateBy(Math.PI, Vector3d.ZAxis)
                .MultiplyBy(0.5 * (d1 / d2));
        else
            resultV = resultV
                .MultiplyBy(0.5 * (d2 / d1));

        return resultV;
    }
    /// <summary>
    /// pt to  p1p0 + p1p2
    /// </summary>
    /// <param name="pt"></param>
    /// <param name="p1"></param>
    /// <param name="p2"></param>
    /// <returns></returns>
    public static double DistanceTo(this Point3d pt, Point3d p1, Point3d p2)
    {
        // This is a signed perpendicular distance, positive when pt lies left of p1→p2. Example:
        // p1 (0,0), p2 (2,0), pt (1,0.005) gives angle ≈ -0.005, so the result ≈ 0.005.
        double angle = p1.GetAngleTo(p2) - p1.GetAngleTo(pt);
        return Math.Sin(angle) * p1.DistanceTo(pt) * -1;
    }

    /// <summary>
    /// With extend true the curve counts as extended beyond its ends when the closest point is
    /// found.
    /// </summary>
    public static Point3d GetClosestPointTo(this Point3d pt, Curve cv, bool extend = false)
        => cv.GetClosestPointTo(pt, extend);
    public static Point3d ProjectTo(this Point3d pt, Curve cv, bool extend = false)
        => pt.GetClosestPointTo(cv, extend);
    /// <summary>
    /// This is the straight distance from pt to the closest point found on the curve.
    /// </summary>
    public static double DistanceTo(this Point3d pt, Curve cv, bool extend = false)
        => pt.DistanceTo(pt.GetClosestPointTo(cv, extend));
}
