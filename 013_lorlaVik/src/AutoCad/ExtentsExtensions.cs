/*
 * Extension methods for AutoCAD Extents3d rectangles: moving, squaring and offsetting them,
 * reading sizes and named edge or corner points, testing containment or crossing, intersecting two
 * extents, and building a boundary polyline with optional text labels as entities. Most results
 * are new values, because Extents3d is a struct and is never changed in place. Several methods
 * build on others here, such as Width, Height, Radius and the corner helpers. Most tests and
 * corner points use X and Y only.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static class ExtentsExtensions
    {
        #region rectangle properties

        #region height width

        /// <summary>
        /// Each Move overload applies the matching Point3d.Move overload to both corners, so the
        /// size stays the same and only the position changes.
        /// </summary>
        public static Autodesk.AutoCAD.DatabaseServices.Extents3d Move(this Extents3d p, double x = 0, double y = 0, double z = 0) =>
                new Extents3d(p.MinPoint.Move(x, y, z), p.MaxPoint.Move(x, y, z));

        public static Autodesk.AutoCAD.DatabaseServices.Extents3d Move(this Autodesk.AutoCAD.DatabaseServices.Extents3d p, Vector3d v3d) =>
                new Extents3d(p.MinPoint.Move(v3d), p.MaxPoint.Move(v3d));

        public static Autodesk.AutoCAD.DatabaseServices.Extents3d Move(this Extents3d p, Point3d p1, Point3d p2) =>
                new Extents3d(p.MinPoint.Move(p1, p2), p.MaxPoint.Move(p1, p2));


        /// <summary>
        /// The path walks the top, left, bottom and right edges, then goes from MaxPoint through
        /// Center back to MinPoint, so the diagonal is tested in two halves. The method returns
        /// true on the first segment of that path that CrossP matches with any consecutive pair of
        /// pts.
        /// </summary>
        public static bool InsideP(this Extents3d ext1, IEnumerable<Point3d> pts)
        {
            var pp = new List<Point3d>()
            {
                ext1.MaxPoint,
                ext1.TopLeft(),
                ext1.MinPoint,
                ext1.BottomRight(),
                ext1.MaxPoint,
                ext1.Center(),
                ext1.MinPoint,
            };
            var pt = pts.ToList();
            // A single point or an empty sequence gives no segment to test.
            if (pt.Count < 2) return false;
            var ps = new Point3d();
            for (int i = 0; i < pp.Count - 1; i++)
                for (int j = 0; j < pt.Count - 1; j++)
                    if (pp[i].CrossP(pp[i + 1], pt[j], pt[j + 1], out ps)) return true;

            return false;
        }

        /// <summary>
        /// Keeps the center and uses the larger side for both sides. For example, width 4 and
        /// height 2 centered at (0,0) gives (-2,-2) to (2,2). Z of both corners comes from
        /// MiddleCenter, which is 0.
        /// </summary>
        public static Extents3d GetSquare(this Extents3d ext)
            => new Extents3d(ext.MiddleCenter().Move(-.5 * Math.Max(ext.Width(), ext.Height())
                        , -.5 * Math.Max(ext.Width(), ext.Height()), 0), ext.MiddleCenter().Move(.5 * Math.Max(ext.Width(), ext.Height())
                        , .5 * Math.Max(ext.Width(), ext.Height()), 0));

        /// <summary>
        /// Grows each side by d in X and Y. A negative d shrinks the rectangle.
        /// </summary>
        public static Extents3d GetOffset(this Extents3d ext, double d)
            => new Extents3d(ext.MinPoint.Move(-d, -d, 0), ext.MaxPoint.Move(d, d, 0));

        /// <summary>
        /// The offset is a fraction of Radius. For example, width 4, height 2 and the default 0.1
        /// give 0.1 * 3 = 0.3 on every side.
        /// </summary>
        public static Extents3d GetOffsetScale(this Extents3d ext, double d = .1)
            => ext.GetOffset(d * ext.Radius());

        public static bool InsideP(this Extents3d ext1, Point3dCollection pts)
            => ext1.InsideP(pts.ToList());

        public static double Width(this Extents3d ext) => ext.MaxPoint.X - ext.MinPoint.X;

        // Function to get Height from Extents3d
        public static double Height(this Extents3d ext) => ext.MaxPoint.Y - ext.MinPoint.Y;

        // Function to get Width from Extents2d
        public static double Width(this Extents2d ext) => ext.MaxPoint.X - ext.MinPoint.X;

        // Function to get Height from Extents2d
        public static double Height(this Extents2d ext) => ext.MaxPoint.Y - ext.MinPoint.Y;
        #endregion

        #region object inside areas



        /// <summary>
        /// The rectangle and objs are passed to Selects.SelectCrossingPolygon with the editor from
        /// Curs.
        /// </summary>
        public static List<ObjectId> GetObjectInside(
            this Extents3d e3d, params object[] objs) => Selects.SelectCrossingPolygon(Curs.Editor, e3d, objs);

        public static List<Entity> Markup(this Extents3d e3d , string str = null,
            string extra = null, double heightScale =0.05, double heightScale_extra =0.75)
            => e3d.CreateMarkup(str, extra, heightScale, heightScale_extra);
        /// <summary>
        /// The label is width and height divided by scale and formatted with dec. For example, 12.5
        /// by 3 at scale 1 gives "12.5x3".
        /// </summary>
        public static List<Entity> MarkupWH(this Extents3d e3d , double scale = 1.0 , string extra = null,
            double heightScale =0.05, double heightScale_extra = 0.75, string dec ="0.##")
            => e3d.CreateMarkup((e3d.Width() / scale ).ToString(dec)+"x"+(e3d.Height() / scale ).ToString(dec), extra, heightScale, heightScale_extra);

        /// <summary>
        /// Create polyline from Extent , inseting text into extent with heigth scaled
        /// </summary>
        public static List<Entity> CreateMarkup(this Extents3d e3d , string str = null,
            string extra = null, double heightScale =0.05, double heightScale_extra =0.75)
        {
            // The boundary polyline is always the first item. Text entities follow only when str
            // is non-empty. None of them is added to a database here.
            var lst = new List<Entity>();
            var polyline = e3d.ToPolyline(true);
            lst.Add(polyline);
            if (str != null && str != "")
            {
                 var txt = new DBText();
                 // The floor of 0.00001 keeps the text height positive when the extent has no
                 // height. For example, height 20 at scale 0.05 gives 1.0.
                 txt.Height = Math.Max(0.00001, heightScale * e3d.Height());
                 txt.TextString = str;
                 txt.Position = e3d.MinPoint;
                 lst.Add(txt);
                if (extra != null && extra != "")
                {
                    // The second text is a clone of the first, so it starts at MinPoint. Its
                    // height becomes 0.75 of the first, and it is moved down by 1.2 times that
                    // height, so 1.0 becomes 0.75 and it moves down 0.9.
                    txt = txt.Clone() as DBText;
                    txt.Height *= heightScale_extra;
                    txt.TextString = extra;
                    txt.Move(0, -1.2 * txt.Height);
                    lst.Add(txt);
                }
            }
            return lst;
        }

        /// <summary>
        /// Get Area Extent 
        /// </summary>
        public static double Area(this Extents3d ext) => ext.Width() * ext.Height();

        /// <summary>
        /// Extent has values
        /// </summary>
        public static bool HasValue(this Extents3d ext, double tol = 0.00001) => ext.Height() > tol && ext.Width() > tol;

        /// <summary>
        /// Extent is square within tolerance
        /// </summary>
        public static bool IsSquared(this Extents3d ext, double tol = 0.001) => ext.Height().Eq(ext.Width(), tol);

        /// <summary>
        /// True only when both sides exceed tol, the same test as HasValue.
        /// </summary>
        public static bool HasWidthHeight(this Extents3d ext, double tol = 0.00001) => ext.Height() > tol && ext.Width() > tol;
        /// <summary>
        /// True when at least one side exceeds tol, which accepts flat extents such as a horizontal
        /// line.
        /// </summary>
        public static bool HasWidthOrHeight(this Extents3d ext, double tol = 0.00001) => ext.Height() > tol || ext.Width() > tol;


        /// <summary>
        /// Mean of width and height. Radius gives the same value.
        /// </summary>
        public static double Average(this Extents3d e3d) => .5*(e3d.Width()+ e3d.Height());
       
        public static double Radius(this Extents3d e3d) => .5*(e3d.Width()+ e3d.Height());

        /// <summary>
        /// Measures the diagonal from MinPoint to MaxPoint, including any Z difference.
        /// </summary>
        public static double CrossLength(this Extents3d e3d) => e3d.MinPoint.DistanceTo(e3d.MaxPoint);

        /// <summary>
        /// True when ext lies within extother. Edges are inclusive, so equal rectangles count as
        /// inside.
        /// </summary>
        public static bool Inside(this Extents3d ext, Extents3d extother)
            => extother.MinPoint.X <= ext.MinPoint.X && extother.MinPoint.Y <= ext.MinPoint.Y && extother.MaxPoint.X >= ext.MaxPoint.X && extother.MaxPoint.Y >= ext.MaxPoint.Y;

        /// <summary>
        /// Inclusive XY test of a point against extother; Z is ignored.
        /// </summary>
        public static bool Inside(this Point3d ext, Extents3d extother)
           => extother.MinPoint.X <= ext.X && extother.MinPoint.Y <= ext.Y && extother.MaxPoint.X >= ext.X && extother.MaxPoint.Y >= ext.Y;

        /// <summary>
        /// Both rectangles are intersected as NetTopologySuite polygons. Only a polygon result with
        /// positive area is turned back into an Extents3d through its polyline bounds. Disjoint
        /// rectangles, or ones that only touch at an edge or corner, give a default Extents3d.
        /// </summary>
        public static Extents3d Intersect(this Extents3d e3d, Extents3d byE3d)
        {
            var pol = e3d.ToPolygon();
            var by = byE3d.ToPolygon();
            var r = pol.Intersection(by);
            if (r is NetTopologySuite.Geometries.Polygon rp && rp.Area > 0)
            {
                var pl = rp.ToPolyline();
                if (pl.Bounds.HasValue) return pl.Bounds.Value;
            }
            return new Extents3d();
        }

        /// <summary>
        /// Edge midpoints in the order left, top, right, bottom.
        /// </summary>
        public static List<Point3d> MidPointList(this Extents3d ext) => new List<Point3d>()
                                {
                                   ext.MiddleLeft(),
                                   ext.TopCenter(),
                                   ext.MiddleRight(),
                                   ext.BottomCenter()
                                };

        /// <summary>
        /// Get Extent  coordinates
        /// </summary>
        public static List<Point3d> Coordinates(this Extents3d ext)
        {


            // Corners in clockwise order, starting at the bottom-left.
            return new List<Point3d>()
                                {
                                    ext.MinPoint,
                                    ext.TopLeft(),
                                    ext.MaxPoint,
                                    ext.BottomRight()
                                };
        }
        public static List<Point3d> CoordinatesFull(this Extents3d ext)
        {


            // Same as Coordinates, but MinPoint repeats at the end to close the ring.
            return new List<Point3d>()
                                {
                                    ext.MinPoint,
                                    ext.TopLeft(),
                                    ext.MaxPoint,
                                    ext.BottomRight() ,
                                    ext.MinPoint
                                };
        }

        /// <summary>
        /// Getting extent point by alignment, central point by default
        /// </summary>
        public static Point3d GetPoint(this Extents3d Extent, ExtentsAlign nal)
        {
            // Center is the fallback, so any alignment not tested below, middle-center included,
            // returns Center.
            Point3d pp = Extent.Center();
            if (nal == ExtentsAlign.BottomLeft)
                pp = Extent.BottomLeft();
            else if (nal == ExtentsAlign.BottomCenter)
                pp = Extent.BottomCenter();
            else if (nal == ExtentsAlign.BottomRight)
                pp = Extent.BottomRight();
            else if (nal == ExtentsAlign.TopLeft)
                pp = Extent.TopLeft();
            else if (nal == ExtentsAlign.TopCenter)
                pp = Extent.TopCenter();
            else if (nal == ExtentsAlign.TopRight)
                pp = Extent.TopRight();
            else if (nal == ExtentsAlign.MiddleLeft)
                pp = Extent.MiddleLeft();
            else if (nal == ExtentsAlign.MiddleRight)
                pp = Extent.MiddleRight();
            return pp;
        }

        public static Point3d TopLeft(this Extents3d ext)
        {
            // Like most computed points here, Z is set to 0. TopRight, BottomLeft and Center
            // instead keep Z from the stored corners.
            return new Point3d(ext.MinPoint.X, ext.MaxPoint.Y, 0);
        }

        /// <summary>
        /// MidHigh
        /// </summary>
        public static Point3d TopCenter(this Extents3d ext) => new Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MaxPoint.Y, 0);

        /// <summary>
        /// Returns MaxPoint as stored, Z included.
        /// </summary>
        public static Point3d TopRight(this Extents3d ext) => ext.MaxPoint;
        /// <summary>
        /// CentreCentre
        /// </summary>
        public static Point3d MiddleCenter(this Extents3d ext) => new Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X), 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0);

        public static Point3d MiddleLeft(this Extents3d ext) => new Point3d(ext.MinPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0);

        public static Point3d MiddleRight(this Extents3d ext) => new Point3d(ext.MaxPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0);

        public static Point3d BottomRight(this Extents3d ext) => new Point3d(ext.MaxPoint.X, ext.MinPoint.Y, 0);

        public static Point3d BottomCenter(this Extents3d ext) => new Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MinPoint.Y, 0);

        /// <summary>
        /// Returns MinPoint as stored, Z included.
        /// </summary>
        public static Point3d BottomLeft(this Extents3d ext) => ext.MinPoint;
        /// <summary>
        /// Midpoint of the two corners, so Z is their average rather than 0 as in MiddleCenter.
        /// </summary>
        public static Point3d Center(this Extents3d ext) => ext.MaxPoint.MidPointTo(ext.MinPoint);

        #endregion

        #endregion
    }
}
