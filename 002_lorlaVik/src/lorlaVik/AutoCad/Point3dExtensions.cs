using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using System;


using System.Collections.Generic;
using System.Linq;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace lorlaVik.AutoCad
{
    public static class Point3dExtensions
    {
        public static bool Any(this List<Point3d> pts, Point3d pt, double tol)
        {
            return pts.Any(x => x.DistanceTo(pt) < tol);
        }
        public static bool Contains(this IEnumerable<Point3d> pts, Point3d pt, double tol)
        {
            return pts.Any(x => x.DistanceTo(pt) < tol);
        }
        public static List<Point3d> Clone(this IEnumerable<Point3d> pts, Vector3d v3d)
        {
            return pts.Select(x => x.Move(v3d)).ToList();
        }
        public static List<Point3d> Clone(this IEnumerable<Point3d> pts, double x = 0, double y = 0, double z = 0)
        {
            return pts.Select(x1 => x1.Move(new Vector3d(x, y, z))).ToList();
        }
        public static string Princ(this Point3d pt, params Point3d[] pts)
        {
            return $"{pt.X},{pt.Y}" + (pts is null || pts.Length == 0 ? "" : $" {pts.ToString(" ", x => x.Princ())}");
        }

        public static string Princ(this IEnumerable<Point3d> pts)
        {
            return pts.ToString(" ", x => x.Princ());
        }
        public static string Princ(this Extents3d ext)
        {
            return ext.MinPoint.Princ(ext.MaxPoint);
        }
        public static string Princ(this Point2d pt, params Point2d[] pts)
        {
            return $"{pt.X},{pt.Y}" + (pts is null || pts.Length == 0 ? "" : $" {pts.ToString(" ", x => x.Princ())}");
        }
        public static string Princ(this IEnumerable<Point2d> pts)
        {
            return pts.ToString(" ", x => x.Princ());
        }
        public static string Princ(this Extents2d ext)
        {
            return ext.MinPoint.Princ(ext.MaxPoint);
        }
        public static Point3d AveragePoint(this List<Point3d> pts)
        {
            return new Point3d(pts.Select(x => x.X).Average(), pts.Select(x => x.Y).Average(), pts.Select(x => x.Z).Average());
        }
        /// <summary>
        /// Sums the XY segment lengths of an open path; the path is not closed back to the first
        /// point. Fewer than two points give 0.
        /// </summary>
        public static double TotalLength(this List<Point3d> pts)
        {
            double _length = 0;
            if (pts.Count > 1)
            {
                for (int i = 0; i < pts.Count - 1; i++)
                    _length += Point3dExtensions.Dist2d(pts[i], pts[i + 1]);
            }
            return _length;
        }

        /// <summary>
        /// Keeps an outline only if no outline already kept contains it, so the result depends on
        /// input order: an outer outline listed after an inner one does not remove the inner one
        /// already kept.
        /// </summary>
        public static List<List<Point3d>> RemoveInside(this List<List<Point3d>> _ptss)
        {
            List<List<Point3d>> _retpts = new();
            foreach (List<Point3d> ps in _ptss)
            {
                if (!_retpts.Any(x => x != ps && x.Contains(ps)))
                    _retpts.Add(ps);
            }
            return _retpts;
        }
        /// <summary>
        /// True when every point of thatpts lies inside pts; an empty thatpts counts as contained.
        /// </summary>
        public static bool Contains(this List<Point3d> pts, List<Point3d> thatpts)
        {
            return !thatpts.Any(x => !x.Inside(pts.ToCollection()));
        }

#if false // repeats of 013's ExtentsExtensions members, which the build takes
        public static List<Point3d> Coordinates(this Extents3d ext)
        {
            return new List<Point3d>() { ext.MinPoint, ext.TopLeft(), ext.MaxPoint, ext.BottomRight() };
        }
        /// <summary>
        /// Closed ring of the four box corners that repeats MinPoint at the end.
        /// </summary>
        public static List<Point3d> CoordinatesFull(this Extents3d ext)
        {
            return new List<Point3d>() { ext.MinPoint, ext.TopLeft(), ext.MaxPoint, ext.BottomRight(), ext.MinPoint};
        }
#endif
        public static bool IsLeft(this Point3d check, Point3d a, Point3d b)
        {

            // Sign of the 2D cross product of a->b and a->check; Z is ignored and a point exactly
            // on the line counts as not left.
            return ((b.X - a.X) * (check.Y - a.Y) - (b.Y - a.Y) * (check.X - a.X)) > 0;
        }

        public static void Add(this Point3dCollection pts, double x = 0, double y = 0, double z = 0)
        {
            pts.Add(new Point3d(x, y, z));
        }

        /// <summary>
        /// Fewer than two vertices, or no polyline built from them, reports left side by default.
        /// </summary>
        public static bool IsOnLeftSide(this Point3d p, Point3dCollection pts)
        {
            if (pts.Count < 2) return true;
            Polyline pl = Curves.FromVertexs(pts);
            return pl is null ? true : p.IsOnLeftSide(pl);

        }
        public static bool IsOnLeftSide(this Point3d p, Autodesk.AutoCAD.DatabaseServices.Curve pl)
        {
            if (pl is null) return true;
            // The side test takes the tangent angle at the nearest point and compares the
            // distances to two probe points one unit either side of the curve.
            Point3d closestPt = pl.GetClosestPointTo(p, false);
            double angle = pl.AngleAt(closestPt);
            // Probe at tangent angle plus a quarter turn, which is the left side when walking
            // along the curve direction.
            Point3d pt1 = closestPt.Polar(angle + Maths.PI(0.5), 1);
            Point3d pt2 = closestPt.Polar(angle + Maths.PI(1.5), 1);
            return p.DistanceTo(pt1) < p.DistanceTo(pt2);
        }

        /// <summary>
        /// Accepts "x,y" or "(x,y,z)" text; fewer than two fields gives the origin, and a missing Z
        /// becomes 0.
        /// </summary>
        public static Point3d ToPoint3d(this string str0)
        {
            Point3d pt;
            pt = new();
            var arrstr = str0.Replace("(", "").Replace(")", "").Split(',');
            if (arrstr.Length > 1)
                pt = new(arrstr[0].ToDouble(), arrstr[1].ToDouble(), arrstr.Length > 2 ? arrstr[2].ToDouble() : 0);
            return pt;
        }
        /// <summary>
        /// Collects insertion points of block references only; other objects are skipped. The
        /// duplicate check uses the collection's own Contains, not the tolerance overload.
        /// </summary>
        public static Point3dCollection GetPointList(this ObjectIdCollection ids, bool skipduplicate = true)
        {
            Point3dCollection pts = new();
            Autodesk.AutoCAD.DatabaseServices.Database db = HostApplicationServices.WorkingDatabase;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in ids)
                {
                    BlockReference br = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                    if (br is null) continue;
                    if (skipduplicate && pts.Contains(br.Position)) continue;
                    pts.Add(br.Position);
                }
                // Commit only closes the read-only transaction; nothing is modified.
                tr.Commit();
            }
            return pts;
        }

        /// <summary>
        /// param is the fraction of the distance from p1 toward p2, so 0.5 gives the midpoint and
        /// values above 1 go past p2. The direction comes from the XY angle and Z stays at p1's
        /// value.
        /// </summary>
        public static Point3d MidPointTo(this Point3d p1, Point3d p2, double param = .5)
        {
            return p1.Polar(p2, param * p1.DistanceTo(p2));
        }

        /// <summary>
        /// The index-checked distance helpers return 0 or a zero vector for an out-of-range index
        /// instead of throwing, so a 0 result can also mean a bad index.
        /// </summary>
        public static double Dist(this Point3dCollection pts, int i, int j)
        {
            if (i >= 0 && i < pts.Count && j >= 0 && j < pts.Count)
                return pts[i].DistanceTo(pts[j]);
            return 0;
        }
        public static double GetDist2d(this List<Point3d> pts, int i, int j)
        {
            if (i >= 0 && i < pts.Count && j >= 0 && j < pts.Count)
                return pts[i].Dist2d(pts[j]);
            return 0;
        }
        public static Vector3d GetVector(this List<Point3d> pts, int i, int j)
        {
            if (i >= 0 && i < pts.Count && j >= 0 && j < pts.Count)
                return pts[i].GetVectorTo(pts[j]);
            return new();
        }
        public static double GetDistance(this List<Point3d> pts, int i, int j)
        {
            if (i >= 0 && i < pts.Count && j >= 0 && j < pts.Count)
                return pts[i].DistanceTo(pts[j]);
            return 0;
        }
        public static bool Equal(this Point3d pt, Point3d thatpt, double tol = 0.000001)
        {
            return pt.DistanceTo(thatpt) < tol;
        }
        /// <summary>
        /// Throws on an empty set, because element 0 of an empty array is read.
        /// </summary>
        public static Point3d Near(this Point3d p, params Point3d[] pts)
        {
            return pts.OrderBy(x => x.DistanceTo(p)).ToArray()[0];
        }
        public static Point3d Near(this Point3d p, IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => x.DistanceTo(p)).ToArray()[0];

        }

        public static Point3d Near(this Point3d p, Point3dCollection pts)
        {
            return p.Near(pts.ToList());
        }
