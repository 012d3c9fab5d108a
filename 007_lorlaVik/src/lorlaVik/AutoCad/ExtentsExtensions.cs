/*
 * Size helpers for 2D and 3D extents boxes, plus a proportional enlargement built on them.
 */
namespace lorlaVik.AutoCad
{
    public static class ExtentsExtensions
    {

        /// <summary>
        /// Grows each side by fraction d of the box's width and height and keeps Z as it is. For
        /// example, (0,0)-(10,4) with d 0.1 gives (-1,-0.4)-(11,4.4). A negative d shrinks the box.
        /// </summary>
        public static Extents3d GetOffset(this Extents3d ext, double d)
        {
            var dx = ext.Width() * d;
            var dy = ext.Height() * d;
            return new Extents3d(new Point3d(ext.MinPoint.X - dx, ext.MinPoint.Y - dy, ext.MinPoint.Z),
                                 new Point3d(ext.MaxPoint.X + dx, ext.MaxPoint.Y + dy, ext.MaxPoint.Z));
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
