/*
 * Measures a curve: extents and their diagonal, area, coordinates and centroid. Length and width
 * are filled only when the exploded curve looks like a rectangle. For that check, pieces not
 * longer than Tolerance are dropped and the rest sorted by length. There must be exactly four
 * pieces, in two equal pairs, whose product matches the area.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Linq;

namespace lorlaVik.AutoCad.BaseObjects
{
    public class Boundary
    {
        public Point3dCollection Coordinates;
        public Extents3d Extents3d;
        public static double Tolerance = 0.001;
        public double Length = 0d;
        public double Width = 0d;
        public double Area = 0d;
        public double CrossLength;
        public Curve Curve = null;
        public Point3d Centroid = Point3d.Origin;
        public Boundary()
        {
        }
        public Boundary(Curve cv, double tol = 0.001)
        {
            // Tolerance is static, so each construction changes it for every Boundary, including
            // IsSquare on instances built earlier.
            Tolerance = tol;
            if (cv != null)
            {
				Curve = cv;
				Extents3d = cv.Bounds.Value;
				CrossLength = Extents3d.CrossLength();
                Area = cv.Area;
                Coordinates = cv.Coordinates();

                var _polys= cv.Explode().ToList<Curve>(x => x.Length() > Tolerance).OrderBy(x => x.Length()).ToList();

                if (_polys.Count == 4 && _polys[0].Length().Eq(_polys[1].Length(), Tolerance) && _polys[2].Length().Eq(_polys[3].Length(), Tolerance) && cv.Area.Eq(_polys[0].Length() * _polys[2].Length(), Tolerance)){
                    Length =(_polys.Max(x=>x.Length()));
                    Width = (_polys.Min(x => x.Length()));
                }
                Centroid = cv.Centroid();
            }
        }

        public bool IsRectangle(double tol=0.1) => (Length * Width).Eq(Area,tol);
        public bool IsSquare(double tol = 0.1) => Length.Eq(Width, Tolerance) && (Length * Width).Eq(Area, tol);

        public double Radius => 0.5*(Width + Length);
    }
}