#if false // a repeat of 013's CollectionExtensions member, which the build takes
        /// <summary>
        /// Count() may enumerate the source a second time before ToArray.
        /// </summary>
        public static Point3dCollection ToCollection(this IEnumerable<Point3d> dbs)
        {
            return dbs.Count() > 0 ? new Point3dCollection(dbs.ToArray()) : new Point3dCollection();
        }
#endif

        /// <summary>
        /// Nearest point farther than tol from p; if none qualifies, returns the farthest point.
        /// Throws when pts is empty.
        /// </summary>
        public static Point3d NearBut(this Point3d p, double tol, params Point3d[] pts)
        {
            Point3d[] _pts = pts.OrderBy(x => x.DistanceTo(p)).ToArray();
            foreach (Point3d pt in _pts)
                if (pt.DistanceTo(p) > tol)
                    return pt;

            return _pts.Last();
        }

        /// <summary>
        /// Throws on an empty set, like Near.
        /// </summary>
        public static Point3d Far(this Point3d p, params Point3d[] pts)
        {
            return pts.OrderByDescending(x => x.DistanceTo(p)).ToArray()[0];
        }
        public static Point3d Far(this Point3d p, IEnumerable<Point3d> pts)
        {
            return pts.OrderByDescending(x => x.DistanceTo(p)).ToArray()[0];
        }
        public static double Dist2d(this Point3d pt, Point3d pt2)
        {
            return pt.NoZ().DistanceTo(pt2.NoZ());
        }

        public static Point2d To2d(this Point3d p)
        {
            return new Point2d(p.X, p.Y);
        }
        public static Point3d NoZ(this Point3d p)
        {
            return new Point3d(p.X, p.Y, 0.0);
        }
        public static Point3dCollection NoZ(this Point3dCollection pts)
        {
            return pts.ToList().Select(x => new Point3d(x.X, x.Y, 0.0)).ToCollection();
        }
        public static void Swap(this Point3dCollection pts, int i, int j)
        {
            Point3d vtx = pts[i];
            pts[i] = pts[j];
            pts[j] = vtx;
        }
        public static void Add(this Point3dCollection pts, Point3dCollection ptsthat)
        {
            foreach (Point3d pt in ptsthat)
                pts.Add(pt);
        }
