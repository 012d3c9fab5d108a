/*
 * Extension methods for AutoCAD points and point collections. They give LINQ-style querying,
 * copying and joining over Point3dCollection, pick an upper-left or lower-right point from a pair
 * with tolerances, drop near-duplicate points and straight-run vertices, and project points onto
 * lines or curves. Most methods build and return new collections or lists. RemoveStraight also
 * removes trailing points from the collection it is given.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public static class Point3dCollectionExtensions
    {
        /// <summary>
        /// True when GetUpperLeft picks a point within 0.00001 of p1 in 2D. For example, p1 (0, 5)
        /// and p2 (0, 1) tie in X, p1 wins on Y, and the result is true.
        /// </summary>
        public static bool IsUpperLeftOf(this Point3d p1, Point3d p2)
        {
            return p1.Dist2d(p1.GetUpperLeft(p2)) < 0.00001;
        }
        /// <summary>
        /// X decides first, with a 0.00001 tolerance. Only on a tie in X does Y decide, with the
        /// looser 0.001 tolerance, the upper point winning. On a full tie, p2 is returned.
        /// </summary>
        public static Point3d GetUpperLeft(this Point3d p1, Point3d p2)
        {
            // p1 must be left by more than the X tolerance. With p1.X 1 and p2.X 2 it wins at
            // once; with p1.X 3 and p2.X 2 control falls through to the final return of p2.
            if (p1.X < p2.X - 0.00001)
            {
                return p1;
            }
            else if (p1.X.Eq(p2.X, 0.00001))
            {
                // A larger Y wins here. For example, (0, 5) beats (0, 1).
                if (p1.Y > p2.Y + 0.001)
                {
                    return p1;
                }
                else
                {
                    return p2;
                }
            }
            return p2;
        }
        public static Point3d GetLowerRight(this Point3d p1, Point3d p2)
        {
            // The upper-left winner is passed to Far along with both inputs, so the result always
            // comes from the pair.
            return p1.GetUpperLeft(p2).Far(p1, p2);
        }
        public static Point3dCollection Move(this Point3dCollection _pts, double x = 0, double y = 0, double z = 0)
        {
            // Builds a new collection, leaving the input untouched.
            Point3dCollection r = new Point3dCollection();
            for (int i = 0; i < _pts.Count; i++)
            {
                r.Add(_pts[i].Move(x, y, z));
            }
            return r;
        }

        public static Point3d FirstOrDefault(this Point3dCollection pts, Func<Point3d, bool> predicate = null)
        {
            // With no predicate this indexes pts[0] directly, so an empty collection throws. With
            // a predicate and no match it returns default(Point3d), whose coordinates are all
            // zero.
            return (predicate == null) ? pts[0] : pts.ToList().FirstOrDefault(predicate);
        }

        public static List<Point3d> Select(this Point3dCollection pts, Func<Point3d, Point3d> predicate = null)
        {
            // A null predicate falls back to identity, which returns a plain list copy.
            return pts.OfType<Point3d>().Select(predicate ?? (p => p)).ToList();
        }

        public static List<TResult> Select<TResult>(this Point3dCollection pts, Func<Point3d, TResult> selector)
        {
            return pts.OfType<Point3d>().Select(selector).ToList();
        }

        public static List<Point3d> Where(this Point3dCollection pts, Func<Point3d, bool> predicate = null)
        {
            // A null predicate keeps every point, giving a list copy.
            return pts.ToList().Where(predicate ?? (_ => true)).ToList();
        }

        public static int Count(this Point3dCollection pts, Func<Point3d, bool> predicate = null)
        {
            // Without a predicate the collection's own Count is used, with no copy to a list.
            return predicate == null ? pts.Count : pts.ToList().Count(predicate);
        }

        public static bool Any(this Point3dCollection pts, Func<Point3d, bool> predicate = null)
        {
            return predicate == null ? pts.Count > 0 : pts.ToList().Any(predicate);
        }
        public static bool Any(this Point3dCollection pts, Point3d pt, double tol)
        {
            return pts.ToList().Any(pt, tol);
        }

        public static bool Contains(this Point3dCollection pts, Point3d pt, double tol)
        {
            // Compares in 2D with a strict "<", so a tol of 0 never matches.
            return pts.OfType<Point3d>().Any(x => x.Dist2d(pt) < tol);
        }
        public static Point3dCollection Reverse(this Point3dCollection pts)
        {
            // Returns a new collection in reverse order.
            return pts.ToArray().Reverse().ToCollection();
        }
        public static string StringJoin(this Point3dCollection pts)
        {
            // Writes X,Y pairs separated by spaces and drops Z. double.ToString follows the
            // current culture, so the decimal separator depends on it.
            return string.Join(" ", pts.ToList().Select(x => x.X.ToString() + "," + x.Y.ToString()));
        }
        public static string StringJoin(this IEnumerable<Point3d> pts)
        {
            return string.Join(" ", pts.Select(x => x.X.ToString() + "," + x.Y.ToString()));
        }
        public static Point2dCollection To2d(this Point3dCollection pts)
        {
            Point2dCollection p2 = new Point2dCollection();
            foreach (Point3d item in pts)
            {
                p2.Add(item.To2d());
            }
            return p2;
        }
        /// <summary>
        /// i counts from the end, so 1 is the last point and 2 the one before. Any index out of
        /// range, including an empty collection or i &lt;= 0, is rethrown as this general
        /// Exception.
        /// </summary>
        public static Point3d Last(this Point3dCollection pts, int i = 1)
        {
            try
            {
                return pts[pts.Count - i];
            }
            catch
            {
                throw new Exception("PointListCount = 0");
            }
        }
        public static Point3d First(this Point3dCollection pts)
        {
            try
            {
                return pts[0];
            }
            catch
            {
                throw new Exception("PointListCount = 0");
            }
        }
        public static void Add(this Point3dCollection pts, params Point3d[] ps)
        {
            // A null or empty array adds nothing.
            if (ps != null && ps.Any())
                foreach (Point3d p in ps) pts.Add(p);
        }
        public static void Add(this Point3dCollection pts, IEnumerable<Point3d> ps)
        {
            // ps.Any() and the foreach each enumerate ps, so a lazy sequence is enumerated twice.
            if (ps != null && ps.Any()) foreach (Point3d p in ps) pts.Add(p);
        }
        public static void Add(this List<Point3d> pts, params Point3d[] ps)
        {
            foreach (Point3d p in ps) pts.Add(p);
        }
        /// <summary>
        /// Converts the collection to an array so the params overload does the adding.
        /// </summary>
        public static void Add(this List<Point3d> pts, Point3dCollection ps) => pts.Add(ps.ToArray());
        /// <summary>
        /// Keeps the first point of each cluster. Each point is checked in 3D only against points
        /// already kept. With tol 0.001, (0,0,0), (0.0005,0,0) and (1,0,0) give (0,0,0) and
        /// (1,0,0). The cost grows with the square of the count.
        /// </summary>
        public static Point3dCollection RemoveDuplicate1(this Point3dCollection pts, double tol = 0.001)
        {
            List<Point3d> pNew = new List<Point3d>();
            foreach (Point3d p in pts)
            {
                if (!pNew.Any(x => x.DistanceTo(p) < tol)) pNew.Add(p);
            }
            return pNew.ToCollection();
        }
        /// <summary>
        /// Same algorithm as RemoveDuplicate1, but the default tolerance here is 1.
        /// </summary>
        public static List<Point3d> RemoveDuplicate(this List<Point3d> pts, double tol = 1)
        {
            List<Point3d> pNew = new List<Point3d>();
            foreach (Point3d p in pts)
            {
                if (!pNew.Any(x => x.DistanceTo(p) < tol)) pNew.Add(p);
            }
            return pNew;
        }
        public static Point3dCollection RemoveDuplicate(this Point3dCollection pts, double tol)
        {
            List<Point3d> pNew = new List<Point3d>();
            foreach (Point3d p in pts)
            {
                if (!pNew.Any(x => x.DistanceTo(p) < tol)) pNew.Add(p);
            }
            return pNew.ToCollection();
        }
        public static Point3dCollection RemoveStraight(this Point3dCollection pts, double tol = 0.001)
        {
            // Two or fewer points return the same instance unchanged.
            if (pts.Count <= 2) return pts;
            Point3dCollection _pts = new Point3dCollection();
            // A trailing point within tol of the first marks the outline as closed. The loop below
            // removes such points from pts itself, so the caller's collection changes.
            bool CloseLine = pts.Last(1).Dist2d(pts[0]) < tol;
            while (pts.Last(1).Dist2d(pts[0]) < tol) pts.RemoveAt(pts.Count - 1);
            // Neighbours wrap around, so the first vertex is compared with the last and the last
            // with the first.
            for (int i = 0; i < pts.Count; i++)
            {
                Point3d pA = i == 0 ? pts.Last(1) : pts[i - 1];
                Point3d pC = pts[i];
                Point3d pB = i == pts.Count - 1 ? pts[0] : pts[i + 1];
                double angle = Coords.InternalAngle(pA, pC, pB);
                // A vertex is dropped when Coords.InternalAngle for it is within tol of Math.PI.
                if (!angle.Eq(Math.PI, tol)) _pts.Add(pC);
            }
            // Restores the closing point by repeating the first kept vertex.
            if (CloseLine) _pts.Add(_pts[0]);
            return _pts;
        }
        public static List<Point3d> RemoveStraight(this List<Point3d> pts, double tol = 0.01)
        {
            // Its default tolerance is 0.01, unlike the collection overload's 0.001.
            return pts.ToCollection().RemoveStraight(tol).ToList();
        }
        public static Point3d Project(this Point3d pt, Point3d p1, Point3d p2, bool extend)
        {
            // The temporary Line is disposed by the using block. extend false limits the result to
            // the segment p1–p2.
            using (Line line = new Line(p1, p2))
            {
                Point3d p = line.GetClosestPointTo(pt, extend);
                return p;
            }
        }
        public static Point3d Project(this Point3d pt, Point3d p1, Point3d p2)
        {
            // Builds a second point 10000 units from pt, at the angle of p1→p2 plus Maths.PI(1d /
            // 2). The foot point is that line crossed with the line through p1 and p2.
            Point3d p = pt.Polar(p1.GetAngleTo(p2) + Maths.PI(1d / 2), 10000);
            return Coords.Intersect(p1, p2, pt, p);
        }
        public static Point3d Project2d(this Point3d pt, Point3d p1, Point3d p2)
        {
            // Same construction as Project, with Z dropped from every input first.
            Point3d p = pt.NoZ().Polar(p1.NoZ().GetAngleTo(p2.NoZ()) + Maths.PI(1d / 2), 10000);
            return Coords.Intersect(p1.NoZ(), p2.NoZ(), pt.NoZ(), p);
        }
        public static Vector3d GetVectorTo(this Point3d pt, Point3d p1, Point3d p2)
        {
            Point3d p = pt.Polar(p1.GetAngleTo(p2) + Maths.PI(1d / 2), 10000);
            // Vector from pt to the same foot point that Project finds.
            return pt.GetVectorTo(Coords.Intersect(p1, p2, pt, p));
        }
        public static double DistanceTo(this Point3d pt, Point3d p1, Point3d p2)
        {
            // Uses the unbounded projection, so the foot point may lie outside p1–p2.
            Point3d p = pt.Project(p1, p2);
            return pt.DistanceTo(p);
        }
        public static double MinDist(this Point3d pt, Point3d p1, Point3d p2, bool extend)
        {
            // With extend true, this is the distance to the foot point. Otherwise the foot point
            // is used only if Inside accepts it within 1e-06; if not, the point chosen by Near
            // from the endpoints is used.
            return extend ? pt.DistanceTo(pt.Project(p1, p2)) : pt.Project(p1, p2).Inside(p1, p2, 1e-06) ? pt.DistanceTo(pt.Project(p1, p2)) : pt.DistanceTo(pt.Near(p1, p2));
        }
        /// <summary>
        /// A null curve returns pt itself.
        /// </summary>
        public static Point3d GetClosestPointTo(this Point3d pt, Curve cv, bool extend = false) => cv == null ? pt : cv.GetClosestPointTo(pt, extend);
        public static Point3d ProjectTo(this Point3d pt, Curve cv, bool extend = false)
        {
            // Unlike GetClosestPointTo above, this has no null check on cv.
            return cv.GetClosestPointTo(pt, extend);
        }
        public static double DistanceTo(this Point3d pt, Curve cv, bool extend = false)
        {
            return cv.GetClosestPointTo(pt, extend).DistanceTo(pt);
        }

    }

}
