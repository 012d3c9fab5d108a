/*
 * Point utilities for drawing commands: tolerance matching, shifted copies, text output,
 * point-in-outline tests, parsing a point from free text, collecting vertices from drawing
 * objects, and polar construction. Most geometry works in X and Y only. Angles are radians
 * counter-clockwise from +X, as returned by GetAngleTo through Math.Atan2, and every Polar helper
 * takes them in that form. GetPointList and the ToWCS/ToUCS pair reach outside the point values:
 * the first opens objects by id and reads FUZZ through Sysvar, and the second hands conversion to
 * Complex.To.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad;

public static class Point3dExtensions
{
    /// <summary>
    /// The match is strict: with tol 1, a point exactly 1 away does not count. The
    /// Point3dCollection overloads use &lt;= instead.
    /// </summary>
    public static bool Any(this List<Point3d> pts, Point3d pt, double tol)
        => pts.Any(p => p.DistanceTo(pt) < tol);

    public static bool Contains(this IEnumerable<Point3d> pts, Point3d pt, double tol)
        => pts.Any(p => p.DistanceTo(pt) < tol);

    /// <summary>
    /// Returns a new list with every point moved by the vector; the input is left as it was.
    /// </summary>
    public static List<Point3d> Clone(this IEnumerable<Point3d> pts,Vector3d v3d)
        => pts.Select(p => p + v3d).ToList();

    public static List<Point3d> Clone(this IEnumerable<Point3d> pts, double x = 0, double y = 0, double z = 0) 
        => pts.Select(p => new Point3d(p.X + x, p.Y + y, p.Z + z)).ToList();

    /// <summary>
    /// pt is placed in front of the extra points, and the whole sequence goes through StringJoin.
    /// </summary>
    public static string Princ(this Point3d pt, params Point3d[] pts)
        => ((new Point3d[] { pt }).Concat(pts)).Princ();
    public static string Princ(this IEnumerable<Point3d> pts)
        => pts.StringJoin();
    /// <summary>
    /// The extents are written as their minimum corner followed by their maximum corner.
    /// </summary>
    public static string Princ(this Extents3d ext) 
        => new List<Point3d>()
        { ext.MinPoint, ext.MaxPoint, }.Princ();
    public static string Princ(this Point2d pt, params Point2d[] pts)
        => ((new Point2d[] { pt }).Concat(pts)).Princ();
    public static string Princ(this IEnumerable<Point2d> pts)
        => pts.StringJoin();
    public static string Princ(this Extents2d ext)
        => new List<Point2d>()
        { ext.MinPoint, ext.MaxPoint, }.Princ();

    /// <summary>
    /// Averages each coordinate separately. LINQ Average throws InvalidOperationException on an
    /// empty list.
    /// </summary>
    public static Point3d AveragePoint(this List<Point3d> pts)
        => new Point3d(pts.Average(p => p.X), pts.Average(p => p.Y), pts.Average(p => p.Z));

    /// <summary>
    /// The sum treats the points as a closed outline by adding the segment from last back to first.
    /// Example: (0,0), (3,0), (3,4) gives 3 + 4 + 5 = 12.
    /// </summary>
    public static double TotalLength(this List<Point3d> pts)
        => pts.Last().DistanceTo(pts.First())
        +  pts.Select((p, i) => i == 0 ? 0 : pts[i - 1].DistanceTo(p)).Sum();
    /// <summary>
    /// Works on a copy of the outer list. When list i contains list j, j is removed and j--
    /// rechecks that slot. When j contains i, i is removed, i-- plus break makes the outer loop
    /// restart at the list that moved into slot i.
    /// </summary>
    public static List<List<Point3d>> RemoveInside(this List<List<Point3d>> _ptss)
    {
        var ptss = _ptss.ToList();
        for (int i = 0; i < ptss.Count; i++)
        {
            for (int j = i + 1; j < ptss.Count; j++)
            {
                if (ptss[i].Contains(ptss[j]))
                    ptss.RemoveAt(j--);
                else if (ptss[j].Contains(ptss[i]))
                {
                    ptss.RemoveAt(i--);
                    break;
                }
            }
        }
        return ptss;
    }

    /// <summary>
    /// Every pair of points is checked against the line from thatpts' first point to its last. The
    /// method returns false as soon as a point of pts and a point of thatpts fall on the same side,
    /// and pairs that == treats as equal are skipped. An empty pts or thatpts gives true.
    /// </summary>
    public static bool Contains(this List<Point3d> pts, List<Point3d> thatpts)
    {
        for (int i = 0; i < pts.Count; i++)
        {
            for (int j = 0; j < thatpts.Count; j++)
            {
                if (pts[i] == thatpts[j])
                    continue;

                if (pts[i].IsLeft(thatpts.First(), thatpts.Last()) == thatpts[j].IsLeft(thatpts.First(), thatpts.Last()))
                    return false;
            }
        }
        return true;
    }

    /// <summary>
    /// The four points are the min corner, then max X and Y at min Z, then the max corner, then min
    /// X and Y at max Z.
    /// </summary>
    public static List<Point3d> Coordinates(this Extents3d ext)
        => new List<Point3d>()
        {
            new Point3d(ext.MinPoint.X, ext.MinPoint.Y, ext.MinPoint.Z),
            new Point3d(ext.MaxPoint.X, ext.MaxPoint.Y, ext.MinPoint.Z),
            new Point3d(ext.MaxPoint.X, ext.MaxPoint.Y, ext.MaxPoint.Z),
            new Point3d(ext.MinPoint.X, ext.MinPoint.Y, ext.MaxPoint.Z)
        };
    /// <summary>
    /// Five points, because the outline closes back on MinPoint.
    /// </summary>
    public static List<Point3d> CoordinatesFull(this Extents3d ext)
        => new List<Point3d>()
        {
            ext.MinPoint, ext.TopLeft(), ext.MaxPoint, ext.BottomRight(), ext.MinPoint
        };

    /// <summary>
    /// Uses the sign of the 2D cross product of a→b and a→check, so no angle wrap is involved.
    /// </summary>
    public static bool IsLeft(this Point3d check, Point3d a, Point3d b)
        => (b.X - a.X) * (check.Y - a.Y) - (b.Y - a.Y) * (check.X - a.X) > 0;

    /// <summary>
    /// Any coordinate left out defaults to 0.
    /// </summary>
    public static void Add(this Point3dCollection pts, double x = 0, double y = 0, double z = 0)
        => pts.Add(new Point3d(x, y, z));

    /// <summary>
    /// Counts the edges that straddle p's Y and pass right of p (p on the left of an upward edge,
    /// on the right of a downward one) and returns true for an odd count, so a point inside the
    /// outline gives true. The last edge closes back to the first point.
    /// </summary>
    public static bool IsOnLeftSide(this Point3d p, Point3dCollection pts)
    {
        // wn holds a crossing count; only its parity decides the result.
        int wn = 0;
        int n = pts.Count;

        for (int i = 0; i < n; i++)
        {
            Point3d p1 = pts[i];
            Point3d p2 = pts[i == n - 1 ? 0 : i + 1];

            // Because > is strict on both ends, a vertex lying exactly at p's Y counts as below.
            // Example: square (0,0), (2,0), (2,2), (0,2) with p (1,1): only the upward edge x = 2
            // counts, so wn is 1 and the result is true.
            if ((p1.Y > p.Y) != (p2.Y > p.Y) && p.IsLeft(p1, p2) == (p2.Y > p1.Y))
                wn++;
        }

        return (wn % 2) != 0;
    }
    /// <summary>
    /// Only points at integer parameters are sampled, so arcs are treated as chords between
    /// vertices. EndParam is truncated to find the last step.
    /// </summary>
    public static bool IsOnLeftSide(this Point3d p, Curve pl)
    {
        int wn = 0;
        int n = (int)pl.EndParam;

        for (int i = 0; i < n; i++)
        {
            Point3d p1 = pl.GetPointAtParameter(i);
            // The last step ends at the final integer parameter.
            Point3d p2 = pl.GetPointAtParameter(i + 1);

            if ((p1.Y > p.Y) != (p2.Y > p.Y) && p.IsLeft(p1, p2) == (p2.Y > p1.Y))
                wn++;
        }

        return (wn % 2) != 0;
    }

    public static Point3d ToPoint3d(this string str0)
    {
        // Strips every character except letters, digits, '.', ',', '-' and space. Spaces are then
        // turned into commas and comma runs collapsed. Example: "(1.5, 2, -3)" becomes "1.5,2,-3".
        var str = Regex.Replace(Regex.Replace(str0, @"[^a-zA-Z0-9\.,\- ]", "")
            .Replace(" ", ","),
            ",+", ",");
        int i = 0;
        string xstr = "0", ystr = "0", zstr = "0";
        // A leading separator leaves an empty first field, which is skipped. The text needs three
        // numeric fields after that, or the Split indexing throws IndexOutOfRangeException.
        if (str.Split(",")[0].Trim() == "")
            i++;
        if (tryGet(str.Split(",")[i], out var s1))
            xstr = s1;
        if (tryGet(str.Split(",")[++i], out var s2))
            ystr = s2;
        if (tryGet(str.Split(",")[++i], out var s3))
            zstr = s3;
        if (xstr == "")
            xstr = "0";
        if (ystr == "")
            ystr = "0";
        if (zstr == "")
            zstr = "0";

        // InvariantCulture makes '.' the decimal separator whatever the machine's locale.
        return new Point3d(double.Parse(xstr, CultureInfo.InvariantCulture), double.Parse(ystr, CultureInfo.InvariantCulture), double.Parse(zstr, CultureInfo.InvariantCulture));

        static bool tryGet(string input, out string output)
        {
            // Takes the leading number of a field. "-2.50abc" gives "-2.50", while "abc" or ".5"
            // do not match and leave that coordinate at 0.
            var regex = new Regex(@"^(-?[0-9]\d*\.\d*|-?0\.\d*[0-9]|-?[0-9]\d*)");
            var match = regex.Match(input);
            if (match.Success)
            {
                output = match.Value;
                return true;
            }
            output = "0";
            return false;
        }
    }

    /// <summary>
    /// DBPoints add their position; curves add the points at each integer parameter. Null and
    /// erased ids are skipped. Objects are opened with ObjectId.GetObject, so a transaction has to
    /// be active.
    /// </summary>
    public static Point3dCollection GetPointList(this ObjectIdCollection ids, bool skipduplicate = true)
    {
        var pts = new Point3dCollection();
        var newPts = new List<Point3d>();
        foreach (ObjectId id in ids)
        {
            if (id.IsNull || id.IsErased) continue;
            var o = id.GetObject(OpenMode.ForRead);
            if (o is DBPoint dBPoint)
                pts.Add(dBPoint.Position);
            if (o is Curve c)
            {
                var a = c;
                int inc = 1;
                // Once more than one point is collected, a curve whose end touches the last point
                // within FUZZ is walked from its end back to its start, so a chain of curves stays
                // in order.
                if (pts.Count > 1 && c.EndPoint.DistanceTo(pts.Last()) <= Sysvar.Double("FUZZ"))
                {
                    inc = -1;
                }
                // Both walks include the end vertices at 0 and EndParam. A non-integer EndParam
                // is truncated.
                for (int i = inc > 0 ? 0 : (int)a.EndParam; inc > 0 ? i <= a.EndParam : i >= 0; i += inc)
                {
                    var p = c.GetPointAtParameter(i);
                    // With skipduplicate, a point within FUZZ of any point already collected is
                    // not added again.
                    if (skipduplicate && pts.Contains(p, Sysvar.Double("FUZZ"))) continue;
                    pts.Add(p);
                }
            }
        }
        return pts;
    }

    /// <summary>
    /// param 0 gives p1 and 1 gives p2. Other values interpolate or extrapolate along the line, so
    /// 0.25 is a quarter of the way.
    /// </summary>
    public static Point3d MidPointTo(this Point3d p1, Point3d p2, double param = 0.5) 
        => p1 + (p2 - p1) * param;
    
    public static double Dist(this Point3dCollection pts, int i, int j)
        => pts[i].DistanceTo(pts[j]);
    /// <summary>
    /// Z is flattened to 0 on both points before measuring.
    /// </summary>
    public static double GetDist2d(this List<Point3d> pts, int i, int j)
        => new Point3d(pts[i].X, pts[i].Y, 0).DistanceTo(new Point3d(pts[j].X, pts[j].Y, 0));
    public static Vector3d GetVector(this List<Point3d> pts, int i, int j)
        => pts[i].GetVectorTo(pts[j]);
    public static double GetDistance(this List<Point3d> pts, int i, int j)
        => pts[i].DistanceTo(pts[j]);

    /// <summary>
    /// Each axis is compared on its own, inclusive of tol. (0,0,0) and (tol,tol,0) therefore count
    /// as equal even though they are tol·√2 apart.
    /// </summary>
    public static bool Equal(this Point3d pt, Point3d thatpt, double tol = 0.000001)
    {
        return pt.X <= thatpt.X + tol && pt.X >= thatpt.X - tol
            && pt.Y <= thatpt.Y + tol && pt.Y >= thatpt.Y - tol
            && pt.Z <= thatpt.Z + tol && pt.Z >= thatpt.Z - tol;
    }

    public static Point3d Near(this Point3d p, params Point3d[] pts)
        => p.Near(pts.AsEnumerable());
    /// <summary>
    /// MinBy returns the first nearest point on ties and throws InvalidOperationException when
    /// there are no points.
    /// </summary>
    public static Point3d Near(this Point3d p, IEnumerable<Point3d> pts)
    => pts.MinBy(pt => p.DistanceTo(pt));

    public static Point3d Near(this Point3d p, Point3dCollection pts) 
        => p.Near(pts.Cast<Point3d>());

    public static Point3dCollection ToCollection(this IEnumerable<Point3d> dbs)
    {
        var pts = new Point3dCollection();
        foreach (Point3d item in dbs)
            pts.Add(item);
        return pts;
    }

    /// <summary>
    /// Points within tol of p, inclusive, are left out before the nearest is chosen. If none
    /// remain, Near throws.
    /// </summary>
    public static Point3d NearBut(this Point3d p, double tol, params Point3d[] pts) 
        =>p.Near(
            pts.Where(p1 => p.DistanceTo(p1) > tol));

    public static Point3d Far(this Point3d p, params Point3d[] pts)
        => p.Far(pts.AsEnumerable());
    /// <summary>
    /// MaxBy returns the first farthest point on ties.
    /// </summary>
    public static Point3d Far(this Point3d p, IEnumerable<Point3d> pts) 
        => pts.MaxBy(pt => p.DistanceTo(pt));

    public static double Dist2d(this Point3d pt, Point3d pt2)
        => new Point3d(pt.X, pt.Y, 0).DistanceTo(new Point3d(pt2.X, pt2.Y, 0));

    public static Point2d To2d(this Point3d p) 
        => new Point2d(p.X, p.Y);
    public static Point3d NoZ(this Point3d p)
        => new Point3d(p.X, p.Y, 0);
    /// <summary>
    /// Returns a new collection with Z set to 0 and leaves the input as it was.
    /// </summary>
    public static Point3dCollection NoZ(this Point3dCollection pts)
    {
        var newpts = new Point3dCollection();
        foreach (Point3d item in pts)
            newpts.Add(new Point3d(item.X, item.Y, 0));
        return newpts;
    }

    /// <summary>
    /// The tuple swap reads both items and then writes them back through the indexer.
    /// </summary>
    public static void Swap(this Point3dCollection pts, int i, int j) 
        => (pts[i], pts[j]) = (pts[j], pts[i]);

    public static void Add(this Point3dCollection pts, Point3dCollection ptsthat)
    {
        foreach (Point3d p in ptsthat)
            pts.Add(p);
    }

    /// <summary>
    /// Copies into a new List, which lets the List-based helpers such as RemoveDuplicate and
    /// RemoveStraight work on collections.
    /// </summary>
    public static List<Point3d> ToList(this Point3dCollection pts)
    {
        var ptd = new List<Point3d>();
        foreach (Point3d p in pts)
            ptd.Add(p);
        return ptd;
    }
    public static Point3d[] ToArray(this Point3dCollection pts)
    {
        var ptd = new Point3d[pts.Count];
        for (int i = 0; i < ptd.Length; i++)
            ptd[i] = pts[i];
        return ptd;
    }

    public static Point3d ToWCS(this Point3d pt)
        => Complex.To.WCS(pt);
    public static Point3d ToUCS(this Point3d pt)
        => Complex.To.UCS(pt);

    /// <summary>
    /// Z is kept and X, Y move by cos and sin of the angle. Example: (1,1,0), angle π/2, distance 2
    /// gives (1,3,0).
    /// </summary>
    public static Point3d Polar(this Point3d basepoint, double angle, double distance) 
        => basepoint + new Vector3d(Math.Cos(angle) * distance, Math.Sin(angle) * distance, 0);
    /// <summary>
    /// Z also rises by distance when the angle lies strictly between 0 and π. Example: (0,0,0),
    /// π/2, 2 gives about (0,2,2), while -π/2 leaves Z unchanged.
    /// </summary>
    public static Point3d PolarUp(this Point3d basepoint, double angle, double distance)
        => new Point3d(basepoint.X + Math.Cos(angle) * distance,
                       basepoint.Y + Math.Sin(angle) * distance,
                       basepoint.Z + (angle > 0 && angle < Math.PI ? distance : 0));
    public static Point3d PolarDown(this Point3d basepoint, double angle, double distance)
    => new Point3d(basepoint.X + Math.Cos(angle) * distance,
                   basepoint.Y + Math.Sin(angle) * distance,
                   basepoint.Z - (angle > 0 && angle < Math.PI ? distance : 0));
    public static double GetAngleTo(this Point3d pt1, Point3d pt2)
        => Math.Atan2(pt2.Y - pt1.Y, pt2.X - pt1.X);

    public static Point3d Polar(this Point3d basepoint, Point3d pt, double distance)
        => basepoint.Polar(basepoint.GetAngleTo(pt), distance);
    public static Point3d PolarUp(this Point3d basepoint, Point3d pt, double distance)
        => basepoint.PolarUp(basepoint.GetAngleTo(pt), distance);

    /// <summary>
    /// The direction runs from Center toward the midpoint of p0 and p2, and the point is then
    /// placed with PolarUp.
    /// </summary>
    public static Point3d CenterPolar(this Point3d Center, Point3d p0, Point3d p2, double distance)
        => Center.PolarUp(
            Center.GetAngleTo(p0.MidPointTo(p2)), distance);
}
