// A plain stand-in for AutoCAD's .NET API, written for this project: the nearest point on a 2D segment and the distance
// between 2D lines.
using System;

namespace Autodesk.AutoCAD.Geometry
{
    public partial class LineSegment2d
    {
        /// <summary>The point of the segment nearest to p (the foot of the perpendicular, held to the ends).</summary>
        public PointOnCurve2d GetClosestPointTo(Point2d p)
        {
            var d = end - start; var l2 = d.LengthSqrd;
            var t = l2 == 0 ? 0 : Math.Max(0, Math.Min(1, (p - start).DotProduct(d) / l2));
            return new PointOnCurve2d(start + d * t);
        }
    }

    public partial class Line2d
    {
        /// <summary>Distance between two unbounded lines: 0 where they cross, else the gap between the parallels.</summary>
        public double GetDistanceTo(Line2d o)
        {
            if (Math.Abs(Direction.X * o.Direction.Y - Direction.Y * o.Direction.X) > 1e-12) return 0;
            return GetDistanceTo(o.PointOnLine);
        }
    }
}
