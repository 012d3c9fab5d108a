/*
 * Converts between AutoCAD point, extents and curve types and NetTopologySuite polygons, and
 * derives new shapes from them: simplified outlines, edge-aligned bounding rectangles, buffered
 * offsets, convex hulls and unions. Most shape work starts from GetOutsideLines, which walks the
 * exterior ring's consecutive coordinates as Ln3d edges, and most polygons are built by ToPolygon
 * on a point list, which closes the ring first. Unions of extents boxes and polygon lists fold the
 * inputs one at a time into a running result and pass failures to EDs.Princ or EDs.WriteLine
 * instead of throwing. Results go back to AutoCAD as Polyline, Region or database objects after
 * StraightPoints thins duplicate and collinear vertices.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using NetTopologySuite.Geometries;
using NetTopologySuite.Operation.Buffer;
using NetTopologySuite.Operation.Union;
using lorlaVik.AutoCad.BaseObject;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using static NetTopologySuite.Operation.Buffer.BufferParameters;

namespace lorlaVik.AutoCad
{
    public static class Polygons
    {
        //Remove minimum node
        public static Polygon SimplePenpercularPolygon(this Polygon pol,double tol=1e-5,double straight = 1e-3)
        {
            // Rebuilds the outline edge by edge. An edge shorter than the mean edge length is
            // replaced by the crossing point of its two neighbours when that point lies close
            // enough to both of them; every other edge contributes its own two endpoints.
            List<Point3d> newpts = new List<Point3d>();
            // Edges of length tol or less are dropped before the mean is taken. If none remain,
            // Average throws InvalidOperationException on the empty list.
            var lines = pol.GetOutsideLines(tol).Where(x => x.Length > tol).ToList();
            var meanL = lines.Average(x => x.Length);
            for (int i = 0; i < lines.Count; i++)
            {
                if (lines[i].Length < meanL)
                {
                    // Neighbours wrap around the closed ring: the first edge's previous edge is
                    // the last one, and the last edge's next edge is the first one.
                    var lp = (i == 0) ? lines.Last() : lines[i - 1];
                    var ln = (i == lines.Count-1) ? lines.First() : lines[i + 1];
                    if (lp.CrossP(ln))
                    {
                        var pt = lp.Cross(ln);
                        // The reach allowed for the crossing point is half of each neighbour's
                        // length when the neighbours are perpendicular, and 0.35 of it otherwise.
                        // For example, perpendicular neighbours of lengths 10 and 8 accept the
                        // crossing point only if MinDist reports under 5 from the first and under
                        // 4 from the second.
                        var k = (lp.Normal.IsPerpendicularTo(ln.Normal, new Tolerance(tol, tol))) ? 0.5 : 0.35;
                        if (pt.MinDist(lp.StartPoint, lp.EndPoint) < k * lp.Length
                            && pt.MinDist(ln.StartPoint, ln.EndPoint) < k * ln.Length)
                        {
                            // Only the crossing point is kept, so the short edge's endpoints
                            // disappear; continue skips the default add below.
                            newpts.Add(pt);
                            continue;
                        }
                    }

                }
                // Consecutive edges share endpoints, so every shared vertex is added twice here;
                // RemoveDuplicate collapses those pairs afterwards.
                newpts.Add(lines[i].StartPoint, lines[i].EndPoint);
            }
            // Near-duplicate points are removed with tol, near-straight vertices with straight,
            // and ToPolygon then closes the ring.
            return newpts.RemoveDuplicate(tol).RemoveStraight(straight).ToPolygon();
        }


        /// <summary>
        /// Works on the convex hull. Each hull edge, longest first, is tried with
        /// inward-then-outward buffers of 2, 1.5, 1 and 0.5 times its length, and every result
        /// larger than the hull is kept. The result can hold up to four polygons per edge, and it
        /// is an empty list when the hull is not a Polygon.
        /// </summary>
        public static List<Polygon> MinSimplePolygon(this Polygon _pol)
        {
            Polygon pol;
            pol = _pol.ConvexHull() as Polygon;
            // A hull of collinear or single points is not a Polygon, so the as-cast yields null
            // and an empty list is returned.
            if ((Geometry)pol == (Geometry)null) return new List<Polygon>();
            var Lines = pol.GetOutsideLines(1e-10).OrderBy(x => -x.Length).ToList();
            var ans = new List<Polygon>();
            foreach (var L in Lines)
            {
                var tols = new List<double> { 2.0, 1.5, 1.0, 0.5 };
                foreach (var tol in tols)
                {
                    var p1 = pol.TryOffsetInThenOut(L.Length, tol);
                    if (p1 != null) ans.Add(p1);
                }
            }
            return ans;
        }
        /// <summary>
        /// Shrinks by scale times Length and then grows back by the same distance with mitre joins.
        /// The result is returned only when its area is strictly larger than the input's. For
        /// example, scale 2 and Length 10 buffer by -20 and then +20. GetOffset throws rather than
        /// returning null when a buffer is not a Polygon, so such a failure propagates out of
        /// MinSimplePolygon.
        /// </summary>
        static Polygon TryOffsetInThenOut(this Polygon pol, double Length, double scale)
        {
            var pin1 = pol.GetOffset(-scale * Length);
            if (pin1 != null)
            {
                var pout1 = pin1.GetOffset(scale * Length);
                if (pout1 != null && pout1.Area > pol.Area)
                {
                    return pout1;
                }
            }
            return null;
        }
        //Rotate
        public static Polygon MinRectangle(this Polygon pol)
        {
            // For each hull edge, all hull points are rotated by minus the angle GetAngleTo gives
            // for that edge, about its start point, and the axis-aligned extents of the rotated
            // points are recorded with the rotation. The box with the smallest area is then mapped
            // back with the inverse rotation.
            var ConvexHull = pol.ConvexHull();
            Polygon convex = ConvexHull as Polygon;
            var pts = convex.Coordinates();
            var Lines = convex.GetOutsideLines(1e-10).OrderBy(x => -x.Length).ToList();
            var OBBs = new List<KeyValuePair<Extents3d, Matrix3d>>();
            foreach (var L in Lines)
            {
                var E = new Extents3d();
                var mat = Matrix3d.Rotation(-L.StartPoint.GetAngleTo(L.EndPoint),
                    Vector3d.ZAxis,
                    L.StartPoint);
                // Every hull coordinate is added, including the repeated closing point, which does
                // not change the extents.
                foreach (var item in pts) E.AddPoint(item.TransformBy(mat));
                OBBs.Add(new KeyValuePair<Extents3d, Matrix3d>(E, mat));
            }
            var str = string.Join(",", OBBs.Select(x => x.Key.Area().ToString()+ " "+ x.Value.ToString()));
            // OrderBy is stable and the edges are sorted longest first, so among boxes of equal
            // area the one aligned to the longer edge wins. For example, areas 12, 10 and 10 pick
            // the first box of area 10.
            var OBB = OBBs.OrderBy(x => x.Key.Area()).FirstOrDefault();
            // The box corners are in the rotated frame; applying the inverse matrix puts them back
            // in the polygon's own orientation.
            var newpts = OBB.Key.CoordinatesFull().Transforms(OBB.Value.Inverse()).ToList();
            return newpts.ToPolygon();
        }

        /// <summary>
        /// Uses the same edge-aligned extents as MinRectangle, but on the input as given, with no
        /// hull computed. It keeps the box with the largest area instead of the smallest.
        /// </summary>
        public static Polygon MaxRectangle(this Polygon ConvexHull)
        {
            var pts = ConvexHull.Coordinates();
            var Lines = ConvexHull.GetOutsideLines(1e-10).OrderBy(x => -x.Length).ToList();
            var OBBs = new List<KeyValuePair<Extents3d, Matrix3d>>();
            foreach (var L in Lines)
            {
                var E = new Extents3d();
                var mat = Matrix3d.Rotation(-L.StartPoint.GetAngleTo(L.EndPoint),
                    Vector3d.ZAxis,
                    L.StartPoint);
                foreach (var item in pts) E.AddPoint(item.TransformBy(mat));
                OBBs.Add(new KeyValuePair<Extents3d, Matrix3d>(E, mat));
            }
            var str = string.Join(",", OBBs.Select(x => x.Key.Area().ToString() + " " + x.Value.ToString()));
            // Sorting by negative area puts the largest box first; ties keep the longest edge, as
            // in MinRectangle.
            var OBB = OBBs.OrderBy(x => -x.Key.Area()).FirstOrDefault();
            var newpts = OBB.Key.CoordinatesFull().Transforms(OBB.Value.Inverse()).ToList();
            return newpts.ToPolygon();
        }

        /// <summary>
        /// A positive offset grows the polygon and a negative one shrinks it; mitre joins keep
        /// corners sharp rather than rounded. Any result other than a single Polygon throws, for
        /// example a MultiPolygon when shrinking splits the shape.
        /// </summary>
        public static Polygon GetOffset(this Polygon pol, double offset)
        {
            var buffer_params = new BufferParameters()
            {
                EndCapStyle = EndCapStyle.Flat, //set the end cap style
                JoinStyle = JoinStyle.Mitre, //set the join style
            };
            var geo = BufferOp.Buffer(pol, offset, buffer_params);
            if (!(geo is Polygon)){
                throw new System.Exception("Cannot Get Buffer here: geo.GetType()=" + geo.GetType());
            }
            return geo as Polygon;
        }
        /// <summary>
        /// Same buffer as GetOffset, but a MultiPolygon result is reduced to its largest piece. For
        /// example, a shrink that splits a shape into parts of area 40 and 25 returns the part of
        /// area 40.
        /// </summary>
        public static Polygon GetFirstOffset(this Polygon pol, double offset)
        {
            var buffer_params = new BufferParameters()
            {
                EndCapStyle = EndCapStyle.Flat, //set the end cap style
                JoinStyle = JoinStyle.Mitre, //set the join style
            };
            var geo = BufferOp.Buffer(pol, offset, buffer_params);
            if (geo is Polygon) return geo as Polygon;
            if (geo is MultiPolygon) return (geo as MultiPolygon).ToPolygons().OrderBy(x => -x.Area).FirstOrDefault();
            throw new System.Exception("Cannot Get Buffer here: geo.GetType()=" + geo.GetType());
        }

        public static Point3dCollection GetConvexHull(this Point3dCollection pts)
        {

            // The collection is converted to a list and back, so the hull comes out in the same
            // point type as it went in.
            return GetConvexHull(pts.ToList()).ToCollection();
        }

        /// <summary>
        /// Builds a MultiPoint from each point's X and Y, with Z set to 0, and takes its hull. A
        /// polygonal hull's coordinates form a closed ring, so the first point repeats at the end.
        /// Collinear or single-point input gives a LineString or Point hull, with correspondingly
        /// fewer points.
        /// </summary>
        public static List<Point3d> GetConvexHull(this IEnumerable<Point3d> pts)
        {
            var geometryFactory = new GeometryFactory();

            var dotsArray = pts.Select(x => x.ToPoint()).ToArray();

            //create a multi point out of the given points
            var multiPointRandom = geometryFactory.CreateMultiPoint(dotsArray);
            // Normalize puts the points into NetTopologySuite's normal form; the hull itself does
            // not depend on the input order.
            multiPointRandom.Normalize();

            //create a convex hull around the set of points.
            var geomConvexHull = multiPointRandom.ConvexHull();
            return geomConvexHull.Coordinates.ToPoint3ds();
        }


        public static List<List<Point3d>> GetConvexHull(this IEnumerable<IEnumerable<Point3d>> ptss)
        {

            // One hull per point set, in input order.
            return ptss.Select(x => x.GetConvexHull()).ToList();

        }
        public static List<Point3d> Coordinates(this Polygon pol)
        {
          
            // Includes the exterior ring followed by any hole rings; a null polygon gives an empty
            // list.
            return pol==null?new List<Point3d>(): pol.Coordinates.ToPoint3ds();
        }


        public static List<Point3d> OutsideCoordinates(this Polygon pol)
        {
            
            // Only the exterior ring, whose last coordinate equals its first; a null polygon gives
            // an empty list.
            return pol == null ? new List<Point3d>(): pol.ExteriorRing.Coordinates.ToPoint3ds();
        }

        public static IEnumerable<Ln3d> GetOutsideLines(this Polygon pol,double Tolerance = 1e-10)
        {
            // The sequence is lazy, so each enumeration recomputes the coordinates. Because the
            // ring is closed, the last pair yields the closing edge.
            var coords = pol.OutsideCoordinates();
            
            if(coords.Count>1)
            for (int i = 0; i < coords.Count-1; i++)
            {
                // Segments with a 2D length at or below Tolerance are skipped, so repeated
                // vertices produce no zero-length edge.
                if (coords.GetDist2d(i,i+1) > Tolerance) yield return new Ln3d(coords[i], coords[i+1]);   
            }
        }

        public static Extents3d GetExtents3d(this Polygon pol)
        {
            // Hole vertices are included, but they lie inside the exterior, so the extents match
            // the exterior ring's.
            return pol.Coordinates().GetExtents3d();
        }


        //######################################## Polygon Transform ############
        /// <summary>
        /// Convert from NetTopologySuite.Geometries.Coordinate[] to List<Point3d>
        /// </summary>
        /// <param name="coords"></param>
        /// <returns></returns>
        public static List<Point3d> ToPoint3ds(this Coordinate[] coords) => coords.Select(x => x.ToPoint3d()).ToList();



        /// <summary>
        /// Convert from Point3d to NetTopologySuite.Geometries.Point
        /// </summary>
        /// <param name="pt"></param>
        /// <returns></returns>
        public static Point ToPoint(this Point3d pt)
        {
            // Z is forced to 0, so hull and point operations are purely 2D.
            return new Point(pt.X, pt.Y,0);
        }
        /// <summary>
        /// Convert from Point3d to NetTopologySuite.Geometries.Coordinate
        /// </summary>
        /// <param name="pt"></param>
        /// <returns></returns>
        public static Coordinate ToCoord(this Point3d pt)
        {
                      
            // Only X and Y are passed, so the coordinate carries no Z value; ToPoint3d maps that
            // missing Z back to 0.
            return new Coordinate(pt.X, pt.Y);
        }
        /// <summary>
        /// Convert from NetTopologySuite.Geometries.Coordinate to Point3d
        /// </summary>
        /// <param name="pt"></param>
        /// <returns></returns>
        public static Point3d ToPoint3d(this Coordinate pt)=> new Point3d(pt.X, pt.Y, double.IsNaN(pt.Z) ? 0 : pt.Z);
        /// <summary>
        /// Convert from NetTopologySuite.Geometries.Point to Point3d
        /// </summary>
        /// <param name="pt"></param>
        /// <returns></returns>
        public static Point3d ToPoint3d(this Point pt) => new Point3d(pt.X, pt.Y, 0);


        /// <summary>
        /// Convert from Extents3d to NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="e3d"></param>
        /// <returns></returns>
        public static Polygon ToPolygon(this Extents3d e3d)
        {
            var geometryFactory = new GeometryFactory();
            // CreatePolygon needs a ring whose first and last coordinates are equal; the corner
            // sequence from CoordinatesFull is used as the ring without being closed here.
            return geometryFactory.CreatePolygon(e3d.CoordinatesFull().Select(x => x.ToCoord()).ToArray());
        }
        /// <summary>
        /// Convert from Curve to NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="cv"></param>
        /// <returns></returns>
        public static Polygon ToPolygon(this Curve cv, double min_dist = -1, double min_number_edge = 10) => Curves.DividePts(cv, min_dist, min_number_edge).ToPolygon();
        /// <summary>
        /// Convert from Curve to Outside NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="cv"></param>
        /// <returns></returns>
        public static Polygon ToPolygonOutside(this Curve cv, int tol = 3) =>  Curves.ToPolylineOutside(cv,tol).ToPolygon();
        /// <summary>
        /// The outside and inside variants pass their tol to Curves before the result is turned
        /// into a polygon.
        /// </summary>
        public static Polygon ToPolygonInside(this Curve cv, int tol = 3) => Curves.ToPolylineInside(cv, tol).ToPolygon();

        /// <summary>
        /// Each curve uses ToPolygon's defaults, min_dist -1 and min_number_edge 10.
        /// </summary>
        public static List<Polygon> ToPolygons(this IEnumerable<Curve> cvs) => cvs.Select(x => x.ToPolygon()).ToList();

     


        /// <summary>
        /// Convert from List<Point3d> to NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="e3d"></param>
        /// <returns></returns>
        public static Polygon ToPolygon(this List<Point3d> e3d)
        {
            var geometryFactory = new GeometryFactory();
            // The first point is appended when the ring is not already closed, which modifies the
            // caller's list. For example, four square corners become five points. An empty list
            // throws on Last.
            if (e3d.Last().DistanceTo(e3d.First()) > 1e-20)
                e3d.Add(e3d.First());
            return geometryFactory.CreatePolygon(e3d.Select(x => x.ToCoord()).ToArray());
        }
        /// <summary>
        /// Convert from Point3dCollection to NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="e3d"></param>
        /// <returns></returns>
        public static Polygon ToPolygon(this Point3dCollection e3d) => e3d.ToList().ToPolygon();
        /// <summary>
        /// Merge two Extents3ds to NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="e3d"></param>
        /// <param name="e3dthat"></param>
        /// <returns></returns>
        public static Polygon ToPolygon(this Extents3d e3d, Extents3d e3dthat)
        {
            var pol = e3d.ToPolygon();
            var polthat = e3dthat.ToPolygon();
            // Two disjoint boxes union to a MultiPolygon, so the as-cast returns null in that
            // case.
            return pol.Union(polthat) as Polygon;
        }
        /// <summary>
        /// Polygon touches multipolygon
        /// </summary>
        /// <param name="pol"></param>
        /// <param name="pols"></param>
        /// <returns></returns>
        public static bool Touches(this Polygon pol, IEnumerable<Polygon> pols) => pols.Any(x => x.Touches(pol));

        /// <summary>
        /// Combine Extents3d into NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="e3d"></param>
        /// <param name="e3dthat"></param>
        /// <returns></returns>
        static Polygon CombinePolygon(this Extents3d e3d, IEnumerable<Extents3d> e3dthat)
        {
            // Boxes are merged in order into one running polygon. A box disjoint from the union
            // built so far is dropped even if a later box would connect it. For example, with A,
            // then C apart from A, then B bridging them, C is dropped and the result is A joined
            // with B.
            var pol = e3d.ToPolygon();
            foreach (var x in e3dthat)
            {
                var polx = x.ToPolygon();
                try
                {
                    // A union that does not stay one Polygon is logged and that extents box is
                    // left out. A TopologyException only logs, and that extents box is left out.
                    var u = pol.Union(polx);
                    if (u is Polygon up) pol = up;
                    else EDs.Princ("CombinePolygon: union type=" + u.GeometryType + "\n" + x);
                }
                catch (NetTopologySuite.Geometries.TopologyException ex)
                {
                    EDs.Princ("CombinePolygon: " + ex.Message + "\n" + x);
                }
            }
            return pol;
        }
        /// <summary>
        /// Combine Extents3d into List<Point3d>
        /// </summary>
        /// <param name="e3d"></param>
        /// <param name="e3dthat"></param>
        /// <returns></returns>
        public static List<Point3d> CombinePTS(this Extents3d e3d, IEnumerable<Extents3d> e3dthat)
        {
            // Coordinates of all rings are returned, so a union enclosing a hole lists the hole
            // ring's points after the exterior ring's.
            var pol = e3d.CombinePolygon(e3dthat);
            return pol.Coordinates.Select(x => x.ToPoint3d()).ToList();
        }

        /// <summary>
        /// Combine Extents3d into NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="e3d"></param>
        /// <param name="e3dthat"></param>
        /// <returns></returns>
        public static Polygon Combine(this Extents3d e3d, IEnumerable<Extents3d> e3dthat)
        {
            // Public entry point for the same ordered merge as CombinePolygon.
            return e3d.CombinePolygon(e3dthat);
        }
        //######################################## Polygon ############
        /// <summary>
        /// Convert from IEnumerable<Extents3d to  NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="e3dthat"></param>
        /// <returns></returns>
        public static List<Polygon> ConvertToPolygon(this IEnumerable<Extents3d> e3dthat)
        {
            // Each extents box becomes its own rectangle polygon; no union is done.
            return e3dthat.Select(x => x.ToPolygon()).ToList();
        }
        /// <summary>
        /// Convert from IEnumerable <List<Point3d>> to  NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="exds"></param>
        /// <returns></returns>
        public static List<Polygon> ConvertToPolygon(this IEnumerable<List<Point3d>> exds)
        {
            // ToPolygon closes each input list in place as it converts it.
            var pls = new List<Polygon>();
            foreach (var exd in exds)
                pls.Add(exd.ToPolygon());
            return pls;
        }
        /// <summary>
        /// Combine IEnumerable<List<Point3d>> to  NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="exds"></param>
        /// <returns></returns>
        public static List<Polygon> CombineToPolygon(this List<List<Point3d>> exds)
        {
            // Lists are closed and converted to polygons, then merged by CombineToPolygon.
            var pls = exds.ConvertToPolygon();
            return pls.CombineToPolygon();
        }
        /// <summary>
        /// Trace the outside boundaries of the combined curves
        /// </summary>
        /// <param name="straight_cvs"></param>
        /// <returns></returns>
        public static List<List<Point3d>> TraceOutside(this List<Curve> straight_cvs)
        {
            // Only exterior rings are returned, so holes left by the union are discarded.
            var cvs = straight_cvs.Select(x => x.Coordinates().ToList()).ToList();
            var pls = cvs.ConvertToPolygon().
                CombineToPolygon().Select(x => x.ExteriorRing.Coordinates.Select(x1 => x1.ToPoint3d()).ToList()).ToList();
            return pls;
        }

        /// <summary>
        /// Combine polygons to  NetTopologySuite.Geometries.Polygon
        /// </summary>
        /// <param name="exds"></param>
        /// <returns></returns>
        public static List<Polygon> CombineToPolygon(this List<Polygon> exds)
        {
            // Folds every usable polygon into one union and returns its separate parts. With zero
            // or one input the same list is returned untouched, even if that one item is null or
            // has no area.
            if (exds.Count > 1)
            {
                var pls = new List<Polygon>();
                var pls2 = new List<Polygon>();
                int n = 0;
                NetTopologySuite.Geometries.Geometry pl = null;
                foreach (var x in exds)
                {
                    // Null inputs and inputs whose area equals 0 within 0.00001 take no part in
                    // the union.
                    if (x == null || x.Area.Eq(0, 0.00001)) { continue; }
                    if (pl == null) { pl = x; }
                    else
                    {
                        try
                        {
                            pl = pl.Union(x);
                        }
                        catch (System.Exception ex)
                        {
                            // n counts only the non-first inputs that reached a union, so the
                            // logged index is the position among those. The failing input is left
                            // out of the result.
                            EDs.Princ("CombineToPolygon fail: at n=" + n + "/" + exds.Count + " " + ex.Message +
                                "\n" +
                                            x.Area + "\n" +
                                            x.Coordinates.ToString(" ", c => c.X + "," + c.Y)
                                );
                            pls2.Add(x);
                        }
                        n = n + 1;
                    }

                }
                // When every input was skipped, pl stays null and an empty list is returned.
                if (pl != null)
                {
                    // A Polygon is returned as one item and a MultiPolygon as its parts; any other
                    // geometry type is written out and dropped.
                    if (pl is Polygon) pls.Add(pl as Polygon);
                    else if (pl is MultiPolygon mpl)
                    {
                        foreach (var a in mpl)
                        {
                            if (a is Polygon pla) pls.Add(pla);
                            else EDs.WriteLine("CombineToPolygon: a.GeometryType=" + a.GeometryType);
                        }
                    }
                    else EDs.WriteLine("CombineToPolygon: pl.GeometryType=" + pl.GeometryType);
                }
                return pls;
            }
            else return exds;
        }
        /// <summary>
        /// Before writing, vertices closer than 0.00001 are merged and vertices within 0.0001 of
        /// straight are removed.
        /// </summary>
        public static ObjectId ToDatabase(this NetTopologySuite.Geometries.Polygon exds, Transaction tr = null, BlockTableRecord btr = null)
            =>ToPolyline(exds, 0.00001, 0.0001).ToDatabase(tr,btr);
        /// <summary>
        /// Same thresholds as the single-polygon version, applied to each polygon.
        /// </summary>
        public static ObjectIdCollection ToDatabase(this List<Polygon> exds,Transaction tr,BlockTableRecord btr)
                    => exds.Select(x=>x.ToPolyline(0.00001, 0.0001)).ToDatabase(tr,btr);
        /// <summary>
        /// Two passes. The first keeps the running union only while it stays a single Polygon and
        /// defers every input that would split it or that throws. The second retries the deferred
        /// inputs against the final union, so with A, then C apart from A, then B bridging them, C
        /// joins in the second pass. An empty list throws and a one-item list is returned as is.
        /// </summary>
        public static List<Polygon> CombineToPolygonOld(this List<Polygon> exds)
        {
            if (exds.Count == 0) throw new System.Exception("CombineToPolygon: exds.count=0");
            if (exds.Count == 1) return exds;
            var pls = new List<Polygon>();
            var pls2 = new List<Polygon>();
            int n = 0;
            Polygon pl = null;
            foreach (var x in exds)
            {
                if (x == null || x.Area.Eq(0, 0.00001)) { continue; }
                if (pl == null) { pl = x; }
                else
                {
                    try
                    {
                        Polygon pl1 = pl.Copy() as Polygon;
                        if (pl1 != null)
                        {
                            // The union is computed on a copy so a failure leaves pl as it was. A
                            // result that is not a Polygon is logged and the input is added to
                            // pls2 for the second pass.
                            var p1 = pl1.Union(x);
                            if (p1 is Polygon)
                            {
                                pl1 = pl1.Union(x) as Polygon;
                                if (pl1 != null) pl = pl1;
                                else
                                {
                                    pls2.Add(x);
                                    EDs.Princ("pl1=null");
                                }
                            }
                            else { pls2.Add(x); EDs.Princ("p1type=" + p1.GeometryType); }
                        }
                        else
                        {
                            EDs.Princ("pl type=" + pl.GeometryType);
                        }

                    }
                    catch (System.Exception ex)
                    {
                        EDs.Princ("CombineToPolygon fail: at n=" + n + "/" + exds.Count + " " + ex.Message +
                            "\n" +
                                        x.Area + "\n" +
                                        x.Coordinates.ToString(" ", c => c.X + "," + c.Y)
                            );
                        pls2.Add(x);
                    }
                    n = n + 1;
                }

            }
            if (pl != null)
            {
                foreach (var x in pls2)
                {
                    // Null entries are skipped in the second pass without a log.
                    if (x == null) { }
                    else
                    {
                        try
                        {
                            var pl1 = pl.Copy() as Polygon;
                            if (pl1 != null)
                            {
                                // A deferred input that still does not merge into one Polygon is
                                // returned as a separate item.
                                pl1 = pl1.Union(x) as Polygon;
                                if (pl1 != null) pl = pl1;
                                else { pls.Add(x); EDs.Princ("pl1=null"); }
                            }
                            else
                            {
                                EDs.Princ("pl type=" + pl.GeometryType);
                            }

                        }
                        catch (System.Exception ex)
                        {
                            EDs.Princ("CombineToPolygon Add Second: " + ex.Message +
                                                "\n" +
                                                x.Coordinates.ToString(" ", c => c.X + "," + c.Y)
                                                );
                            pls.Add(x);
                        }
                        n = n + 1;
                    }
                }
            }
            else EDs.Princ("pl=null");
            // The merged polygon is added last, after any inputs that could not be joined.
            if (pl != null) pls.Add(pl);
            return pls;
        }
        public static List<Point3dCollection> ConvertToPoint3dCollection(this List<Polygon> pls)
        {
            // Coordinates of every ring, holes included, go into each collection.
            return pls.Select(x =>
            x.Coordinates.Select(x1 => x1.ToPoint3d()).ToCollection()).ToList();
        }

        /// <summary>
        /// Convert from NetTopologySuite.Geometries.Polygon to Polyline
        /// </summary>
        /// <param name="pl"></param>
        /// <param name="duplicate"></param>
        /// <param name="straight"></param>
        /// <returns></returns>
        public static Polyline ToPolyline(this NetTopologySuite.Geometries.Polygon pl, double duplicate = 1e-5, double straight = 1e-4)
        {
            // Duplicate and near-straight vertices of the exterior ring are removed before the
            // polyline is built; holes are not included.
            return StraightPoints(pl, duplicate, straight).ToPolyline(true);
        }
        public static List<Point3d> StraightPoints(this NetTopologySuite.Geometries.Polygon pl, double duplicate = 1e-5, double straight = 1e-4)
        {
            return StraightPoints(pl.OutsideCoordinates(), duplicate, straight);
        }
        public static List<Point3d> StraightPoints(this List<Point3d> pts, double duplicate = 1e-5, double straight = 1e-4)
        {
            // A threshold at or below 1e-10 disables its step. For example, duplicate 0 with
            // straight 1e-4 only removes straight vertices. When both steps run, duplicates are
            // removed first.
            if (duplicate > 1e-10 && straight > 1e-10) return pts.RemoveDuplicate(duplicate).RemoveStraight(straight);
            else if (duplicate > 1e-10) return pts.RemoveDuplicate(duplicate);
            else if (straight > 1e-10) return pts.RemoveStraight(straight);
            else return pts;
        }

        /// <summary>
        /// Convert from NetTopologySuite.Geometries.Polygon to Region
        /// </summary>
        /// <param name="pol"></param>
        /// <returns></returns>
        public static Region ToRegion(this NetTopologySuite.Geometries.Polygon pol)
        {
            // The exterior ring becomes a region and each hole region is subtracted from it. When
            // the exterior region is null, holes are not processed and null is returned.
            if (pol == null) return null;
            Region reg = pol.ExteriorRing.Coordinates.ToPoint3ds().ToRegion();
            if (reg != null)
                foreach (LinearRing hole in pol.Holes)
                {
                    Region hreg = hole.Coordinates.ToPoint3ds().ToRegion();
                    if (hreg != null) reg.Subtract(hreg);
                }
            return reg;
        }
        /// <summary>
        /// Convert from NetTopologySuite.Geometries.Polygon to Polyline Collection
        /// </summary>
        /// <param name="pol"></param>
        /// <returns></returns>
        public static List<Polyline> ToPolylineCollection(this NetTopologySuite.Geometries.Polygon pol)
        {
            // The exterior polyline comes first, then one polyline per hole in ring order. Null
            // polylines are skipped, so a list position does not always match a ring.
            var re = new List<Polyline>();
            var outp = pol.ExteriorRing.Coordinates.ToPoint3ds().ToPolyline(true);
            if (outp != null)
            {
                // The colour is set only when EDs.isDeveloper is true, with different indexes for
                // the exterior ring and the holes.
                if (EDs.isDeveloper) outp.ColorIndex = 11;
                re.Add(outp);
            }
            foreach (LinearRing hole in pol.Holes)
            {
                var hp=hole.Coordinates.ToPoint3ds().ToPolyline(true);
                if (hp != null)
                {
                    if (EDs.isDeveloper) hp.ColorIndex = 30;
                    re.Add(hp);
                }
                
            }
            return re;
        }

    }
}
