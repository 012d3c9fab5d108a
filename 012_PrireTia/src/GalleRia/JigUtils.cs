using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace GalleRia
{
    public class JigUtils
    {
        /// <summary>
        /// For negative x the result is atan(y/x) minus PI, so x = -1, y = -1 gives -3PI/4. At x =
        /// 0, the sign of y picks PI/2, -PI/2 or 0.
        /// </summary>
        public static double Atan(double y, double x)
        {
            if (x > 0)
                return Math.Atan(y / x);
            else if (x < 0)
                return Math.Atan(y / x) - Math.PI;
            else
            {
                if (y > 0)
                    return Math.PI / 2;
                else if (y < 0)
                    return -Math.PI / 2;
                else
                    return 0;
            }
        }

        public static double ComputeAngle(Point3d startPoint, Point3d endPoint, Vector3d xdir, Matrix3d ucs)
        {
            Vector3d vec = new Vector3d((endPoint.X - startPoint.X) / 2, (endPoint.Y - startPoint.Y) / 2, (endPoint.Z - startPoint.Z) / 2);
            double x;
            double y;
            x = vec.DotProduct(xdir);
            Vector3d normal = Vector3d.ZAxis;
            normal = normal.TransformBy(ucs);
            // The y axis is the UCS normal crossed with xdir. Halving vec leaves the angle
            // unchanged, because both components shrink equally.
            y = vec.DotProduct(normal.CrossProduct(xdir));
            return JigUtils.Atan(y, x);
        }
    }
}
