/*
 * Extension methods that give AutoCAD point collections LINQ-style queries, accessors and
 * clean-up, and project points onto lines and curves. Most queries copy the collection to a list
 * with ToList and run LINQ on the copy. RemoveDuplicate and RemoveStraight thin a vertex list by
 * distance and angle tolerances. The Project and DistanceTo overloads either intersect with the
 * line through two points or use an entity's closest-point lookup.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
namespace lorlaVik.AutoCad;
public static class Point3dCollectionExtensions
{
    /// <summary>
    /// With no predicate this reads element 0 directly, so an empty collection does not fall back
    /// to a default value here as it does on the predicate path.
    /// </summary>
    public static Point3d FirstOrDefault(this Point3dCollection pts, Func<Point3d, bool>? predicate = null)
        => predicate == null ? pts[0] : pts.ToList().FirstOrDefault(predicate);
    public static List<Point3d> Select(this Point3dCollection pts, Func<Point3d, bool>? predicate = null)
        => pts.ToList().Where(predicate ?? (_ => true)).ToList();
    public static List<Point3d> Where(this Point3dCollection pts, Func<Point3d, bool>? predicate = null)
        => pts.ToList().Where(predicate ?? (_ => true)).ToList();
    public static int Count(this Point3dCollection pts, Func<Point3d, bool>? predicate = null)
        => predicate == null ? pts.Count : pts.ToList().Count(predicate);
    public static bool Any(this Point3dCollection pts, Func<Point3d, bool>? predicate = null)
        => predicate == null ? pts.Count > 0 : pts.ToList().Any(predicate);
    public static bool Any(this Point3dCollection pts, Point3d pt, double tol) => pts.ToList().Any(pt, tol);
    public static bool Contains(this Point3dCollection pts, Point3d pt, double tol) => pts.ToList().Any(pt, tol);
    public static Point3dCollection Reverse(this Point3dCollection pts) => Enumerable.Reverse(pts.ToArray()).ToCollection();
    /// <summary>
    /// Each point becomes "X,Y" with Z dropped, and pairs are joined by spaces; the numbers use the
    /// default ToString format of the current culture.
    /// </summary>
    public static string StringJoin(this Point3dCollection pts)
        => string.Join(" ", pts.ToList().Select(x => x.X + "," + x.Y));
    public static string StringJoin(this IEnumerable<Point3d> pts)
        => string.Join(" ", pts.Select(x => x.X + "," + x.Y));
    public static Point2dCollection To2d(this Point3dCollection pts)
    {
        Point2dCollection pt2Coll = new();
        foreach (Point3d pt in pts)
            pt2Coll.Add(pt.To2d());
        return pt2Coll;
    }

    public static Point3d Last(this Point3dCollection pts)
    {
        // Any exception from the indexer is replaced by a plain Exception with a fixed message, so
        // the original exception type is lost.
        try { return pts[pts.Count - 1]; }
        catch { throw new Exception("PointListCount = 0"); }
    }
    public static Point3d First(this Point3dCollection pts)
    {
        try { return pts[0]; }
        catch { throw new Exception("PointListCount = 0"); }
    }

    public static void Add(this Point3dCollection pts, params Point3d[] ps)
    { foreach (var p in ps) pts.Add(p); }
    public static void Add(this List<Point3d> pts, params Point3d[] ps)
    { foreach (var p in ps) pts.Add(p); }
    /// <summary>
    /// The collection is copied to an array so the params overload above adds the points in order.
    /// </summary>
    public static void Add(this List<Point3d> pts, Point3dCollection ps) => pts.Add(ps.ToArray());
    public static Point3dCollection RemoveDuplicate1(this Point3dCollection pts, double tol = 0.001)
    {
        List<Point3d> res = new();
        foreach (Point3d p in pts)
            if (!res.Any(x => x.DistanceTo(p) < tol)) res.Add(p);

        Point3dCollection resColl = res.ToCollection();
        return resColl;
    }
    /// <summary>
    /// The first point of each cluster is kept. A point is dropped if it lies strictly closer than
    /// tol to a point already kept, so with tol 1 the points (0,0), (0.5,0), (1.2,0) give (0,0),
    /// (1.2,0). The cost is quadratic in the point count.
    /// </summary>
    public static List<Point3d> RemoveDuplicate(this List<Point3d> pts, double tol = 1)
    {
        List<Point3d> res = new();
        foreach (Point3d p in pts)
            if (!res.Any(x => x.DistanceTo(p) < tol)) res.Add(p);
        return res;
    }
    public static Point3dCollection RemoveDuplicate(this Point3dCollection pts, double tol)
    {
        List<Point3d> res = new();
        foreach (Point3d p in pts)
            if (!res.Any(x => x.DistanceTo(p) < tol)) res.Add(p);

        Point3dCollection resColl = res.ToCollection();
        return resColl;
    }

    public static Point3dCollection RemoveStraight(this Point3dCollection pts, double tol = 0.001)
    {
        // Three or fewer points are returned as the same instance, untouched.
        if (pts.Count <= 3) return pts;
        Point3dCollection res = new();

        int n = pts.Count;
        bool open = pts.Last().Dist2d(pts[0]) < tol;
        // This shortens the caller's collection in place, removing every trailing point that
        // coincides in 2D with the first.
        while (pts.Last().Dist2d(pts[0]) < tol)
            pts.RemoveAt(pts.Count - 1);

        // Neighbours wrap around, so the first and last vertices are tested too. For A,B,C,D,A
        // with B on the straight run A–C, the trailing A is removed, B is dropped and A,C,D
        // remain.
        for (int i = 0; i < pts.Count; i++)
        {
            Point3d p0 = i == 0 ? pts.Last() : pts[i - 1];
            Point3d p1 = pts[i];
            Point3d p2 = i == pts.Count - 1 ? pts[0] : pts[i + 1];
            double ang = Coords.InternalAngle(p0, p1, p2);
            if (!ang.Eq(Math.PI, tol)) res.Add(p1);
        }
        // The flag was set before trimming, so a ring that came in closed is closed again with its
        // first kept vertex, giving A,C,D,A.
        if (open) res.Add(res[0]);
        return res;
    }
    public static List<Point3d> RemoveStraight(this List<Point3d> pts, double tol = 0.01) => RemoveStraight(pts.ToCollection(), tol).ToList();

    public static Point3d Project(this Point3d pt, Point3d p1, Point3d p2, bool extend)
    {
        // The temporary Line entity is never added to a database and is disposed once the point is
        // found. With extend set, the result may lie beyond p1 or p2.
        var ln = new Line(p1, p2);
        var pp = ln.GetClosestPointTo(pt, extend);
        ln.Dispose();
        return pp;
    }

    public static Point3d Project(this Point3d pt, Point3d p1, Point3d p2)
        => Coords.Intersect(p1, p2, pt, pt.Polar(p1.GetAngleTo(p2) + Maths.PI(0.5), 1e4));
    public static Vector3d GetVectorTo(this Point3d pt, Point3d p1, Point3d p2)
        => pt.GetVectorTo(Coords.Intersect(p1, p2, pt, pt.Polar(p1.GetAngleTo(p2) + Maths.PI(0.5), 1e4)));
    public static double DistanceTo(this Point3d pt, Point3d p1, Point3d p2)
        => pt.DistanceTo(pt.Project(p1, p2));
    public static Point3d GetClosestPointTo(this Point3d pt, Curve cv, bool extend = false) => cv.GetClosestPointTo(pt, extend);
    public static Point3d ProjectTo(this Point3d pt, Curve cv, bool extend = false) => cv.GetClosestPointTo(pt, extend);
    public static double DistanceTo(this Point3d pt, Curve cv, bool extend = false) => cv.GetClosestPointTo(pt, extend).DistanceTo(pt);
}
