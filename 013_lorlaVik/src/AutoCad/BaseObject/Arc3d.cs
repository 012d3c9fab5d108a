/*
 * Builds an arc record from three points on it. Radius, angles and midpoint come from an AutoCAD
 * CircularArc3d through all three points, while only the first and third points become the end
 * points and the coordinate list.
 */
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Arc3d : Cv3d
    {

        public double Radius { get; set; }

        public double StartAngle { get; set; }

        public double EndAngle { get; set; }

        public Arc3d(Point3d p1, Point3d p2, Point3d p3)
        {
            StartPoint = p1;
            EndPoint= p3;
            Coordinates = new List<Point3d>() { StartPoint,EndPoint};
            CircularArc3d circle = new CircularArc3d(p1, p2, p3);
            Radius = circle.Radius;
            StartAngle = circle.StartAngle;
            EndAngle = circle.EndAngle;
            // Point on the arc halfway along its parameter range.
            Interval range = circle.GetInterval();
            MidPoint = circle.EvaluatePoint((range.LowerBound + range.UpperBound) / 2.0);
            // Straight-line distance between the two end points.
            Length=StartPoint.DistanceTo(EndPoint);
        }

    }
}
