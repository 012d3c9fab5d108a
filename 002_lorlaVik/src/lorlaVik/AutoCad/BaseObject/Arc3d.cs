/*
 * Builds an arc record from three points: it fits a CircularArc3d through them and copies that
 * arc's radius and start and end angles onto the shared Cv3d curve fields. It also evaluates the
 * point at the arc's parameter midpoint.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
namespace lorlaVik.AutoCad.BaseObject;

public class Arc3d : Cv3d
{
    public double Radius { get; set; }
    public double StartAngle { get; set; }
    public double EndAngle { get; set; }
    /// <summary>
    /// p2 only shapes the fitted arc and is not kept, so Coordinates holds just p1 and p3.
    /// </summary>
    public Arc3d(Point3d p1, Point3d p2, Point3d p3)
    {
        StartPoint = p1;
        EndPoint = p3;
        Coordinates = [StartPoint, EndPoint];
        var arc = new CircularArc3d(p1, p2, p3);
        Radius = arc.Radius;
        StartAngle = arc.StartAngle;
        EndAngle = arc.EndAngle;
        // The midpoint is the point halfway along the arc's parameter range.
        var range = arc.GetInterval();
        MidPoint = arc.EvaluatePoint((range.LowerBound + range.UpperBound) / 2.0);
        Length = StartPoint.DistanceTo(EndPoint);
    }
}
