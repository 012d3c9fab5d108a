/*
 * Compares directions through the angle between vectors. An angle of zero means same direction, an
 * angle near π means opposite, and either counts as the same line. The point overloads compare
 * p1→p3 with p2→p4. Example: p1 (0,0,0), p3 (1,0,0), p2 (5,5,0), p4 (3,5,0) give (1,0,0) and
 * (-2,0,0), whose angle is π, so IsReverseTo is true.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Windows.Controls;

namespace lorlaVik
{
    public static class Vector3ds
    {
        public static bool IsCodirectional(this Vector3d v1, Vector3d v2, double tolerance_Percent = 1e-2)
        {
            return v1.GetAngleTo(v2).IsNullOrZero();
        }

        public static bool IsReverseTo(this Vector3d v1, Vector3d v2, double tolerance_Percent = 1e-2)
        {
            return v1.GetAngleTo(v2).ApproximateTo(Math.PI, tolerance_Percent);
        }

        public static bool IsSameTo(this Vector3d v1, Vector3d v2, double tolerance_Percent = 1e-2)
        {
            return v1.GetAngleTo(v2).IsNullOrZero() || v1.GetAngleTo(v2).ApproximateTo(Math.PI, tolerance_Percent);
        }

        public static bool IsCodirectional(this Point3d p1, Point3d p2, Point3d p3, Point3d p4, double tolerance_Percent = 1e-2)
        {
            return (p3 - p1).GetAngleTo(p4 - p2).IsNullOrZero();
        }

        public static bool IsReverseTo(this Point3d p1, Point3d p2, Point3d p3, Point3d p4, double tolerance_Percent = 1e-2)
        {
            return (p3 - p1).GetAngleTo(p4 - p2).ApproximateTo(Math.PI, tolerance_Percent);
        }

        public static bool IsSameTo(this Point3d p1, Point3d p2, Point3d p3, Point3d p4, double tolerance_Percent = 1e-2)
        {
            return (p3 - p1).GetAngleTo(p4 - p2).IsNullOrZero() || (p3 - p1).GetAngleTo(p4 - p2).ApproximateTo(Math.PI, tolerance_Percent);
        }

        public static Vector3d RotateBy(this Vector3d v3d, double angle)
        {
            // Rotates by angle radians about the Z axis. The origin used as the center does not
            // change a vector.
            return v3d.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, new Point3d()));
        }
    }

}
