using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static partial class Curves
    {
        /// <summary>The extents of a and b, grown by tol, overlap: the curves may meet.</summary>
        public static bool CanIntersectsWith(this Curve a, Curve b, double tol = 0)
        {
            var ea = a.GeometricExtents; var eb = b.GeometricExtents;
            return ea.MinPoint.X - tol <= eb.MaxPoint.X && eb.MinPoint.X - tol <= ea.MaxPoint.X
                && ea.MinPoint.Y - tol <= eb.MaxPoint.Y && eb.MinPoint.Y - tol <= ea.MaxPoint.Y;
        }
        /// <summary>The closed curve offset by tol to the outside (the larger area).</summary>
        public static Polyline ToPolylineOutside(Curve cv, int tol) => Offsets(cv, tol).OrderByDescending(x => x.Area).FirstOrDefault();
        /// <summary>The closed curve offset by tol to the inside (the smaller area).</summary>
        public static Polyline ToPolylineInside(Curve cv, int tol) => Offsets(cv, tol).OrderBy(x => x.Area).FirstOrDefault();
        static Polyline[] Offsets(Curve cv, int tol) => new[] { tol, -tol }
            .SelectMany(d => cv.GetOffsetCurves(d).OfType<Polyline>()).ToArray();
        public static Polyline ToPolyline(this System.Collections.Generic.IEnumerable<Point3d> pts, bool closed) => pts.FromVertexs(closed);
        /// <summary>The box's outline (always closed).</summary>
        public static Polyline ToPolyline(this Extents3d ext, bool closed) => ext.ToPolyline();
        /// <summary>The closed b by h rectangle centred on the origin.</summary>
        public static Polyline Rectangle(double b, double h)
            => new Extents3d(new Point3d(-0.5 * b, -0.5 * h, 0), new Point3d(0.5 * b, 0.5 * h, 0)).ToPolyline();
        /// <summary>The distance from pt to the segment p1p2.</summary>
        public static double MinDist(this Point3d pt, Point3d p1, Point3d p2)
        {
            var v = p1.GetVectorTo(p2);
            double t = v.Length < 1e-12 ? 0 : Math.Max(0, Math.Min(1, p1.GetVectorTo(pt).DotProduct(v) / v.DotProduct(v)));
            return pt.DistanceTo(p1 + v * t);
        }
    }
}
