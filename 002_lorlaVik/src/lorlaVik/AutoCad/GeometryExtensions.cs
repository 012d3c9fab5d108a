using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AcAp = Autodesk.AutoCAD.ApplicationServices.Application;

namespace lorlaVik.AutoCad
{
    public static partial class GeometryExtensions
    {
        #region 위치
        /// <summary>
        /// 지정점 pt가 대상 extents의 범위 내에 존재 여부
        /// </summary>
        public static bool InsideP(this Point3d pt, Extents3d ext2)
        {
            // Treats the box as a four-corner outline in the order top-right, top-left,
            // bottom-left, bottom-right.
            return Coords.Inside(pt, new Point3dCollection() { ext2.MaxPoint, ext2.TopLeft(), ext2.MinPoint, ext2.BottomRight() });
        }
        #endregion
        #region 정렬
        public enum ExtentsAlign
        {
            MiddleLeft, MiddleRight, MiddleCenter,
            BottomLeft, BottomCenter, BottomRight,
            TopLeft, TopRight, TopCenter
        }

        /// <summary>
        /// MiddleCenter and any unlisted value fall through to the centre of the box.
        /// </summary>
        public static Point3d GetPoint(this Extents3d Extent, ExtentsAlign nal)
        {
            Point3d pt = Extent.Center();
            if (nal == ExtentsAlign.BottomLeft) pt = Extent.BottomLeft();
            else if (nal == ExtentsAlign.BottomCenter) pt = Extent.BottomCenter();
            else if (nal == ExtentsAlign.BottomRight) pt = Extent.BottomRight();
            else if (nal == ExtentsAlign.TopLeft) pt = Extent.TopLeft();
            else if (nal == ExtentsAlign.TopCenter) pt = Extent.TopCenter();
            else if (nal == ExtentsAlign.TopRight) pt = Extent.TopRight();
            else if (nal == ExtentsAlign.MiddleLeft) pt = Extent.MiddleLeft();
            else if (nal == ExtentsAlign.MiddleRight) pt = Extent.MiddleRight();

            return pt;

        }

#if false // repeats of 013's ExtentsExtensions members, which the build takes
        public static Point3d MiddleCenter(this Extents3d ext)
        {
            // Unlike Center, this sets Z to 0.
            return new Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X), 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0);
        }

        public static Point3d MiddleLeft(this Extents3d ext)
        {
            return new Point3d(ext.MinPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0);
        }
        public static Point3d MiddleRight(this Extents3d ext)
        {
            return new Point3d(ext.MaxPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0);
        }
        /// <summary>
        /// The derived corner and middle points all use Z = 0, while TopRight and BottomLeft return
        /// the stored points with their own Z.
        /// </summary>
        public static Point3d TopLeft(this Extents3d ext)
        {
            return new Point3d(ext.MinPoint.X, ext.MaxPoint.Y, 0);
        }

        public static Point3d TopCenter(this Extents3d ext)
        {
            return new Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MaxPoint.Y, 0);
        }

        public static Point3d BottomCenter(this Extents3d ext)
        {
            return new Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MinPoint.Y, 0);
        }


        public static Point3d TopRight(this Extents3d ext)
        {
            return ext.MaxPoint;
        }

        public static Point3d BottomRight(this Extents3d ext)
        {
            return new Point3d(ext.MaxPoint.X, ext.MinPoint.Y, 0);
        }
#endif

        /// <summary>
        /// The corners run counter-clockwise from the bottom-left.
        /// </summary>
        public static Point3dCollection Bound(this Extents3d ext)
        {
            return new Point3dCollection
            {
                ext.MinPoint,
                ext.BottomRight(),
                ext.MaxPoint,
                ext.TopLeft()
            };
        }
        public static Point3dCollection Bound(this Entity ext)
        {
            return new Point3dCollection
            {
                ext.MinPoint(),
                ext.BottomRight(),
                ext.MaxPoint(),
                ext.TopLeft()
            };
        }

#if false // repeats of 013's ExtentsExtensions members, which the build takes
        public static Point3d BottomLeft(this Extents3d ext)
        {
            return ext.MinPoint;
        }
