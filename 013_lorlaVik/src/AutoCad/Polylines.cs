/*
 * Converts an outline, given as points or as an extents box, into a closed polyline softened with
 * arcs. Each builder first resamples the outline into a new point list. It then adds every point
 * as a vertex and sets bulges whose sign flips when Coords.IsClockwise reports the list as
 * clockwise. Rounding puts bulges only on corner vertices, while the revision cloud bulges every
 * span.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;
using System.Linq;
using lorlaVik.AutoCad.BaseObject;

namespace lorlaVik.AutoCad
{
    public static class Polylines
    {

        /// <summary>
        ///  Round Polyline
        /// </summary>
        public static Polyline ToRoundedPolyline(this List<Point3d> pts, double angleDeg = 90.0)
        {
            // atan(1) is π/4, so the argument is a quarter of angleDeg in radians; a bulge of
            // tan(θ/4) sweeps θ, so 90 gives tan(π/8), a quarter-circle arc.
            double bulge = Math.Tan(angleDeg * Math.Atan(1.0) / 180.0); // 0.4142135623730951
            List<Point3d> ptss = pts.SplitToRoundedPointList();
            Polyline pl = new Polyline();
            foreach (Point3d p in ptss)
                pl.AddVertexAt(pl.NumberOfVertices, p.To2d(), ptss.IndexOf(p) % 2 == 1 ? (Coords.IsClockwise(ptss) ? -bulge : bulge) : 0.0, 0.0, 0.0);
            pl.Closed = true;
            return pl;
        }

        public static Polyline ToRoundedPolyline(this Extents3d e3d, double angleDeg = 90.0)
            => e3d.CoordinatesFull().ToRoundedPolyline(angleDeg);

        /// for round corners of Polyline
        static List<Point3d> SplitToRoundedPointList(this List<Point3d> _pts)
        {
            Extents3d e3d = new Extents3d(new Point3d(_pts.Select(x => x.X).Min(), _pts.Select(x => x.Y).Min(), 0.0), new Point3d(_pts.Select(x => x.X).Max(), _pts.Select(x => x.Y).Max(), 0.0));
            // Corners are cut back by 15% of the bounding box's shorter side: a 100 by 40 outline
            // gives fy = 6.
            double fy = 0.15 * Math.Min(e3d.Height(), e3d.Width());
            List<Point3d> list = new List<Point3d>();
            // Needs at least two points; with fewer, the list stays empty and First() below
            // throws.
            for (int n = 0; n < _pts.Count - 1; n++)
            {
                Ln3d ln3d = new Ln3d(_pts[n], _pts[n + 1]);
                Point3d p1 = ln3d.StartPoint.Polar(ln3d.EndPoint, fy);
                Point3d p2 = ln3d.EndPoint.Polar(ln3d.StartPoint, fy);
                list.AddIf(p1, p2);
            }
            list.Add(list.First());
            return list;
        }

        /// <summary>
        ///  Rev Cloud Polyline
        /// </summary>
        public static Polyline ToRevCloudPolyline(this List<Point3d> pts, double angleDeg = 90.0)
        {
            double bulge = Math.Tan(angleDeg * Math.Atan(1.0) / 180.0); // 0.4142135623730951
            List<Point3d> ptss = pts.SplitToPointList();
            Polyline pl = new Polyline();
            foreach (Point3d p in ptss)
                pl.AddVertexAt(pl.NumberOfVertices, p.To2d(), Coords.IsClockwise(ptss) ? -bulge : bulge, 0.0, 0.0);
            pl.Closed = true;
            return pl;
        }

        public static Polyline ToRevCloudPolyline(this Extents3d e3d, double angleDeg = 90.0)
            => e3d.CoordinatesFull().ToRevCloudPolyline(angleDeg);

        /// for rev cloud
        static List<Point3d> SplitToPointList(this List<Point3d> _pts)
        {
            Extents3d e3d = new Extents3d(new Point3d(_pts.Select(x => x.X).Min(), _pts.Select(x => x.Y).Min(), 0.0), new Point3d(_pts.Select(x => x.X).Max(), _pts.Select(x => x.Y).Max(), 0.0));
            double arcLen = 0.1 * (e3d.Height() + e3d.Width());
            // A box within 0.1 of zero in both directions returns an empty list, which leaves the
            // polyline with no vertices.
            if (arcLen < 0.0 || e3d.Width().Eq(0.0, 0.1) && e3d.Height().Eq(0.0, 0.1))
                return new List<Point3d>();

            if (e3d.Width().Eq(0.0, 0.1))
                e3d = new Extents3d(e3d.MinPoint.Move(-arcLen, 0.0, 0.0), e3d.MaxPoint.Move(arcLen, 0.0, 0.0));
            else if (e3d.Height().Eq(0.0, 0.1))
                e3d = new Extents3d(e3d.MinPoint.Move(0.0, -arcLen, 0.0), e3d.MaxPoint.Move(0.0, arcLen, 0.0));

            // With fewer than ten points, that 20 by 100 box gives arcLen 5. Ten or more points
            // take the smaller of a seventieth of the total length and twenty times the average
            // length per point.
            arcLen = _pts.Count < 10 ? 0.25 * Math.Min(e3d.Height(), e3d.Width()) : Maths.Min(_pts.TotalLength() / 70.0, 20.0 * _pts.TotalLength() / _pts.Count);
            List<Point3d> list = new List<Point3d>();
            for (int n = 0; n < _pts.Count - 1; n++)
            {
                Ln3d ln3d = new Ln3d(_pts[n], _pts[n + 1]);
                double length = ln3d.StartPoint.DistanceTo(ln3d.EndPoint);
                // The sample count rounds length/arcLen to the nearest whole number and adds one,
                // with a floor of two: a 100-unit side with arcLen 25 asks for 5 points.
                int count = 1 + (int)(0.5 + length / arcLen);
                list.AddIf(ln3d.GetSamplePoints(Math.Max(2, count)));
            }
            list.Add(list[0]);
            return list;
        }
    }

}
