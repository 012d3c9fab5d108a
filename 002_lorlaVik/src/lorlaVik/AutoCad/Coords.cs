/*
 * Static helpers for AutoCAD geometry. They pick extreme points from lines, curves and point sets,
 * intersect lines and circles, test point-in-polygon and winding order, convert between UCS and
 * WCS, and build polar offsets and midpoints. Get and Set work as a pair. Get reads an entity's
 * defining points by type: vertices, endpoints, an insertion point, or a closed bounding-box
 * outline. Set writes a point list back, resizing vertex lists or moving the entity so that its
 * first Get point lands on the given point. Several helpers read the active document's editor for
 * the current UCS, so they need an open document.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Acap = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace lorlaVik.AutoCad
{
    public static class Coords
    {
        #region property
        /// <summary>
        /// These are public mutable static fields, not readonly, so an assignment anywhere changes
        /// the value every later reader sees.
        /// </summary>
        public static Point3d Absolute = new Point3d(Double.MinValue, Double.MinValue, 0);
        public static Point3d AbsoluteX = new Point3d(Double.MinValue, 0, 0);
        public static Point3d AbsoluteY = new Point3d(0, Double.MinValue, 0);
        #endregion

        #region extension methods
        /// <summary>
        /// The point counts as inside only when the X test and the Y test both pass; Z is ignored.
        /// </summary>
        public static bool Inside(this Point3d p,Point3d p1, Point3d p2)
            => Maths.Inside(p.X, p1.X, p2.X) && Maths.Inside(p.Y, p1.Y, p2.Y);
        #endregion

        #region 距離
        public static Point3d Left(this Line ln)
        {
            // When both X values are equal, as for a vertical line, the comparison fails and
            // EndPoint is returned.
            return ln.StartPoint.X < ln.EndPoint.X ? ln.StartPoint : ln.EndPoint;
        }
        public static Point3d Right(this Line ln)
        {
            // On equal X this also returns EndPoint, so Left and Right give the same point for a
            // vertical line.
            return ln.StartPoint.X > ln.EndPoint.X ? ln.StartPoint : ln.EndPoint;
        }
        public static Point3d Bottom(this Line ln)
        {
            return Bottom(ln.StartPoint, ln.EndPoint);
        }

        public static Point3d Top(this Line ln)
        {
            return Top(ln.StartPoint, ln.EndPoint);
        }

        public static Point3d Top(params Point3d[] pts)
        {
            var lst = new List<Point3d>(pts);
            // OrderBy is stable, so among points with equal Y the last one in input order wins; an
            // empty argument list makes Last throw.
            return lst.OrderBy(x => x.Y).Last();
        }
        public static Point3d Bottom(params Point3d[] pts)
        {
            var lst = new List<Point3d>(pts);
            // Ties on Y go to the first point in input order; an empty argument list makes First
            // throw.
            return lst.OrderBy(x => x.Y).First();
        }
        public static Point3d Round(this Point3d pt, int dec)
        {
            return new Point3d(Math.Round(pt.X, dec), Math.Round(pt.Y, dec), Math.Round(pt.Z, dec));
        }
        public static Point3d MatchX(this Point3d pt, double x, double z = 0)
        {
            return new Point3d(x, pt.Y, z);
        }
        public static Point3d MatchY(this Point3d pt, double y, double z = 0)
        {
            return new Point3d(pt.X, y, z);
        }
        public static Point3d Round1(this Point3d pt, int decimals = -100)
        {
            // The value -100 is a sentinel for "not given". In that case the precision comes from
            // the LUPREC system variable, read through Sysvar.
            if (decimals == -100)
                decimals = Sysvar.Int("LUPREC");
            return new Point3d(Math.Round(pt.X, decimals), Math.Round(pt.Y, decimals), Math.Round(pt.Z, decimals));
        }
        #endregion

        #region 線段的左右上下
        public static Point3d MinX(this Curve cv)
        {
            // FirstOrDefault returns the default Point3d, the origin, when the curve yields no
            // coordinates, so an empty curve cannot be told apart from one whose lowest-X point is
            // at (0,0,0).
            return cv.Coordinates().ToList().OrderBy(x => x.X).FirstOrDefault();
        }
        public static Point3d MinXLeft(this Curve cv)
        {
            // This finds the lowest-X coordinate, then returns whichever of the start and end
            // points lies farther from it. For example, if the minimum is (0,0), the start is
            // (1,0) and the end is (5,0), the end point is returned.
            return cv.MinX().Far(cv.StartPoint, cv.EndPoint);
        }

        public static Point3d MinX(params Point3d[] pts)
        {
            // With no arguments the result is the origin, not an exception, unlike Top and Bottom.
            return pts.OrderBy(x => x.X).FirstOrDefault();
        }

        public static Point3d MinX(this Point3dCollection pts)
        {
            return pts.ToList().OrderBy(x => x.X).FirstOrDefault();
        }
        public static Point3d MinX(this IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => x.X).FirstOrDefault();
        }
        public static Point3d MaxX(this Curve cv)
        {
            // Sorting on -X puts the largest X first. Among equal X values, the stability of
            // OrderBy keeps the earliest point.
            return cv.Coordinates().ToList().OrderBy(x => -x.X).FirstOrDefault();
        }
        public static Point3d MaxXLeft(this Curve cv)
        {
            // This takes the highest-X coordinate and returns the start or end point farther from
            // it, using the same Far rule as MinXLeft.
            return cv.MaxX().Far(cv.StartPoint, cv.EndPoint);
        }

        public static Point3d MaxX(params Point3d[] pts)
        {
            return pts.OrderBy(x => -x.X).FirstOrDefault();
        }
        public static Point3d MaxX(this Point3dCollection pts)
        {
            return pts.ToList().OrderBy(x => -x.X).FirstOrDefault();
        }
        public static Point3d MaxX(this IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => -x.X).FirstOrDefault();
        }
        /// <summary>
        /// This is the same ordering as MinY; the lowest Y comes first and an empty input gives the
        /// origin.
        /// </summary>
        public static Point3d LowerPoint(params Point3d[] pts)
        {
            return pts.OrderBy(x => x.Y).FirstOrDefault();
        }
        public static Point3d LowerPoint(this IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => x.Y).FirstOrDefault();
        }

        /// <summary>
        /// This orders by -Y, so the highest point comes first and ties keep input order.
        /// </summary>
        public static Point3d HigherPoint(params Point3d[] pts)
        {
            return pts.OrderBy(x => -x.Y).FirstOrDefault();
        }

        public static Point3d HigherPoint(this IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => -x.Y).FirstOrDefault();
        }
        public static Point3d MinY(this Curve cv)
        {
            return cv.Coordinates().ToList().OrderBy(x => x.Y).FirstOrDefault();
        }
        public static Point3d MinYLeft(this Curve cv)
        {
            // This returns the start or end point that lies farther from the curve's lowest-Y
            // coordinate.
            return cv.MinY().Far(cv.StartPoint, cv.EndPoint);
        }
        public static Point3d MinY(params Point3d[] pts)
        {
            return pts.OrderBy(x => x.Y).FirstOrDefault();
        }
        public static Point3d MinY(this Point3dCollection pts)
        {
            return pts.ToList().OrderBy(x => x.Y).FirstOrDefault();
        }
        public static Point3d MinY(this IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => x.Y).FirstOrDefault();
        }
        public static Point3d MaxY(this Point3dCollection pts)
        {
            return pts.ToList().OrderBy(x => -x.Y).FirstOrDefault();
        }
        public static Point3d MaxY(params Point3d[] pts)
        {
            return pts.OrderBy(x => -x.Y).FirstOrDefault();
        }
        public static Point3d MaxY(this Curve cv)
        {
            return cv.Coordinates().ToList().OrderBy(x => -x.Y).FirstOrDefault();
        }
        public static Point3d MaxYLeft(this Curve cv)
        {
            // This returns the start or end point that lies farther from the curve's highest-Y
            // coordinate.
            return cv.MaxY().Far(cv.StartPoint, cv.EndPoint);
        }
        public static Point3d MaxY(this IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => -x.Y).FirstOrDefault();
        }
        #endregion

        #region 延伸
        /// <summary>
        /// The circle is built as an elliptical arc with equal major and minor radii on the X and Y
        /// axes through pt. Line3d is unbounded, so the hits can lie beyond the segment p1–p2. The
        /// array from IntersectWith is returned as is, with no check for a miss.
        /// </summary>
        public static Point3d[] Intersect(Point3d pt, double r, Point3d p1, Point3d p2)
        {
            Line3d ln = new Line3d(p1, p2);
            EllipticalArc3d ell = new EllipticalArc3d(pt, Vector3d.XAxis, Vector3d.YAxis, r, r);
            return ell.IntersectWith(ln);
        }
        /// <summary>
        /// Both Line3d objects are infinite lines, not segments. When they do not meet, for example
        /// when they are parallel, IntersectWith gives null and an ArgumentException is thrown;
        /// otherwise the first intersection is returned.
        /// </summary>
        public static Point3d Intersect(this Point3d p1, Point3d p2, Point3d p3, Point3d p4)
        {
            var ln1 = new Line3d(p1, p2);
            var ln2 = new Line3d(p3, p4);
            var pts = ln1.IntersectWith(ln2);
            if (pts == null)
                throw new System.ArgumentException("Cannot find intersect", "Intersect");
            return pts[0];
        }
        /// <summary>
        /// This builds a vertical line at the given x from two points 1000 units apart in Y, then
        /// intersects it with the infinite line through p1 and p2. For example, p1=(0,0),
        /// p2=(10,10) and x=4 give (4,4).
        /// </summary>
        public static Point3d IntersectX(Point3d p1, Point3d p2, double x)
        {
            var p3 = new Point3d(x, p1.Y, 0);
            var p4 = new Point3d(x, p1.Y + 1000, 0);
            return p1.Intersect(p2, p3, p4);
        }

        public static Point3d IntersectY(Point3d p1, Point3d p2, double y)
        {
            var p3 = new Point3d(p1.Y, y, 0);
            var p4 = new Point3d(p1.Y + 1000, y, 0);
            return p1.Intersect(p2, p3, p4);
        }
        #endregion

        #region Rect
        /// <summary>
        /// This returns the angle of the current UCS X axis, measured on a default Plane (the WCS
        /// XY plane through the origin), so it is 0 when the UCS is not rotated about Z.
        /// </summary>
        public static double Rot0()
        {
            var docEd = Acap.DocumentManager.MdiActiveDocument.Editor;
            return docEd.CurrentUserCoordinateSystem.CoordinateSystem3d.Xaxis.AngleOnPlane(new Plane());
        }

        /// <summary>
        /// The five points trace a closed rectangle, starting and ending at min: (minX,minY),
        /// (minX,maxY), (maxX,maxY), (maxX,minY), (minX,minY). That is clockwise in XY, and Get
        /// uses the same order for its bounding-box outline.
        /// </summary>
        public static Point2dCollection FromRectang(Point3d min,Point3d max)
        {
            Point2dCollection pts = new Point2dCollection();
            pts.Add(min.To2d());
            pts.Add(new Point2d(min.X,max.Y));
            pts.Add(max.To2d());
            pts.Add(new Point2d(max.X, min.Y));
            pts.Add(min.To2d());

            return pts;
        }
        #endregion

        #region Extensions
        public static Point3d Near(this Point3d givenpt, Point3d p1, Point3d p2)
        {
            // On equal distances p1 is kept, so the tie goes to the first candidate.
            Point3d pt = p1;
            if (p2.DistanceTo(givenpt) < p1.DistanceTo(givenpt))
                pt = p2;
            return pt;
        }

        public static Point3d Far(this Point3d givenpt, Point3d p1, Point3d p2)
        {
            // On equal distances p1 is returned. The *Left curve helpers rely on this to pick
            // between the start and end points.
            Point3d pt = p1;
            if (p2.DistanceTo(givenpt) > p1.DistanceTo(givenpt))
                pt = p2;
            return pt;
        }

        public static Point3d ViewCtrWCS()
        {
            // VIEWCTR is read through Sysvar and then passed through ToWCS, which applies the
            // current UCS matrix.
            Point3d pt = Sysvar.Point3d("VIEWCTR");
            return ToWCS(pt);
        }

        /// <summary>
        /// 由指定點追蹤邊界，傳回最後一個邊界物件
        /// </summary>
        public static DBObject TraceBoundary(this Point3d WCS_pt, Editor ed)
        {
            DBObjectCollection pl;
            // NOMUTT is set to 1 only around the trace call. Afterwards it is set back to 0, not
            // to whatever value it had before.
            Sysvar.Set("NOMUTT", 1);
            pl = ed.TraceBoundary(WCS_pt.TransformBy(ed.CurrentUserCoordinateSystem.Inverse()), false);
            Sysvar.Set("NOMUTT", 0);
            // TraceBoundary can return several objects; only the last one is returned, and null
            // when nothing was traced.
            if (pl.Count > 0)
                return pl[pl.Count - 1];
            else
                return null;
        }
        public static bool IsClockwise(this Point3dCollection pts)
        {
            return pts.ToList().IsClockwise();
        }
        public static bool IsClockwise(this List<Point3d> pts)
        {
            // Lists with fewer than two points have no winding, and true is returned for them.
            if (pts.Count < 2)
                return true;
                    // This is a trapezoid (shoelace) sum with every Y shifted by pts[0].Y, which
                    // leaves the total of a closed loop unchanged. A positive sum means clockwise.
                    // For example, (0,0),(0,10),(10,10),(10,0) sums to 200 and gives true, while
                    // the reverse order sums to -200 and gives false.
                    double s = 0;
                    for (int i = 0; i < pts.Count - 1; i++)
                        s += (pts[i + 1].X - pts[i].X) * (pts[i + 1].Y + pts[i].Y - 2 * pts[0].Y);
                    // This closing term adds the edge from the last point back to the first. A
                    // repeated closing point, as Get adds for closed polylines, makes a
                    // zero-length edge that adds nothing.
                    s += (pts[0].X - pts[pts.Count - 1].X) * (pts[0].Y + pts[pts.Count - 1].Y - 2 * pts[0].Y);
                    return s > 0;
        }

        /// <summary>
        /// This is a ray-casting test. Each edge that straddles the horizontal line through the
        /// test point, and crosses it to the left of the point, flips the result. An odd count of
        /// crossings means inside.
        /// </summary>
        public static bool Inside(this Point3d testPoint, Point3dCollection polygon)
        {
            bool result = false;
            int j = polygon.Count - 1;
            for (int i = 0; i < polygon.Count; i++)
            {
                // One end must be strictly below testPoint.Y and the other at or above it. This
                // half-open rule counts a vertex lying exactly on the ray only once, and it
                // guarantees the two Y values differ, so the division below cannot be by zero.
                if ((polygon[i].Y < testPoint.Y && polygon[j].Y >= testPoint.Y)
                    || (polygon[j].Y < testPoint.Y && polygon[i].Y >= testPoint.Y))
                {
                    // This finds the X where the edge meets the ray. For the square
                    // (0,0),(10,0),(10,10),(0,10) and the point (5,5), the left edge meets the ray
                    // at X=0, which is less than 5, and the right edge at X=10, which is not. That
                    // makes one flip, so the point is inside.
                    if (polygon[i].X + (testPoint.Y - polygon[i].Y) / (polygon[j].Y - polygon[i].Y) * (polygon[j].X - polygon[i].X) < testPoint.X)
                    {
                        result = !result;
                    }
                }
                // j trails i by one, starting at the last vertex, so the first edge checked is the
                // closing edge from the last point to the first.
                j = i;
            }
            return result;
        }
        public static bool Inside(this Point3d testPoint, List<Point3d> polygon)
        {
            // The list is copied to an array and tested with the params overload, which uses the
            // same crossing rule.
            return testPoint.Inside(polygon.ToArray());
        }
        /// <summary>
        /// This is the same crossing test as the Point3dCollection overload. With an empty array
        /// the loop does not run, so the result is false.
        /// </summary>
        public static bool Inside(this Point3d testPoint, params Point3d[] polygon)
        {
            bool result = false;
            int j = polygon.Length - 1;
            for (int i = 0; i < polygon.Length; i++)
            {
                if ((polygon[i].Y < testPoint.Y && polygon[j].Y >= testPoint.Y)
                    || (polygon[j].Y < testPoint.Y && polygon[i].Y >= testPoint.Y))
                {
                    if (polygon[i].X + (testPoint.Y - polygon[i].Y) / (polygon[j].Y - polygon[i].Y) * (polygon[j].X - polygon[i].X) < testPoint.X)
                    {
                        result = !result;
                    }
                }
                j = i;
            }
            return result;
        }

        /// <summary>
        /// 判斷 point2d 是否在多邊型裡面
        /// </summary>
        /// <param name="testPoint">待判斷的點</param>
        /// <param name="polygon">組成多邊型的點</param>
        public static bool InsideP(Point3d testPoint, Point3dCollection polygon)
        {
            // This repeats the crossing test of Inside, called as a plain static method instead of
            // an extension.
            bool result = false;
            int j = polygon.Count - 1;
            for (int i = 0; i < polygon.Count; i++)
            {
                if ((polygon[i].Y < testPoint.Y && polygon[j].Y >= testPoint.Y)
                    || (polygon[j].Y < testPoint.Y && polygon[i].Y >= testPoint.Y))
                {
                    if (polygon[i].X + (testPoint.Y - polygon[i].Y) / (polygon[j].Y - polygon[i].Y) * (polygon[j].X - polygon[i].X) < testPoint.X)
                    {
                        result = !result;
                    }
                }
                j = i;
            }

            return result;
        }
        #endregion

        #region 座標轉換
        /// <summary>
        /// 世界座標轉使用者座標
        /// </summary>
        public static Point3d ToUCS(Point3d p)
        {
            // The current UCS matrix maps UCS to WCS, so its inverse takes a WCS point into the
            // UCS.
            return p.TransformBy(Acap.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem.Inverse());
        }
        /// <summary>
        /// 使用者座標轉世界座標
        /// </summary>
        public static Point3d ToWCS(Point3d p)
        {
            Matrix3d oc2wc = Acap.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem;
            return p.TransformBy(oc2wc);
        }

        /// <summary>
        /// The collection is changed in place, one element at a time. Null or empty input is left
        /// untouched.
        /// </summary>
        public static void ToUCS(ref Point3dCollection pts)
        {
            if (pts != null && pts.Count > 0)
            {
                for (int i = 0; i < pts.Count; i++)
                    pts[i] = ToUCS(pts[i]);
            }
        }
        /// <summary>
        /// Each element is replaced with its WCS form, in place. Null or empty input is left
        /// untouched.
        /// </summary>
        public static void ToWCS(ref Point3dCollection pts)
        {
            if (pts != null && pts.Count > 0)
            {
                for (int i = 0; i < pts.Count; i++)
                    pts[i] = ToWCS(pts[i]);
            }
        }

        public static Point3dCollection Reverse(Point3dCollection pts)
        {
            // For null input, or fewer than two points, the same instance is returned rather than
            // a copy, so changing the result also changes the input.
            if (pts == null || pts.Count < 2)
                return pts;
            Point3dCollection pts2 = new Point3dCollection();
            for (int k = pts.Count - 1; k >= 0; k--)
                pts2.Add(pts[k]);
            return pts2;
        }
        public static void Reverse(ref Point3dCollection pts)
        {
            // The ref parameter is pointed at the new reversed collection; other references to the
            // old collection still see the original order.
            pts = Reverse(pts);
        }
        #endregion

        #region internalangle
        /// <summary>
        /// The two direction angles from the centre are compared, and any gap over π is folded
        /// back, so the result lies in [0, π]. For example, 350° and 10° differ by 340°, which
        /// folds to 20° (returned in radians).
        /// </summary>
        public static double InternalAngle(Point3d pt1, Point3d pcenter, Point3d pt2)
        {
            double a1 = Angle2d(pcenter, pt1);
            double a2 = Angle2d(pcenter, pt2);
            double ia = Math.Abs(a1 - a2);
            if (ia > Math.PI)
                ia = 2 * Math.PI - ia;
            return ia;
        }
        #endregion

        #region MidPoint
        public static Point3d MidPoint(this Point3d p1, Point3d p2)
        {
            // Only X and Y are averaged; the result always has Z = 0, whatever the inputs' Z.
            return new Point3d((p1.X + p2.X) * 0.5, (p1.Y + p2.Y) * 0.5, 0);
        }
        public static Point3d MidPoint(Curve ln)
        {
            return MidPoint(ln.StartPoint, ln.EndPoint);
        }
        public static Point3d MidPoint(this Extents3d ext)
        {
            // This returns the XY centre of the extents box, with Z set to 0.
            return new Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X), 0.5 * (ext.MaxPoint.Y + ext.MinPoint.Y), 0);
        }
        public static Point3d CenterPoint(ObjectId id)
        {
            Point3d pt = Point3d.Origin;
            // A transaction is opened on the working database just to read the object, then
            // committed; the caller needs no transaction of its own.
            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                var obj = tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead);
                pt = CenterPoint(obj);
                tr.Commit();
            }

            return pt;
        }
        public static Point3d CenterPoint(DBObject d)
        {
            Entity ent = d as Entity;
            // This uses the entity's Bounds box. The cast to Entity and Bounds.Value are used
            // without checks, so a non-entity or an object without bounds throws here.
            return MidPoint(ent.Bounds.Value);
        }
        #endregion

        #region Polar
        public static Point3d Polar(Point3d basepoint, double angle, double distance)
        {
            // The offset is applied only in the XY plane, with the angle in radians from the X
            // axis; Z is copied from the base point.
            return new Point3d(
                basepoint.X + distance * Math.Cos(angle),
                basepoint.Y + distance * Math.Sin(angle),
                basepoint.Z);
        }
        public static Point3d Polar(Point3d basepoint, Point3d pt1, Point3d pt2, double distance)
        {
            // This moves basepoint by distance along the XY direction from pt1 to pt2. For
            // example, base (0,0), pt1 (0,0), pt2 (0,5) and distance 2 give (0,2).
            return Polar(basepoint, Angle2d(pt1, pt2), distance);
        }
        public static Point3d Polar(Point3d pt1, Point3d pt2, double distance)
        {
            return Polar(pt1, pt1, pt2, distance);
        }
        public static Vector3d VectorPolar(double angle, double distance)
        {
            // This builds the XY vector of the given length at the given angle; Z is always 0.
            return new Vector3d(distance * Math.Cos(angle), distance * Math.Sin(angle), 0);
        }
        public static Vector3d VectorPolar(Point3d pt1, Point3d pt2, double distance)
        {
            return VectorPolar(Angle2d(pt1, pt2), distance);
        }
        #endregion
        #region 距離在xy平面
        public static double Angle2d(Point3d pt1, Point3d pt2)
        {
            // Z is dropped before the angle is taken, so this is the angle of the XY projection of
            // pt1→pt2, measured from the X axis.
            Vector2d vector2D = new Vector2d(pt2.X - pt1.X, pt2.Y - pt1.Y);
            return vector2D.Angle;
        }
        public static double Dist2d(Point3d pt1, Point3d pt2)
        {
            // This is the distance in plan only; a difference in Z does not count.
            Vector2d vector2D = new Vector2d(pt2.X - pt1.X, pt2.Y - pt1.Y);
            return vector2D.Length;
        }
        #endregion

        public static Point3d To2d(Point3d pt)
        {
            return new Point3d(pt.X, pt.Y, 0);
        }

        public static Point2dCollection To2dCollection(this Point3dCollection pts)
        {
            // Each point keeps only its X and Y, with order and duplicates unchanged.
            Point2dCollection pts2 = new Point2dCollection();
            foreach (Point3d pt in pts)
                pts2.Add(new Point2d(pt.X, pt.Y));
            return pts2;
        }

        #region Get Points

        /// <summary>
        /// 取得物件的points
        /// </summary>
        public static Point3dCollection Get(ObjectId id)
        {
            Point3dCollection pts = new Point3dCollection();
            // The object is opened for read in a transaction on the working database, and an empty
            // collection is returned when GetObject yields null.
            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                DBObject obj =
            tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, false);
                if (obj != null)
                    pts = Get(obj);
                tr.Commit();
            }
            return pts;
        }
        /// <summary>
        /// 取出物件的四至座標
        /// </summary>
        public static Point3dCollection Get(this DBObject obj)
        {
            // The UCS matrix is read before any type test, so even a null object needs an active
            // document here; only the bounding-box fallback at the end uses it.
            var docEd = Acap.DocumentManager.MdiActiveDocument.Editor;
            var oc2wc = docEd.CurrentUserCoordinateSystem;
            Point3dCollection pts = new Point3dCollection();

            if (obj == null) return pts;

            // The type tests run in a fixed order and the first match returns. Curve types missing
            // from the list, such as Ellipse, fall through to the bounding-box outline.
            if (obj is Polyline)
            {
                Polyline Poly = obj as Polyline;
                for (int i = 0, Count = Poly.NumberOfVertices; i < Count; i++)
                {
                    // GetPoint3dAt returns each vertex in WCS; bulges are not read, so arc
                    // segments show up only as their end vertices.
                    var v2 = Poly.GetPoint3dAt(i);
                    pts.Add(v2);
                }
                if (Poly.Closed)
                    pts.Add(pts[0]);
                return pts;
            }

            if (obj is Polyline2d)
            {
                Polyline2d Poly2D = obj as Polyline2d;
                if (obj.ObjectId != ObjectId.Null)
                {
                    using (Transaction tr = obj.ObjectId.Database.TransactionManager.StartTransaction())
                    {
                        // Iterating a Polyline2d yields the ObjectIds of its vertices. Each is
                        // opened in the transaction, and any id that is not a Vertex2d is skipped.
                        foreach (ObjectId id in Poly2D)
                        {
                            Vertex2d v = tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, false) as Vertex2d;
                            if (v != null)
                                pts.Add(v.Position);
                        }
                        if (Poly2D.Closed)
                            pts.Add(pts[0]);
                        tr.Commit();
                    }
                }
                else
                {
                    // An object with no ObjectId has no database vertices to enumerate. A clone is
                    // passed to SS.ToDatabase, its data is copied into a temporary lightweight
                    // Polyline, the points come from the Polyline branch above, and the returned
                    // id is then deleted.
                    ObjectId id = ObjectId.Null;
                    Polyline temppoly = new Polyline();
                    Poly2D = Poly2D.Clone() as Polyline2d;
                    id = SS.ToDatabase(Poly2D);
                    temppoly.ConvertFrom(Poly2D, false);
                    pts = Get(temppoly);
                    id.Delete();
                }
                return pts;
            }

            if (obj is Polyline3d)
            {
                Polyline3d Poly3D = obj as Polyline3d;
                if (obj.ObjectId != ObjectId.Null)
                {
                    using (var tr = obj.ObjectId.Database.TransactionManager.StartTransaction())
                    {
                        foreach (ObjectId id in Poly3D)
                        {
                            var v = tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, false) as PolylineVertex3d;
                            if (v == null)
                                continue;
                            pts.Add(v.Position);
                        }
                        if (Poly3D.Closed)
                            pts.Add(pts[0]);
                        tr.Commit();
                    }
                }
                else
                {
                    // Without an ObjectId the 3D polyline takes the same route as the 2D case: a
                    // clone is given to SS.ToDatabase and converted into a temporary Polyline,
                    // then the returned id is deleted.
                    ObjectId id = ObjectId.Null;
                    Polyline temppoly = new Polyline();
                    Poly3D = Poly3D.Clone() as Polyline3d;
                    id = SS.ToDatabase(Poly3D);
                    temppoly.ConvertFrom(Poly3D, false);
                    pts = Get(temppoly);
                    id.Delete();
                }
                return pts;

            }
            if (obj is Arc)
            {
                Arc arc = obj as Arc;
                // Only the two endpoints of an arc are returned, not its centre or any point along
                // it.
                pts.Add(arc.StartPoint);
                pts.Add(arc.EndPoint);
                return pts;
            }

            if (obj is Line)
            {
                Line line = obj as Line;
                pts.Add(line.StartPoint);
                pts.Add(line.EndPoint);
                return pts;
            }

            if (obj is Circle)
            {
                Circle c = obj as Circle;
                // A circle is represented only by its centre point.
                pts.Add(c.Center);
                return pts;
            }
            if (obj is BlockReference)
            {
                BlockReference blk = obj as BlockReference;
                pts.Add(blk.Position);
                return pts;
            }
            if (obj is DBPoint)
            {
                DBPoint p = obj as DBPoint;
                pts.Add(p.Position);
                return pts;
            }
            if (obj is DBText)
            {
                DBText txt = obj as DBText;
                // For any justification other than baseline-left, the alignment point is returned
                // instead of the insertion position.
                if (txt.VerticalMode != TextVerticalMode.TextBase || txt.HorizontalMode != TextHorizontalMode.TextLeft)
                    pts.Add(txt.AlignmentPoint);
                else
                    pts.Add(txt.Position);
                return pts;
            }
            if (obj is MText)
            {
                MText txt = obj as MText;
                pts.Add(txt.Location);
                return pts;
            }

            if (obj is Spline)
            {
                Spline sp = obj as Spline;
                // For a spline the fit points are returned. A spline defined only by control
                // points has no fit points, so the collection stays empty.
                for (int i = 0; i < sp.NumFitPoints; i++)
                    pts.Add(sp.GetFitPointAt(i));
                return pts;
            }
            if (obj is Region)
            {
                Region reg = obj as Region;
                DBObjectCollection ens = new DBObjectCollection();
                // The region is exploded into temporary curves, each curve is passed back through
                // Get, and a point is added only if the collection does not already hold it. That
                // way the corners shared by neighbouring edges appear once.
                reg.Explode(ens);
                foreach (DBObject o in ens)
                {
                    Curve cv = o as Curve;
                    if (cv != null)
                    {
                        var lst = Get(cv);
                        foreach (Point3d pt in lst)
                            if (!pts.Contains(pt))
                                pts.Add(pt);
                    }
                }
                return pts;
            }
            Entity obj1 = obj as Entity;
            if (obj1 != null)
            {
                // 將代表框線的兩個點pt1、pt2座標轉換到目前ucs座標中的min、max座標
                // 先得到 WCS 中的座標
                Extents3d e = obj1.GeometricExtents;
                // The extents box is moved into UCS coordinates before the corners are taken, so
                // this branch returns UCS values while the branches above return the entity's own
                // WCS coordinates.
                e.TransformBy(oc2wc.Inverse());
                Point3d min = e.MinPoint;
                Point3d max = e.MaxPoint;
                pts.Add(min);
                // The two mixed corners get Z = 0 while min and max keep their own Z. The five
                // points close the outline in the same order as FromRectang.
                pts.Add(new Point3d(min.X, max.Y, 0));
                pts.Add(max);
                pts.Add(new Point3d(max.X, min.Y, 0));
                pts.Add(min);
                return pts;
            }
            return pts;
        }
        #endregion

        #region Set Points
        /// <summary>
        /// 變更物件至指定點
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="pts"></param>
        public static void Set(this DBObject obj, Transaction tr, params Point3d[] pts)
        {
            DBObject o = obj;
            Point3dCollection k = new Point3dCollection();
            // This copies the params array into a collection and forwards it with the transaction
            // moved to the last argument.
            k.Add(pts);
            Set(o, k, tr);
        }

        public static void Set(this DBObject obj, Point3dCollection pts, Transaction tr = null)
        {
            var docEd = Acap.DocumentManager.MdiActiveDocument.Editor;
            var oc2wc = docEd.CurrentUserCoordinateSystem;
            // Any exception from UpgradeOpen is swallowed, so an object already open for write, or
            // one not opened at all, still goes on to the edits below.
            try { obj.UpgradeOpen(); } catch { }
            if (obj is Polyline)
            {
                Polyline pl = obj as Polyline;
                int NumberOfVertices = pl.NumberOfVertices;
                // The first min(existing, given) vertices are overwritten in place; only X and Y
                // are used, and bulges and widths stay as they were.
                for (int i = 0; i < Math.Min(NumberOfVertices, pts.Count); i++)
                    pl.SetPointAt(i, new Point2d(pts[i].X, pts[i].Y));
                if (NumberOfVertices > pts.Count)
                {
                    // Each pass removes the vertex at index pts.Count, the first surplus one,
                    // while later vertices shift down. For example, with 5 vertices and 3 points,
                    // index 3 is removed twice.
                    for (int i = pts.Count; i < NumberOfVertices; i++)
                        pl.RemoveVertexAt(pts.Count);
                }
                else
                {
                    for (int i = NumberOfVertices; i < pts.Count; i++)
                        pl.AddVertexAt(i, new Point2d(pts[i].X, pts[i].Y), 0, 0, 0);
                }
                return;
            }
            if (obj is Polyline2d)
            {
                Polyline2d pl = obj as Polyline2d;
                var ids = new ObjectIdCollection();
                foreach (ObjectId id in pl)
                    ids.Add(id);
                for (int i = 0; i < Math.Min(ids.Count, pts.Count); i++)
                {
                    // These vertex edits need a non-null transaction: they open each vertex for
                    // write through tr, which defaults to null in this overload.
                    Vertex2d v = tr.GetObject(ids[i], OpenMode.ForWrite) as Vertex2d;
                    v.Position = pts[i];
                }



                if (pts.Count > ids.Count)
                {
                    BlockTableRecord btr = (BlockTableRecord)tr.GetObject(HostApplicationServices.WorkingDatabase.CurrentSpaceId, OpenMode.ForWrite);
                    for (int i = ids.Count; i < pts.Count; i++)
                    {
                        // Each added vertex must be registered with the transaction after it is
                        // appended, or it is not made part of the database.
                        Vertex2d last = new Vertex2d(pts[i], 0, 0, 0, 0);
                        pl.AppendVertex(last);
                        tr.AddNewlyCreatedDBObject(last, true);
                    }
                }
                else
                {
                    for (int i = pts.Count; i < ids.Count; i++)
                    {
                        Vertex2d v = tr.GetObject(ids[i], OpenMode.ForWrite) as Vertex2d;
                        // Surplus vertices are erased, starting from index pts.Count.
                        v.Erase(true);
                    }
                }
                return;
            }
            if (obj is Polyline3d)
            {
                Polyline3d pl = obj as Polyline3d;
                var ids = new ObjectIdCollection();
                foreach (ObjectId id in pl)
                    ids.Add(id);
                for (int i = 0; i < Math.Min(ids.Count, pts.Count); i++)
                {
                    // This is a hard cast, so an id that is not a PolylineVertex3d throws, whereas
                    // the 2D branch would give null.
                    PolylineVertex3d v = (PolylineVertex3d)tr.GetObject(ids[i], OpenMode.ForWrite);
                    v.Position = pts[i];
                }
                if (ids.Count > pts.Count)
                {
                    for (int i = pts.Count; i < ids.Count; i++)
                    {
                        PolylineVertex3d v = (PolylineVertex3d)tr.GetObject(ids[i], OpenMode.ForWrite);
                        v.Erase(true);
                    }

                }
                else
                {
                    BlockTableRecord btr = (BlockTableRecord)tr.GetObject(HostApplicationServices.WorkingDatabase.CurrentSpaceId, OpenMode.ForWrite);
                    for (int i = ids.Count; i < pts.Count; i++)
                    {
                        PolylineVertex3d last = new PolylineVertex3d(pts[i]);
                        pl.AppendVertex(last);
                        tr.AddNewlyCreatedDBObject(last, true);
                    }
                }
                return;
            }

            if (obj is Line)
            {
                Line l = obj as Line;
                // A line needs at least two points: the first becomes the start and the second the
                // end, and any extra points are ignored.
                l.StartPoint = pts[0];
                l.EndPoint = pts[1];
                return;
            }

            if (obj is Circle)
            {
                Circle c = obj as Circle;
                c.Center = pts[0];
                return;
            }
            Entity obj1 = obj as Entity;
            if (obj1 != null)
                obj1.TransformBy(Matrix3d.Displacement(pts[0] - Get(obj1)[0]));
        }
        #endregion

        #region 移除重覆點
        /// <summary>
        /// 取給定幾何物件的偏位(offset)頂點
        /// </summary>
        public static Point3dCollection GetOffsetVertexs(Curve c)
        {
            Point3dCollection pts = new Point3dCollection();

            // param1 is computed but never read; the loop below always starts from parameter 0.
            double param1 = c.GetParameterAtPoint(c.StartPoint);
            double param2 = c.GetParameterAtPoint(c.EndPoint);
            int i = 0;
            // The curve is sampled at integer parameters from 0 up to the end parameter, which for
            // a Polyline are its vertices. An end parameter of 3.0 gives the points at 0, 1, 2 and
            // 3. A parameter that throws is skipped.
            while (i <= param2)
            {
                try
                {
                    pts.Add(c.GetPointAtParameter(i));
                }
                catch { } i++;
            }
            return pts;
        }
        /// <summary>
        /// 移除重覆點
        /// </summary>
        public static Point3dCollection RemoveDuplicate(Point3dCollection inpts)
        {
            Point3dCollection pts = new Point3dCollection();
            // Points are kept in first-occurrence order, and each later point already in the
            // result is dropped.
            foreach (Point3d pt in inpts)
                if (!pts.Contains(pt))
                    pts.Add(pt);
            return pts;
        }

        /// <summary>
        /// 移除重覆點
        /// </summary>
        public static Point3dCollection RemoveDuplicate(this Point3dCollection inpts, int dec)
        {
            Point3dCollection pts = new Point3dCollection();
            Point3dCollection pts1 = new Point3dCollection();
            foreach (Point3d pt in inpts)
            {
                // The comparison uses copies rounded to dec places, but the original points are
                // stored. With dec = 2, (1.001,0) and (1.004,0) both round to (1.00,0), so only
                // the first is kept.
                if (!pts1.Contains(pt.Round(dec)))
                {
                    pts1.Add(pt.Round(dec));
                    pts.Add(pt);
                }
            }
            return pts;
        }


        public static void AddRange(this Point3dCollection pts, Point3dCollection inpts)
        {
            // Incoming points are appended only when the target lacks them, so duplicates inside
            // inpts are also collapsed.
            if (inpts.Count > 0)
            {
                foreach (Point3d pt in inpts)
                    if (!pts.Contains(pt))
                        pts.Add(pt);
            }
        }

        public static Point3d Last(Point3dCollection pts)
        {
            // This indexes directly, so an empty collection throws instead of returning a default
            // point.
            return pts[pts.Count - 1];
        }
        #endregion
    }
}
