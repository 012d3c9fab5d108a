/*
 * Estimates the elevation of a plan point from a set of 3D points, which come straight from a
 * Point3dCollection or are gathered from drawing objects by TriangulationExtensions.GetPositions.
 * Every constructor stores the points and then runs Calculate, which builds a Delaunay
 * triangulation and keeps each triangle plus its three edges in parallel lists. GetZ checks in
 * order: a nearby source point, then a containing triangle, then the best-fitting edge. Outside is
 * read only by GetZ, so it can be set after construction and changes every later lookup. Small
 * extensions convert between AutoCAD and NetTopologySuite point types.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using lorlaVik.AutoCad;
using lorlaVik.AutoCad.BaseObject;

using NetTopologySuite.Geometries;
using NetTopologySuite.Triangulate;

using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.Triangulate {

    public class Triangulator {

        /// <summary>
        /// Filled only by Calculate; GetZ searches it in list order and uses the first triangle
        /// that contains the point.
        /// </summary>
        public List<Triangle> Triangles = new List<Triangle>();
        public List<Point3d> PTS = new List<Point3d>();
        List<ObjectId> IDS = new List<ObjectId>();
        List<Ln3d> LNS = new List<Ln3d>();
        /// <summary>
        /// Flattened copies of the LNS edges, stored at the same index, so that
        /// LNS[LNS2d.IndexOf(edge)] gives the 3D edge for a 2D edge chosen in GetZ.
        /// </summary>
        List<Ln3d> LNS2d = new List<Ln3d>();
        List<Ln3d> LNS3d = new List<Ln3d>();
        public bool Outside {get;set;} = false;
        public Triangulator(Point3dCollection ids, string str = "") {
            PTS = ids.ToList();
            Calculate();
        }
        public Triangulator(ObjectIdCollection ids, string str = "") {
            PTS = TriangulationExtensions.GetPositions(ids, ref IDS, true, str);
            Calculate();
        }
        public Triangulator(DBObjectCollection dbs, string str = "") {
            PTS = TriangulationExtensions.GetPositions(dbs, ref IDS, true, str);
            Calculate();
        }
        public Triangulator(DBObject dbs, string str = "") {
            PTS = TriangulationExtensions.GetPositions(dbs, ref IDS, true, str);
            Calculate();
        }
        /// <summary>
        /// Every triangle adds exactly three entries to each edge list in the same order, which
        /// keeps the lists index-aligned.
        /// </summary>
        void Calculate() {
            ConformingDelaunayTriangulationBuilder builder = new ConformingDelaunayTriangulationBuilder();
            builder.SetSites(new MultiPoint(PTS.Select(x => x.ToPoint()).ToArray()));
            GeometryCollection triangles = builder.GetTriangles(new GeometryFactory());
            foreach (Polygon item in triangles) {
                Coordinate[] coord = item.Coordinates;
                // The coordinates of a triangle polygon form a closed ring, so only the first
                // three are used.
                if (coord.Length < 3) continue;
                Triangle tri = new Triangle(coord[0], coord[1], coord[2]);
                Triangles.Add(tri);
                LNS.Add(new Ln3d(coord[0].ToPoint3d(), coord[1].ToPoint3d()));
                LNS.Add(new Ln3d(coord[1].ToPoint3d(), coord[2].ToPoint3d()));
                LNS.Add(new Ln3d(coord[2].ToPoint3d(), coord[0].ToPoint3d()));
                LNS2d.Add(new Ln3d(coord[0].ToPoint3d().NoZ(), coord[1].ToPoint3d().NoZ()));
                LNS2d.Add(new Ln3d(coord[1].ToPoint3d().NoZ(), coord[2].ToPoint3d().NoZ()));
                LNS2d.Add(new Ln3d(coord[2].ToPoint3d().NoZ(), coord[0].ToPoint3d().NoZ()));
                LNS3d.Add(new Ln3d(coord[0].ToPoint3d().NoZ(), coord[1].ToPoint3d().NoZ()));
                LNS3d.Add(new Ln3d(coord[1].ToPoint3d().NoZ(), coord[2].ToPoint3d().NoZ()));
                LNS3d.Add(new Ln3d(coord[2].ToPoint3d().NoZ(), coord[0].ToPoint3d().NoZ()));
            }
        }
        /// <summary>
        /// Same lookup as GetZ, but the matched triangle or edge and the computed point are thrown
        /// away.
        /// </summary>
        public double Z(Point3d pt, double def, double mindist = 0.045) {
            object ret = null; Point3d p0 = Point3d.Origin;
            return GetZ(pt, def, ref ret, ref p0, mindist);
        }
        public double GetZ(Point3d pt, double def, ref object retobj, ref Point3d retpt, double mindist = 0.045) {
            // The checks run in order. With no points the default comes back. With a single point
            // the default comes back unless that point lies within mindist in plan, in which case
            // the next check returns its Z.
            if (PTS.Count == 0) return def;
            else if (PTS.Count == 1 && PTS[0].Dist2d(pt) > mindist) return def;
            else if (PTS.Any(x => x.Dist2d(pt) < mindist)) return PTS.FirstOrDefault(x => x.Dist2d(pt) < mindist).Z;
            else {
                // Setting Outside skips the triangle test, so the result comes from the edge
                // fallback.
                if (Triangles.Count > 0 && !Outside) {
                    // The closing vertex is passed again so that the containment test sees a
                    // closed triangle.
                    Triangle trl = Triangles.FirstOrDefault(x => pt.Inside(x.P0.ToPoint3d(), x.P1.ToPoint3d(), x.P2.ToPoint3d(), x.P0.ToPoint3d()));
                    if (trl is not null) {
                        retobj = trl;
                        return trl.InterpolateZ(pt.ToCoord());
                    }
                }
                if (LNS2d.Count > 0) {
                    // Edges are ranked by the smallest plan distance from the point to their
                    // start, end or midpoint.
                    var ll0 = LNS2d.OrderBy(x => Maths.Min(x.StartPoint.Dist2d(pt), x.EndPoint.Dist2d(pt), x.MidPoint.Dist2d(pt)));
                    if (ll0.Count() > 0) {
                        // Prefers the nearest edge that the point projects onto. If there is none,
                        // the edge with the closest midpoint is used.
                        Ln3d ll = ll0.FirstOrDefault(x => pt.Project2dInsideP(x.StartPoint, x.EndPoint, Outside)) ?? ll0.OrderBy(x => x.MidPoint.Dist2d(pt)).FirstOrDefault();
                        if (ll is not null) {
                            retobj = ll;
                            Ln3d ll3 = LNS[LNS2d.IndexOf(ll)];
                            Point3d pp;
                            if (pt.Project2d(ll.StartPoint, ll.EndPoint, out pp, Outside)) {
                                if (Outside) {
                                    // Each branch places retpt on the 3D edge at a plan distance
                                    // from one end of that edge, so the returned Z follows the
                                    // edge slope, including past its ends.
                                    if (pp.Inside(ll.StartPoint, ll.EndPoint, mindist * 0.5)) retpt = (ll3.StartPoint + ll3.StartPoint.GetVectorTo(ll3.EndPoint) * pp.Dist2d(ll.StartPoint) / ll.Length);
                                    else if (pp.Dist2d(ll3.StartPoint) < pp.Dist2d(ll3.EndPoint) - mindist) retpt = (ll3.EndPoint - ll3.StartPoint.GetVectorTo(ll3.EndPoint) * pp.Dist2d(ll.EndPoint) / ll.Length);
                                    else retpt = (ll3.StartPoint - ll3.EndPoint.GetVectorTo(ll3.StartPoint) * pp.Dist2d(ll.StartPoint) / ll.Length);
                                    return retpt.Z;
                                } else {
                                    // Interpolates along the 3D edge by the plan fraction.
                                    // Example: an edge from Z 10 to Z 20 that is 10 long in plan,
                                    // with the projection 4 from the start, gives a fraction of
                                    // 0.4 and Z 14.
                                    retpt = (ll3.StartPoint + ll3.StartPoint.GetVectorTo(ll3.EndPoint) * pp.Dist2d(ll.StartPoint) / ll.StartPoint.Dist2d(ll.EndPoint));
                                    return retpt.Z;
                                }
                            } else {
                                // When the projection fails, the nearest point on the 3D edge
                                // supplies the Z.
                                retpt = pt.Near(ll3.StartPoint, ll3.EndPoint);
                                return retpt.Z;
                            }
                        }
                    }
                }
                // Also reached when a triangle search fails and there are no edges.
                return def;
            }
        }
    }
    public static class TriangulatorExtentsions {
        /// <summary>
        /// Takes the smallest plan distance to the three sides, counting only sides for which
        /// Intersect2dExtension.Dist2d returns true. If no side qualifies, the result is
        /// double.MaxValue.
        /// </summary>
        public static double Dist2d(this Triangle tr, Point3d pt){
            double Dist2d = double.MaxValue;
            double currdist = 0;
            if (Intersect2dExtension.Dist2d(pt, tr.P0.ToPoint3d(), tr.P1.ToPoint3d(), out currdist))
                Dist2d = System.Math.Min(Dist2d, currdist);
            if (Intersect2dExtension.Dist2d(pt, tr.P1.ToPoint3d(), tr.P2.ToPoint3d(), out currdist))
                Dist2d = System.Math.Min(Dist2d, currdist);
            if (Intersect2dExtension.Dist2d(pt, tr.P2.ToPoint3d(), tr.P0.ToPoint3d(), out currdist))
                Dist2d = System.Math.Min(Dist2d, currdist);
            return Dist2d;
        }
        public static Point ToPoint(this Point3d pt) { return new Point(pt.X, pt.Y, pt.Z); }
        public static Point3d ToPoint3d(this Point pt) { return new Point3d(pt.X, pt.Y, pt.Z); }
        public static Point ToPoint(this Coordinate pt) { return new Point(pt.X, pt.Y, pt.Z); }
        public static Coordinate ToCoordinate(this Point pt) {
            // The two-argument Coordinate constructor makes a point without Z, so Z is assigned
            // afterwards.
            Coordinate cd = new Coordinate(pt.X, pt.Y); cd.Z = pt.Z; return cd;
        }
    }
}