#if false // a repeat of 013's CollectionExtensions member, which the build takes
        public static List<Point3d> ToList(this Point3dCollection pts)
        {
            return pts.ToArray().ToList();
        }
#endif
        public static Point3d[] ToArray(this Point3dCollection pts)
        {
            Point3d[] arr = new Point3d[pts.Count];
            pts.CopyTo(arr, 0);
            return arr;
        }
        /// <summary>
        /// UCS to WCS uses the active document's editor, so this needs an open document.
        /// </summary>
        public static Point3d ToWCS(this Point3d pt)
        {
            return pt.TransformBy(Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem);
        }
        public static Point3d ToUCS(this Point3d pt)
        {
            return pt.TransformBy(Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem.Inverse());
        }

        public static Point3d Polar(this Point3d basepoint, double angle, double distance)
        {
            return new Point3d(basepoint.X + (distance * Math.Cos(angle)), basepoint.Y + (distance * Math.Sin(angle)), basepoint.Z);
        }

        /// <summary>
        /// Picks the direction along angle or its opposite that ends higher in Y. The sign of
        /// distance can then flip the result again.
        /// </summary>
        public static Point3d PolarUp(this Point3d basepoint, double angle, double distance)
        {
            Point3d up = basepoint.Polar(angle, distance.Abs());
            Point3d down = basepoint.Polar(angle + Math.PI, distance.Abs());
            return up.Y > down.Y ? basepoint.Polar(angle, distance) : basepoint.Polar(angle + Math.PI, distance);
        }
        public static Point3d PolarDown(this Point3d basepoint, double angle, double distance)
        {
            Point3d up = basepoint.Polar(angle, distance.Abs());
            Point3d down = basepoint.Polar(angle + Math.PI, distance.Abs());
            return up.Y < down.Y ? basepoint.Polar(angle, distance) : basepoint.Polar(angle + Math.PI, distance);
        }
        public static double GetAngleTo(this Point3d pt1, Point3d pt2)
        {
            // The angle is measured in the XY plane of a default Plane, counterclockwise from +X.
            return pt1.GetVectorTo(pt2).Convert2d(new Plane()).Angle;
        }
        /// <summary>
        /// Moves distance toward pt in XY only and keeps basepoint's Z.
        /// </summary>
        public static Point3d Polar(this Point3d basepoint, Point3d pt, double distance)
        {
            double angle = basepoint.GetAngleTo(pt);
            return new Point3d(basepoint.X + (distance * Math.Cos(angle)), basepoint.Y + (distance * Math.Sin(angle)), basepoint.Z);
        }
        public static Point3d PolarUp(this Point3d basepoint, Point3d pt, double distance)
        {
            return basepoint.PolarUp(basepoint.GetAngleTo(pt), distance);

        }

        /// <summary>
        /// Bisector direction: the midpoint of the unit steps toward p0 and p2. Example: center at
        /// the origin with p0 on +X and p2 on +Y gives a 45 degree direction. If p0 and p2 lie in
        /// opposite directions the midpoint is the center itself and the angle is undefined.
        /// </summary>
        public static Point3d CenterPolar(this Point3d Center, Point3d p0, Point3d p2, double distance)
        {
            Point3d mid = Coords.MidPoint(Center.Polar(p0, 1), Center.Polar(p2, 1));
            return Center.Polar(mid, distance);
        }
    }



}
