/*
 * Derives simple measures from 3D and 2D extents, such as a grown or shrunk copy and the width and
 * height in X and Y.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AcAp = Autodesk.AutoCAD.ApplicationServices.Application;

namespace lorlaVik.AutoCad
{
    public static class ExtentsExtensions
    {
        /// <summary>
        /// Moves the corners outward by d in X and Y only, and a negative d shrinks the box. For
        /// example, (0,0)-(10,5) with d = 1 becomes (-1,-1)-(11,6), and Z is unchanged.
        /// </summary>
        public static Extents3d GetOffset(this Extents3d ext, double d)
        {
            return new Extents3d(ext.MinPoint.Move(-d, -d, 0), ext.MaxPoint.Move(d, d, 0));
        }
        public static double Width(this Extents3d ext)
        {
            return ext.MaxPoint.X - ext.MinPoint.X;
        }

        public static double Height(this Extents3d ext)
        {
            return ext.MaxPoint.Y - ext.MinPoint.Y;
        }

        public static double Width(this Extents2d ext)
        {
            return ext.MaxPoint.X - ext.MinPoint.X;
        }

        public static double Height(this Extents2d ext)
        {
            return ext.MaxPoint.Y - ext.MinPoint.Y;
        }

    }
}
