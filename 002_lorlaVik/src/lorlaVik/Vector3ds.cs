/*
 * Direction tests for vectors and point pairs. Each test places both unit vectors at the origin
 * and measures the distance between their tips: 0 means the same direction and 2 means opposite.
 * The point overloads compare p1→p2 with p3→p4.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;

namespace lorlaVik
{
    public static class Vector3ds
    {
        public static bool IsCodirectional(this Vector3d v1, Vector3d v2, double tolerance_Percent = 0.01)
        {
            return v1.IsSameTo(v2, tolerance_Percent) || v1.IsReverseTo(v2, tolerance_Percent);
        }

        public static bool IsReverseTo(this Vector3d v1, Vector3d v2, double tolerance_Percent = 0.01)
        {
            // Example: (1,0,0) and (-3,0,0) normalise to tips 2 apart, so they count as reversed.
            // IsCodirectional accepts either this case or the same direction.
            return ((Point3d.Origin + v1.GetNormal()).DistanceTo(Point3d.Origin + v2.GetNormal())).Eq(2, tolerance_Percent);
        }

        public static bool IsSameTo(this Vector3d v1, Vector3d v2, double tolerance_Percent = 0.01)
        {
            // A tip distance of zero means equal directions regardless of length.
            return ((Point3d.Origin + v1.GetNormal()).DistanceTo(Point3d.Origin + v2.GetNormal())).Eq(0, tolerance_Percent);
        }

        public static bool IsCodirectional(this Point3d p1, Point3d p2, Point3d p3, Point3d p4, double tolerance_Percent = 0.01)
        {
            return p1.GetVectorTo(p2).IsCodirectional(p3.GetVectorTo(p4), tolerance_Percent);
        }
        public static bool IsReverseTo(this Point3d p1, Point3d p2, Point3d p3, Point3d p4, double tolerance_Percent = 0.01)
        {
            return p1.GetVectorTo(p2).IsReverseTo(p3.GetVectorTo(p4), tolerance_Percent);
        }

        public static bool IsSameTo(this Point3d p1, Point3d p2, Point3d p3, Point3d p4, double tolerance_Percent = 0.01)
        {
            return p1.GetVectorTo(p2).IsSameTo(p3.GetVectorTo(p4), tolerance_Percent);
        }


        /// <summary>
        /// Rotates in radians about the world Z axis. For example, (1,0,0) rotated by π/2 becomes
        /// (0,1,0).
        /// </summary>
        public static Vector3d RotateBy(this Vector3d v3d, double angle)
        {
            return v3d.RotateBy(angle, Vector3d.ZAxis);
        }


    }
}
