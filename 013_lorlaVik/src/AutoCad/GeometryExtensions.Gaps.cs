using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad.BaseObject;

namespace lorlaVik.AutoCad
{
    /// <summary>
    /// Point, curve, text and colour helpers that the library and its plug-ins call.
    /// </summary>
    public static partial class GeometryExtensions
    {
        /// <summary>The points are no further apart than tol.</summary>
        public static bool Eq(this Point3d p, Point3d q, double tol = 1e-6) => p.DistanceTo(q) <= tol;
        /// <summary>"x,y" of the point and of the others, separated by spaces, rounded to 3 decimals.</summary>
        public static string ToXY(this Point3d p, params Point3d[] others)
            => string.Join(" ", new[] { p }.Concat(others).Select(x => $"{Math.Round(x.X, 3)},{Math.Round(x.Y, 3)}"));
        public static string ToXY(this Curve c) => c.StartPoint.ToXY(c.EndPoint);
        public static string ToXY(this Entity e) => e.BasePoint().ToXY();
        public static string ToXY(this Point3dCollection pts) => pts.Cast<Point3d>().ToXY();
        public static string ToXY(this IEnumerable<Point3d> pts) => string.Join(" ", pts.Select(x => x.ToXY()));
        /// <summary>"x,y,z" of the point and of the others, separated by spaces.</summary>
        public static string ToXYZ(this Point3d p, params Point3d[] others)
            => string.Join(" ", new[] { p }.Concat(others).Select(x => $"{Math.Round(x.X, 3)},{Math.Round(x.Y, 3)},{Math.Round(x.Z, 3)}"));
        /// <summary>The point at elevation z.</summary>
        public static Point3d MatchZ(this Point3d p, double z) => new Point3d(p.X, p.Y, z);
        /// <summary>The angle in the XY plane from p towards q, 0 to 2π.</summary>
        public static double Angle2d(this Point3d p, Point3d q)
        {
            double a = Math.Atan2(q.Y - p.Y, q.X - p.X);
            return a < 0 ? a + 2 * Math.PI : a;
        }
        /// <summary>The closed outline of the rectangle with opposite corners p and q.</summary>
        public static Point2dCollection FromRectang(this Point3d p, Point3d q) => new Point2dCollection
        {
            new Point2d(p.X, p.Y), new Point2d(q.X, p.Y), new Point2d(q.X, q.Y), new Point2d(p.X, q.Y), new Point2d(p.X, p.Y)
        };
        public static double Length(this Curve cv) => Curves.Length(cv);
        public static double ExtendWidth(this Entity t) => t.Bounds.HasValue ? t.Bounds.Value.MaxPoint.X - t.Bounds.Value.MinPoint.X : 0;
        public static double ExtendHeight(this Entity t) => t.Bounds.HasValue ? t.Bounds.Value.MaxPoint.Y - t.Bounds.Value.MinPoint.Y : 0;
        /// <summary>"((x1,y1,z1),(x2,y2,z2))", as Extents3d.ToString writes it, back to the box.</summary>
        public static Extents3d ToExtents3d(this string str)
        {
            var n = (str ?? "").Split(new[] { '(', ')', ',', ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(x => double.TryParse(x, out double d) ? d : double.NaN).ToList();
            var e = new Extents3d();
            if (n.Count >= 6 && !n.Any(double.IsNaN)) e = new[] { new Point3d(n[0], n[1], n[2]), new Point3d(n[3], n[4], n[5]) }.GetExtents3d();
            return e;
        }
        static readonly string[] AciNames = { "ByBlock", "Red", "Yellow", "Green", "Cyan", "Blue", "Magenta", "White" };
        /// <summary>The ACI colour's name: 0 ByBlock, 1 to 7 by name, 256 ByLayer, others their number.</summary>
        public static string ColorName(this int index) => index == 256 ? "ByLayer" : index >= 0 && index < AciNames.Length ? AciNames[index] : index.ToString();
    
        /// <summary>Inside one of the polygons (outlines as point lists).</summary>
        public static bool InsideP(this Point3d p, IEnumerable<Point3dCollection> polygons) => polygons.Any(x => Coords.InsideP(p, x));
        /// <summary>The foot of pt on the line p1p2; with outside false it must fall within p1p2.</summary>
        public static bool Project2d(this Point3d pt, Point3d p1, Point3d p2, out Point3d outpt, bool outside)
        {
            var a = 5 * Math.Max(pt.DistanceTo(p1), pt.DistanceTo(p2));
            var ptt = pt.Polar(p1.GetAngleTo(p2) + Math.PI / 2, a);
            var ptt2 = pt.Polar(p1.GetAngleTo(p2) - Math.PI / 2, a);
            return ptt.CrossP(ptt2, p1, p2, out outpt, outside ? Intersect.ExtendArgument : Intersect.OnBothOperands, false);
        }
        public static bool Project2dInsideP(this Point3d pt, Point3d p1, Point3d p2, bool outside) => pt.Project2d(p1, p2, out _, outside);
        /// <summary>The lines of a and b, extended, cross (they are not parallel).</summary>
        public static bool CrossP(this Ln3d a, Ln3d b) => a.StartPoint.CrossP(a.EndPoint, b.StartPoint, b.EndPoint, out _, Intersect.ExtendBoth, false);
        public static Point3d Cross(this Ln3d a, Ln3d b) => a.Cross(b, Intersect.ExtendBoth);
        public static Extents3d GetExtents3d(this IEnumerable<Point3d> pts)
        {
            var e = pts.Any() ? new Extents3d(pts.First(), pts.First()) : new Extents3d();
            foreach (var p in pts) e.AddPoint(p);
            return e;
        }
        /// <summary>The region a closed curve bounds, or null.</summary>
        public static Region ToRegion(this Curve cv)
        {
            try { return Region.CreateFromCurves(new DBObjectCollection { cv }).Cast<Region>().FirstOrDefault(); }
            catch (Autodesk.AutoCAD.Runtime.Exception) { return null; }
        }
        public static Region ToRegion(this IEnumerable<Point3d> pts) => pts.FromVertexs(true)?.ToRegion();
        /// <summary>The hatched area: its first loop less the others (loops of straight and bulged edges).</summary>
        public static Region ToRegion(this Hatch h)
        {
            Region outer = null;
            for (int i = 0; i < h.NumberOfLoops; i++)
            {
                var loop = h.GetLoopAt(i);
                var pl = new Polyline();
                if (loop.IsPolyline)
                    foreach (var v in loop.Polyline) pl.AddVertexAt(pl.NumberOfVertices, v.Vertex, v.Bulge, 0, 0);
                else
                    foreach (Curve2d c in loop.Curves) pl.AddVertexAt(pl.NumberOfVertices, c.StartPoint, 0, 0, 0);
                pl.Closed = true;
                var r = pl.ToRegion();
                if (r == null) continue;
                if (outer == null) outer = r; else outer.BooleanOperation(BooleanOperationType.BoolSubtract, r);
            }
            return outer;
        }
        public static void Subtract(this Region r, Region other) => r.BooleanOperation(BooleanOperationType.BoolSubtract, other);
        /// <summary>Both are flat at the same elevation.</summary>
        public static bool IsOnSamePlane(this Curve a, Curve b)
        {
            var ea = a.GeometricExtents; var eb = b.GeometricExtents;
            return Math.Abs(ea.MaxPoint.Z - ea.MinPoint.Z) < 1e-9 && Math.Abs(eb.MaxPoint.Z - eb.MinPoint.Z) < 1e-9 && Math.Abs(ea.MinPoint.Z - eb.MinPoint.Z) < 1e-9;
        }
        /// <summary>The position of the entity as "x,y,z" (its base point).</summary>
        public static string ToXYZ(this Entity e) { var p = e.BasePoint(); return $"{Math.Round(p.X, 3)},{Math.Round(p.Y, 3)},{Math.Round(p.Z, 3)}"; }
        /// <summary>The parts of the exploded entity that pass predicate.</summary>
        public static List<Entity> Explode(this Entity e, Func<Entity, bool> predicate) => e.Explode<Entity>(predicate);
        /// <summary>The names of the frozen layers.</summary>
        public static List<string> GetFreezeLayers(this Database db)
        {
            using var tr = db.TransactionManager.StartOpenCloseTransaction();
            var lt = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead);
            return lt.Cast<ObjectId>().Select(id => (LayerTableRecord)tr.GetObject(id, OpenMode.ForRead)).Where(l => l.IsFrozen).Select(l => l.Name).ToList();
        }
    }
}