#endif
        #endregion 

        #region 기하학
        public static Point3d Move(this Point3d p, double x = 0, double y = 0, double z = 0)
        {
            return new Point3d(p.X + x, p.Y + y, p.Z + z);
        }

        public static Point3d FixX(this Point3d p, double x = 0)
        {
            return new Point3d(x, p.Y, p.Z);
        }

        public static Point3d FixY(this Point3d p, double y = 0)
        {
            return new Point3d(p.X, y, p.Z);
        }

        public static Point3d Move(this Point3d p, Vector3d v3d)
        {
            return p + v3d;
        }

        /// <summary>
        /// Adds the coordinates of p1 as if p1 were a vector.
        /// </summary>
        public static Point3d Move(this Point3d p, Point3d p1)
        {
            return new Point3d(p.X + p1.X, p.Y + p1.Y, p.Z + p1.Z);
        }

        public static Point3d Move(this Point3d p, Point3d p1, Point3d p2)
        {
            // Translates p by the vector from p1 to p2.
            return p.TransformBy(Matrix3d.Displacement(p1.GetVectorTo(p2)));
        }

        public static Point3d Mirroring(this Point3d p, Point3d p1, Point3d p2)
        {
            return p.TransformBy(Matrix3d.Mirroring(new Line3d(p1, p2)));
        }

        public static Point3d Mirroring(this Point3d p, Point3d pcenter)
        {
            return p.TransformBy(Matrix3d.Mirroring(pcenter));
        }

        public static Point3d MirroringX(this Point3d p, double x)
        {
            // Mirrors about the vertical line x = x. The second point only gives the line a
            // direction, so its 10000 has no other meaning.
            return p.TransformBy(Matrix3d.Mirroring(new Line3d(new Point3d(x, 0, 0), new Point3d(x, 10000, 0))));
        }

        public static Point3d MirroringY(this Point3d p, double y)
        {
            return p.TransformBy(Matrix3d.Mirroring(new Line3d(new Point3d(0, y, 0), new Point3d(10000, y, 0))));
        }

        public static Point3d Rotate(this Point3d p, Point3d center, double angle)
        {
            return p.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, center));
        }

        public static Point3d Scale(this Point3d p, Point3d center, double scale)
        {
            return p.TransformBy(Matrix3d.Scaling(scale, center));
        }

#if false // repeats of 013's ExtentsExtensions members, which the build takes
        public static Point3d Center(this Extents3d ext)
        {
            // This is the midpoint of the box and includes Z.
            return ext.MaxPoint.MidPointTo(ext.MinPoint, 0.5);
        }
#endif

        /// <summary>
        /// This is true when this box lies within extother in X and Y. Edges that touch count as
        /// inside, and Z is ignored.
        /// </summary>
        public static bool Inside(this Extents3d ext, Extents3d extother)
        {
            return extother.MinPoint.X <= ext.MinPoint.X && extother.MinPoint.Y <= ext.MinPoint.Y
                && extother.MaxPoint.X >= ext.MaxPoint.X && extother.MaxPoint.Y >= ext.MaxPoint.Y;
        }

#if false // repeats of 013's ExtentsExtensions members, which the build takes
        public static bool Inside(this Point3d ext, Extents3d extother)
        {
            bool ins = false;
            if (extother.MinPoint.X <= ext.X && extother.MinPoint.Y <= ext.Y
                && extother.MaxPoint.X >= ext.X && extother.MaxPoint.Y >= ext.Y)
                ins = true;
            return ins;
        }
#endif

        /// <summary>
        /// A point lies on the segment p1–p2 when its distances to the ends add up to the segment's
        /// length within checkvalue. For example, with p1 (0,0), p2 (4,0) and the point (1,0), 1 +
        /// 3 = 4, so it counts as on the segment.
        /// </summary>
        public static bool Inside(this Point3d ext, Point3d p1, Point3d p2, double checkvalue = 1e-6)
        {
            return DoubleExtensions.Eq(ext.DistanceTo(p1) + ext.DistanceTo(p2), p1.DistanceTo(p2), checkvalue);
        }
        #endregion
    }
}
