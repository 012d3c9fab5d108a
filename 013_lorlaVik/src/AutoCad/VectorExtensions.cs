/*
 * Vector3d and Point3d helpers for angle in the XY plane, direction comparison and rotation about
 * Z. The direction tests normalize both vectors and measure the distance between their tips placed
 * at the origin. A distance of 0 means the same direction, 2 means opposite, and codirectional
 * accepts either.
 */
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static class VectorExtensions
    {
        /// <summary>
        /// A default Plane is the XY plane, so this gives the angle from the X axis around Z.
        /// </summary>
        public static double Angle(this Vector3d v3d) => v3d.AngleOnPlane(new Plane());
        public static bool IsCodirectional(this Vector3d v1, Vector3d v2, double tolerance_Percent = 0.01) => v1.IsSameTo(v2, tolerance_Percent) || v1.IsReverseTo(v2, tolerance_Percent);

        /// <summary>
        /// For example, (3,0,0) and (-5,0,0) normalize to tips at (1,0,0) and (-1,0,0), which are 2
        /// apart, so they count as reverse.
        /// </summary>
        public static bool IsReverseTo(this Vector3d v1, Vector3d v2, double tolerance_Percent = 0.01) => DoubleExtensions.Eq(Point3d.Origin.Add(v1.GetNormal()).DistanceTo(Point3d.Origin.Add(v2.GetNormal())), 2, tolerance_Percent);
        public static bool IsSameTo(this Vector3d v1, Vector3d v2, double tolerance_Percent = 0.01) => DoubleExtensions.Eq(Point3d.Origin.Add(v1.GetNormal()).DistanceTo(Point3d.Origin.Add(v2.GetNormal())), 0, tolerance_Percent);

        /// <summary>
        /// Compares the direction p1→p2 with p3→p4.
        /// </summary>
        public static bool IsCodirectional(this Point3d p1, Point3d p2, Point3d p3, Point3d p4, double tolerance_Percent = 0.01) => p1.GetVectorTo(p2).IsCodirectional(p3.GetVectorTo(p4), tolerance_Percent);
        public static bool IsReverseTo(this Point3d p1, Point3d p2, Point3d p3, Point3d p4, double tolerance_Percent = 0.01) => p1.GetVectorTo(p2).IsReverseTo(p3.GetVectorTo(p4), tolerance_Percent);
        public static bool IsSameTo(this Point3d p1, Point3d p2, Point3d p3, Point3d p4, double tolerance_Percent = 0.01) => p1.GetVectorTo(p2).IsSameTo(p3.GetVectorTo(p4), tolerance_Percent);

        /// <summary>
        /// Rotates by an angle in radians about the world Z axis.
        /// </summary>
        public static Vector3d RotateBy(this Vector3d v3d, double angle) => v3d.RotateBy(angle, Vector3d.ZAxis);
    }
}
