/*
 * Extension methods for AutoCAD curves and database objects that compare curves, split and trim
 * them, rebuild polylines and find reference points. Most methods ask the live curve for geometry
 * (closest point, parameter, offsets, intersections) and then apply their own tolerances.
 * Splitting is done in one place: BreakInSets first extends near-miss ends with TryExtend, then
 * cuts every curve at its intersections through BreakByPoints. The trim, offset and fit methods
 * chain in a fixed order: OffsetToPoint, then FitInBoundary, then FirstTrimCurveOutside, then
 * TryExtendToBoundary. No state is shared between calls, but several methods change the curves
 * passed to them in place (TryExtend, ReverseFollow, TryExtendToBoundary, ExtendInside).
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad.ObjectExtents;
using lorlaVik.Triangulate;
using NetTopologySuite.Geometries;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Security;
using Triangle = NetTopologySuite.Geometries.Triangle;

namespace lorlaVik.AutoCad
{
    public static class CurveExtensions
    {
        /// <summary>
        /// When the shared Inside helper reports p2 inside p1 and p3 within 1e-10, no arc is built
        /// and null is returned. Otherwise the three-point geometric arc becomes a database entity,
        /// and the "as Arc" cast also yields null if the result is not an Arc.
        /// </summary>
        public static Arc NewArc(this Point3d p1, Point3d p2, Point3d p3) => GeometryExtensions.Inside(p2, p1, p3, 1e-10) ? null : Curve.CreateFromGeCurve(new CircularArc3d(p1, p2, p3)) as Arc;
        /// <summary>
        /// Removes curves that lie on an earlier kept curve. Each pair (i, j) with i &lt; j is
        /// checked, and any later curve that passes the CanIntersectsWith prefilter and lies on
        /// curve i within tol is marked. Marked curves are skipped as later references. Example:
        /// three identical lines A, B, C; i=0 marks B and C, i=1 is skipped, and the result is [A].
        /// </summary>
        public static List<T> OverKill<T>(this IEnumerable<T> cvs, double tol = 1e-3) where T : Curve
        {
            var copiedList = new List<T>();
            // The sequence is counted and indexed again on every pass, so it must give back the
            // same items in the same order each time it is enumerated.
            if (cvs.Count() > 1)
            {
                for (int i = 0; i < cvs.Count() - 1; i++)
                {
                    var line1 = cvs.ElementAt(i);
                    if (copiedList.Contains(line1)) { continue; }
                    for (int j = i + 1; j < cvs.Count(); j++)
                    {
                        var line2 = cvs.ElementAt(j);
                        if (copiedList.Contains(line2))
                        { continue; }
                        if (Curves.CanIntersectsWith(line1, line2, 0.51) && line2.IsLieOn(line1, tol))
                            copiedList.Add(line2);
                    }
                }
            }
            // Except compares by default equality and also drops repeated references, so the
            // survivors come back once each, in input order.
            return cvs.Except(copiedList).ToList();
        }
        /// <summary>
        /// Tests whether cv runs along othercv within tol. Circles must match in centre and radius.
        /// Any other curve is first sampled at its start, end and midpoint against othercv.
        /// Polyline types then get denser sampling.
        /// </summary>
        public static bool IsLieOn(this Curve cv, Curve othercv, double tol = 0.001)
        {
            if (cv is Circle cir1 && othercv is Circle cir)
                return Point3dExtensions.Dist2d(cir1.Center, cir.Center) < tol && cir1.Radius.Eq(cir.Radius, tol);

            // Only one side is a circle here, because the both-circles case returned above; a
            // circle never lies on a non-circle.
            if ((cv is Circle)|| (othercv is Circle)) return false;
            if(cv is Arc)
            {
                // An arc is compared only with a curve of exactly the same runtime type, so an arc
                // never matches a line or polyline.
                if (othercv.GetType() != cv.GetType()) return false;
            }
            // The empty branch means all three samples passed; any sample farther than tol rejects
            // the pair at once.
            if (cv.StartPoint.MinDist(othercv) <= tol &&
                    cv.EndPoint.MinDist(othercv) <= tol &&
                    cv.MidPoint().MinDist(othercv) <= tol)
            { }
            else
                return false;

            // A line that is straight and passes the three-sample test cannot stray from othercv
            // between the samples, so no more checks are made.
            if (cv is Line) return true;

            if (cv is Polyline
                || cv is Polyline2d
                || cv is Polyline3d)
            {
                // Samples each integer parameter and each half step for every segment. Example: an
                // open three-vertex polyline with parameters 0 to 2 is tested at 0, 0.5, 1 and
                // 1.5. The end parameter itself was already covered by the endpoint test.
                double minpr = cv.GetParameterAtPoint(cv.StartPoint);
                double maxpr = cv.EndParam;
                for (int i = (int)Math.Floor(minpr); i < maxpr; i++)
                {
                    if (cv.GetPointAtParameter(i).MinDist(othercv) > tol)
                        return false;
                    if (cv.GetPointAtParameter(0.5 + i).MinDist(othercv) > tol)
                        return false;
                }
                return true;
            }
            return false;
        }
        public static Vector3d FirstVector(this Curve cv) => cv.GetFirstDerivative(cv.StartPoint);
        public static Vector3d LastVector(this Curve cv) => cv.GetFirstDerivative(cv.EndPoint);
        /// <summary>
        /// A step of one first-derivative length from the start is measured against the curve. If
        /// it lands more than 1e-3 off the curve the derivative is returned unchanged; otherwise it
        /// is turned by π. LastVectorInside applies the same rule at the end point.
        /// </summary>
        public static Vector3d FirstVectorInside(this Curve cv) => cv.MinDist(cv.StartPoint + cv.GetFirstDerivative(cv.StartPoint)) > 1e-3 ? cv.GetFirstDerivative(cv.StartPoint) : cv.GetFirstDerivative(cv.StartPoint).RotateBy(Math.PI);
        public static Vector3d LastVectorInside(this Curve cv) => cv.MinDist(cv.EndPoint + cv.GetFirstDerivative(cv.EndPoint)) > 1e-3 ? cv.GetFirstDerivative(cv.EndPoint) : cv.GetFirstDerivative(cv.EndPoint).RotateBy(Math.PI);
        /// <summary>
        /// Copies, by reflection, every public instance property that is readable and writable on
        /// both objects and has the same name and type. Point3d-typed properties are skipped by
        /// type name. A setter that throws TargetInvocationException only prints its inner message,
        /// so the remaining properties are still copied. Other exception types propagate.
        /// </summary>
        public static void CopyTo(this DBObject source, DBObject target)
        {
            PropertyInfo[] sourcePropertyInfo = source.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public);
            PropertyInfo[] targetPropertyInfo = target.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public);
            foreach (var pi in sourcePropertyInfo)
            {
                var tpi = targetPropertyInfo.FirstOrDefault(p => p.Name == pi.Name && p.PropertyType == pi.PropertyType && p.CanRead && p.CanWrite);
                if (pi.CanRead && pi.CanWrite && pi.PropertyType.Name != "Point3d" && tpi != null)
                {
                    try
                    {
                        tpi.SetValue(target, pi.GetValue(source, null), null);
                    }
                    catch (TargetInvocationException ti)
                    {

                        ti.InnerException.Message.Princ();
                    }
                }
            }
        }
        /// <summary>
        /// offset curve to left and right with the same offset length
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="offset"></param>
        /// <returns></returns>
        public static List<Curve> GetTwoOffset(this Curve cv, double offset)
        {
            // Both sides are offset by the same distance. The results are merged into the first
            // collection, with the positive-offset curves listed first.
            DBObjectCollection o1 = cv.GetOffsetCurves(offset);
            DBObjectCollection o2 = cv.GetOffsetCurves(-offset);
            foreach (DBObject d in o2)
                o1.Add(d);
            return o1.ToList<Curve>();
        }
        /// <summary>
        /// convert curve to a polyline with start and end point of the curve
        /// </summary>
        /// <param name="_ln"></param>
        /// <returns></returns>
        public static Polyline ToPolyline2Point(this Curve _ln, Curve c0=null)
        {
            // Geometry always comes from _ln, while layer, linetype, lineweight, scale and colour
            // come from c0 when it is given. Only the two end points are used, so any curvature or
            // intermediate vertices are dropped.
            var c = c0 ?? _ln;
            Polyline res = Curves.FromVertexs(_ln.StartPoint, _ln.EndPoint);
            res.Layer = c.Layer;
            res.SetLinetype(c.Linetype);
            res.LineWeight = c.LineWeight;
            res.LinetypeScale = c.LinetypeScale;
            // The colour is copied only when the index is in 0..256, the ACI range that includes
            // ByBlock (0) and ByLayer (256).
            if (c.ColorIndex >= 0 && c.ColorIndex <= 256)
                res.ColorIndex = c.ColorIndex;
            return res;
        }
        /// <summary>
        /// Starts from true and ANDs one test for each requested flag, so an empty cm returns true.
        /// Points are compared at a fixed 1e-6 and only Length uses tol. With Reverse, each end may
        /// match either end of thatcv on its own, so both ends can match the same point.
        /// </summary>
        public static bool Eq(this Curve cv, Curve thatcv, double tol = 1e-3, params CurveMatch[] cm)
        {
            bool res = true;
            if (cm.Contains(CurveMatch.Start))
                res = res && (cm.Contains(CurveMatch.Reverse) ?
                    (cv.StartPoint.Eq(thatcv.EndPoint, 1e-6) || cv.StartPoint.Eq(thatcv.StartPoint, 1e-6)) :
                     cv.StartPoint.Eq(thatcv.StartPoint, 1e-6));
            if (cm.Contains(CurveMatch.End))
                res = res && (cm.Contains(CurveMatch.Reverse) ?
                   (cv.EndPoint.Eq(thatcv.StartPoint, 1e-6) || cv.EndPoint.Eq(thatcv.EndPoint, 1e-6)) :
                   cv.EndPoint.Eq(thatcv.EndPoint, 1e-6));
            if (cm.Contains(CurveMatch.Mid))
                res = res && cv.MidPoint().Eq(thatcv.MidPoint(), 1e-6);
            if (cm.Contains(CurveMatch.Length))
                res = res && cv.Length().Eq(thatcv.Length(), tol);
            return res;
        }
        /// <summary>
        /// check is part of curve is under override with another curve
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="thatcv"></param>
        /// <param name="tol"></param>
        /// <param name="delta"></param>
        /// <returns></returns>
        public static bool IsOverrideTo(this Curve cv, Curve thatcv, double tol = 1e-3, double delta = 1e-2)
        {
            foreach (Point3d pt in cv.Coordinates())
            {
                double d = thatcv.MinDist(pt);
                if (d.Eq(0, tol))
                {
                    double pr = cv.GetDistAtPoint(cv.GetClosestPointTo(pt, false));
                    // Near the start of cv the step goes forward; elsewhere it goes backward, so
                    // the probe stays inside the curve's length.
                    pr = (pr.Eq(0, delta + 1e-5)) ? pr + delta : pr - delta;
                    Point3d pt1 = cv.GetPointAtDist(pr);
                    double d1 = thatcv.MinDist(pt1);
                    if (d1.Eq(0, tol))
                        return true;
                }
            }
            return false;
        }
        /// <summary>
        /// check is part of curve is under override with another curve in 2 ways
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="thatcv"></param>
        /// <param name="tol"></param>
        /// <param name="delta"></param>
        /// <returns></returns>
        public static bool IsOverride2WaysTo(this Curve cv, Curve thatcv, double tol = 1e-3, double delta = 1e-2)
        {
            // The reverse check is needed when thatcv lies wholly within cv. Example: cv
            // (0,0)-(10,0) and thatcv (3,0)-(7,0); no vertex of cv touches thatcv, but (3,0) of
            // thatcv touches cv.
            if (cv.IsOverrideTo(thatcv, tol, delta))
                return true;
            return thatcv.IsOverrideTo(cv, tol, delta);
        }
        /// <summary>
        /// Projects both ends of cv onto cvFollow and compares their distances along it. If the
        /// start projects farther along, cv is reversed in place to run the same way as cvFollow
        /// and true is returned.
        /// </summary>
        public static bool ReverseFollow(this Curve cv, Curve cvFollow)
        {
            double pr0 = cvFollow.GetDistAtPoint(
                cvFollow.GetClosestPointTo(cv.StartPoint, false));
            double pr1 = cvFollow.GetDistAtPoint(
                cvFollow.GetClosestPointTo(cv.EndPoint, false));
            if (pr0 > pr1)
            {
                cv.ReverseCurve();
                return true;
            }
            return false;
        }
        /// <summary>
        /// Explodes cv0 and rejoins its pieces into 2D polylines. A continuing piece of the same
        /// type whose far end lies on the extension of the previous piece stretches the last
        /// segment instead of adding a vertex, so collinear runs become one segment. Closed or
        /// zero-length pieces are passed through unchanged. Fewer than two pieces gives null.
        /// </summary>
        public static Curve RemoveStraight(this Curve cv0, double tol = 1e-3)
        {
            var curves = cv0.Explode<Curve>(null);
            DBObjectCollection dbs = new DBObjectCollection();
            if (curves.Count < 2) return null;
            bool abort = false;
            while (!abort && curves.Count > 0)
            {
                int count = 0; //count curves connected to start point
                int countnull = 0; //count null curves
                int firstindex = -1; //first index has value for start curve
                //check start curve
                for (int i = 0; i < curves.Count; i++)
                {
                    var cv = curves[i];
                    // Null entries stay in the list and are counted, so the chaining loops below
                    // stop once only nulls remain.
                    if (cv == null)
                    {
                        countnull++;
                        continue;
                    }
                    // Closed or degenerate pieces cannot be chained by their ends. They go
                    // straight to the output, and i is stepped back because Remove shifts the
                    // later items down.
                    if (cv.Closed || cv.StartPoint.DistanceTo(cv.EndPoint) < tol)
                    {
                        dbs.Add(cv);
                        curves.Remove(cv);
                        i--;
                        continue;
                    }
                    count++;
                    if (firstindex == -1)
                        firstindex = i;
                }
                if (firstindex >= 0)
                {
                    var firstcurve = curves[firstindex];
                    var pl = new Polyline();
                    if (cv0.XData != null)
                        pl.XData = cv0.XData;
                    if (cv0.LayerId != ObjectId.Null)
                        pl.LayerId = cv0.LayerId;
                    // The first segment takes the arc's bulge on its first vertex, because a bulge
                    // belongs to the segment that starts at that vertex.
                    pl.AddVertexAt(pl.NumberOfVertices, firstcurve.StartPoint.To2d(),
                        firstcurve is Arc ? ((Arc)firstcurve).GetArcBulge() : 0, 0, 0);
                    pl.AddVertexAt(pl.NumberOfVertices, firstcurve.EndPoint.To2d(), 0, 0, 0);
                    curves.Remove(firstcurve);
                    Point3d endPoint = firstcurve.EndPoint;
                    Curve lastcv = firstcurve;
                    // minchange holds the count from the previous pass, so the loop goes on only
                    // while each pass attaches one more piece; a pass with no connecting piece
                    // ends it.
                    int minchange = curves.Count + 1;
                    while (curves.Count > countnull && curves.Count < minchange)
                    {
                        minchange = curves.Count;
                        // The break after Remove is required, because changing a List during
                        // foreach would throw on the next MoveNext.
                        foreach (Curve curve in curves)
                        {
                            if (curve.StartPoint.Equal(endPoint, tol) ||
                                curve.EndPoint.Equal(endPoint, tol))
                            {
                                Point3d other = endPoint.Far(curve.StartPoint, curve.EndPoint);
                                // The end of curve away from endPoint is tested against the
                                // extended previous piece with a 1e-5 tolerance.
                                if (lastcv.MinDist(other, true).Eq(0, 1e-5)
                                    && lastcv.GetType() == curve.GetType())
                                {
                                    pl.TryExtend(other);
                                }
                                else
                                {
                                    // The flag tells BulgeFromCurve whether the piece is walked
                                    // from its end to its start, so the bulge sign follows the
                                    // polyline's direction. It is written to the current last
                                    // vertex before the new vertex is added.
                                    double b0 = curve.BulgeFromCurve(curve.EndPoint.Equal(endPoint, tol));
                                    if (b0 != 0)
                                        pl.SetBulgeAt(pl.NumberOfVertices - 1, b0);
                                    pl.AddVertexAt(pl.NumberOfVertices, other.To2d(), 0, 0, 0);
                                }
                                curves.Remove(curve);
                                endPoint = other;
                                lastcv = curve;
                                break;
                            }
                        }
                    }
                    // Reversing makes the first piece's original start the open end, so a second
                    // chaining pass can grow the polyline backwards. lastcv becomes a reversed
                    // clone so the collinearity test looks in the matching direction.
                    pl.ReverseCurve();
                    endPoint = pl.EndPoint;
                    lastcv = (Curve)firstcurve.Clone();
                    lastcv.ReverseCurve();
                    minchange = curves.Count + 1;
                    while (curves.Count > countnull && curves.Count < minchange)
                    {
                        minchange = curves.Count;
                        foreach (Curve curve in curves)
                        {
                            if (curve.StartPoint.Equal(endPoint, tol) ||
                                curve.EndPoint.Equal(endPoint, tol))
                            {
                                Point3d other = endPoint.Far(curve.StartPoint, curve.EndPoint);
                                if (lastcv.MinDist(other, true).Eq(0, 1e-5)
                                    && lastcv.GetType() == curve.GetType())
                                    pl.TryExtend(other);
                                else
                                {

                                    double b0 = curve.BulgeFromCurve(curve.EndPoint.Equal(endPoint, tol));
                                    if (b0 != 0)
                                        pl.SetBulgeAt(pl.NumberOfVertices - 1, b0);
                                    pl.AddVertexAt(pl.NumberOfVertices, other.To2d(), 0, 0, 0);

                                }
                                curves.Remove(curve);
                                endPoint = other;
                                lastcv = curve;
                                break;
                            }
                        }
                    }
                    // A second reversal restores the direction of the first piece.
                    pl.ReverseCurve();
                    dbs.Add(pl);
                    // Pieces not reached from this start form another polyline on the next outer
                    // pass; only nulls left ends the work.
                    if (curves.Count == countnull)
                        abort = true;
                }
            }
            // Only the first collected object is returned: a closed piece if one came first,
            // otherwise the first polyline built.
            return dbs.FirstOrDefault<Curve>();
        }
        /// <summary>
        /// Lengths must agree within tol, but the endpoint check runs with EqStartEnd's default
        /// 1e-3 and accepts either orientation.
        /// </summary>
        public static bool Eq(this Curve cv, Curve thatcv, double tol = 1e-3) => Curves.Length(cv).Eq(Curves.Length(thatcv), tol) && cv.EqStartEnd(thatcv);
        public static bool EqStartEnd(this Curve cv, Curve thatcv, double tol = 1e-3) => (cv.StartPoint.Eq(thatcv.StartPoint, tol) && cv.EndPoint.Eq(thatcv.EndPoint, tol)) ||
                (cv.StartPoint.Eq(thatcv.EndPoint, tol) && cv.EndPoint.Eq(thatcv.StartPoint, tol));
        /// <summary>
        /// Convert the arc to a Polyline(from: https://adndevblog.typepad.com/autocad/2012/09/convert-arc-to-lwpolyline-evence1.html)
        /// It is used to convert a whole circle to Polyline because a closed Polyline will crash.
        /// </summary>
        /// <returns></returns>
        public static Polyline ConvertToPolyline(this Arc arc)
        {
            Polyline pl = new Polyline();
            pl.AddVertexAt(0, new Point2d(arc.StartPoint.X, arc.StartPoint.Y), GetArcBulge(arc), 0.0, 0.0);
            pl.AddVertexAt(1, new Point2d(arc.EndPoint.X, arc.EndPoint.Y), 0.0, 0.0, 0.0);
            return pl;
        }
        /// <summary>
        /// The bulge is tan(sweep/4), with the sweep wrapped into 0..2π when the end angle is below
        /// the start angle. Example: start 350°, end 10° gives -340° + 360° = 20°, so the bulge is
        /// tan(5°) ≈ 0.0875. A half circle gives tan(π/4) = 1.
        /// </summary>
        public static double GetArcBulge(this Arc arc)
        {
            double total_angle = arc.EndAngle - arc.StartAngle;
            if (total_angle < 0.0)
                total_angle += Math.PI * 2;
            return Math.Tan(total_angle / 4);
        }
        /// <summary>
        /// Collects, recursively, every curve reachable from cv0 through endpoints within exp.
        /// Found curves are removed from the working list before the recursion, so each curve
        /// appears once and cv0 is never included. Direct neighbours come first, then each
        /// neighbour's own chain.
        /// </summary>
        public static List<Curve> FindConnected(this Curve cv0, IEnumerable<Curve> _cvs, double exp = 0.00001)
        {
            List<Curve> connected = new List<Curve>();
            var cvs = new List<Curve>();
            cvs.Add(_cvs);
            cvs.Remove(cv0);
            var curlist = cvs.Where(x => x != cv0 &&
                Curves.CanIntersectsWith(cv0, x, 0.51) &&
                cv0.IsConnectedTo(x, exp)).ToList();
            if (curlist.Any())
            {
                cvs = cvs.Except(curlist).ToList();
                connected.Add(curlist);
                foreach (Curve c in curlist)
                {
                    var r = c.FindConnected(cvs, exp);
                    if (r.Any())
                    {
                        cvs = cvs.Except(r).ToList();
                        connected.Add(r);
                    }
                }
            }
            return connected;
        }
        public static DBObjectCollection TrimCurveOutside(this Curve boundary, Curve cv)
        {
            var res = new DBObjectCollection();
            // The boundary is sampled into points that act as a polygon for the Inside tests. A
            // piece is judged only by its midpoint, so a piece that crosses the boundary away from
            // a detected intersection is judged by that one point.
            Point3dCollection pts = boundary.DividePts(0.1, 10);
            if (pts.Count < 3) { ("boundary=" + boundary).WriteLine(); }
            var points = boundary.IntersectWith(cv);
            // With no intersection, cv is wholly in or wholly out, so one midpoint test decides
            // and a clone is kept.
            if (points.Count == 0)
            {
                if (cv.MidPoint().Inside(pts))
                    res.Add((Curve)cv.Clone());
                return res;
            }
            var cvs = cv.BreakByPoints(points, 1e-5);
            foreach (Curve c in cvs)
            {
                if (c.MidPoint().Inside(pts))
                    res.Add(c);
            }
            return res;
        }
        /// <summary>
        /// Keeps the longest inside piece, or null when nothing lies inside.
        /// </summary>
        public static Curve FirstTrimCurveOutside(this Curve boundary, Curve cv)
        {
            var DBs = boundary.TrimCurveOutside(cv);
            return DBs.Count > 0 ? DBs.ToList<Curve>().OrderBy(x => x.Length()).LastOrDefault() : null;
        }
        /// <summary>
        /// Mirror of TrimCurveOutside that keeps the pieces whose midpoints fall outside the
        /// sampled boundary.
        /// </summary>
        public static DBObjectCollection TrimCurveInside(this Curve boundary, Curve cv)
        {
            var res = new DBObjectCollection();
            Point3dCollection pts = boundary.DividePts(0.1, 10);
            var points = boundary.IntersectWith(cv);
            if (points.Count == 0)
            {
                if (!cv.MidPoint().Inside(pts))
                    res.Add((Curve)cv.Clone());
                return res;
            }
            var cvs = cv.BreakByPoints(points, 1e-5);
            foreach (Curve c in cvs)
            {
                if (!c.MidPoint().Inside(pts))
                    res.Add(c);
            }
            return res;
        }
        /// <summary>
        /// Returns the longest piece outside the boundary, or null when every piece falls inside.
        /// </summary>
        public static Curve FirstTrimCurveInside(this Curve boundary, Curve cv)
        {
            var DBs = boundary.TrimCurveInside(cv);
            return DBs.Count > 0 ? DBs.ToList<Curve>().OrderBy(x => x.Length()).LastOrDefault() : null;
        }
        /// <summary>
        /// Give curve that will be offset by point force
        /// </summary>
        /// <param name="ln"></param>
        /// <param name="dragPoint"></param>
        /// <returns></returns>
        public static Curve OffsetToPoint(this Curve ln, Point3d dragPoint)
        {
            Curve result = null;
            // The offset distance is the distance from dragPoint to its closest point on ln. Both
            // sides are offset and the one nearer the drag point wins. Example: line y=0 and drag
            // point (5,3) give offsets y=3 and y=-3, and y=3 is returned. Any count other than two
            // results is logged and returns null.
            Point3d pt = ln.GetClosestPointTo(dragPoint, false);
            double pr = pt.DistanceTo(dragPoint);
            DBObjectCollection dbs = new DBObjectCollection();
            dbs.Add(ln.GetOffsetCurves(pr));
            dbs.Add(ln.GetOffsetCurves(-pr));
            if (dbs.Count > 2)
                $"OffsetToPoint more than one curve in an offset: {dbs.Count}".WriteLine();
            else if (dbs.Count == 2)
                result = dbs.ToList<Curve>().OrderBy(x => x.MinDist(dragPoint)).FirstOrDefault();
            else
            {
                $"OffsetToPoint cannot offset that curve to Point: {dragPoint} ds={dbs.Count} d={pr}".WriteLine();
                ("ln=" + string.Join("\n", ln.Coordinates().ToArray())).Princ();
            }
            return result;
        }
        public static Curve FitInBoundary(this Curve ln, Curve bound)
        {
            Curve result = null;
            // Works on a clone, so ln is left untouched. The longest inside piece is then grown
            // out to the boundary in place.
            var cv1 = (Curve)ln.Clone();
            if (ln == null)
                throw new Exception("FitInBoundary: Input Curve is null");
            var cv2 = bound.FirstTrimCurveOutside(cv1);
            if (cv2 != null)
            {
                cv2.TryExtendToBoundary(bound);
                result = cv2;
            }
            else
                "FitInBoundary: FirstTrimCurveOutside return null cv2".Princ();
            return result;
        }
        public static Curve OffsetToPointInBoundary(this Curve ln, Curve bound, Point3d dragPoint)
        {
            Curve result = null;
            // A null from either the offset or the fitting step makes the whole result null.
            var curve = ln.OffsetToPoint(dragPoint);
            if (curve != null)
            {
                curve = curve.FitInBoundary(bound);
                if (curve != null)
                    result = curve;
            }
            return result;
        }
        /// <summary>
        /// is Curve is between min and max point or not
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="pts"></param>
        /// <returns></returns>
        public static bool IncludedIn(this Curve cv, params Point3d[] pts)
        {
            // Points are read in pairs (0,1), (2,3) and so on, and an odd last point is ignored.
            // The curve matches a pair when its two ends, in either order, are within a summed
            // distance under 1.0. Example: pair (0,0),(10,0) and line (0.3,0)-(10.4,0) give 0.3 +
            // 0.4 = 0.7, so the result is true.
            var delta = 1.0;
            if (pts.Length < 2) return false;
            var spt = cv.StartPoint;
            var ept = cv.EndPoint;
            for (var i = 0; i < pts.Length - 1; i += 2)
            {
                if (spt.DistanceTo(pts[i]) + ept.DistanceTo(pts[i + 1]) < delta || ept.DistanceTo(pts[i]) + spt.DistanceTo(pts[i + 1]) < delta) return true;
            }
            return false;
        }
        public static bool IncludedIn(this Curve cv, List<Point3d> pts)
        {
            var delta = 1.0;
            if (pts.Count < 2) return false;
            var spt = cv.StartPoint;
            var ept = cv.EndPoint;
            for (var i = 0; i < pts.Count - 1; i += 2)
            {
                if (spt.DistanceTo(pts[i]) + ept.DistanceTo(pts[i + 1]) < delta || ept.DistanceTo(pts[i]) + spt.DistanceTo(pts[i + 1]) < delta) return true;
            }
            return false;
        }
        /// <summary>
        /// With no points, FirstOrDefault gives the default Point3d, which is the origin.
        /// </summary>
        public static Point3d Near(this Curve cv, params Point3d[] pts) => pts.OrderBy(x => x.DistanceTo(cv)).FirstOrDefault();
        /// <summary>
        /// An empty collection measures the origin to the curve, for the same reason.
        /// </summary>
        public static double DistanceTo(this Curve cv, Point3dCollection pts) => pts.Cast<Point3d>()
            .OrderBy(x => x.DistanceTo(cv)).FirstOrDefault().DistanceTo(cv);
        public static double MinDist(this Curve cv, IEnumerable<Point3d> pts) => pts.OrderBy(x => x.DistanceTo(cv)).FirstOrDefault().DistanceTo(cv);

        public static Point3d Near(this Curve cv, IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => x.DistanceTo(cv)).FirstOrDefault();
        }
        public static Point3d Near(this Curve cv, Point3dCollection pts)
        {
            return pts.ToList().OrderBy(x => x.DistanceTo(cv)).FirstOrDefault();
        }
        /// <summary>
        /// Sorting by negated distance puts the farthest point first.
        /// </summary>
        public static Point3d Far(this Curve cv, params Point3d[] pts)
        {
            return pts.OrderBy(x => -x.DistanceTo(cv)).FirstOrDefault();
        }
        public static Point3d Far(this Curve cv, IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => -x.DistanceTo(cv)).FirstOrDefault();
        }
        public static Point3d Far(this Curve cv, Point3dCollection pts)
        {
            return pts.ToList().OrderBy(x => -x.DistanceTo(cv)).FirstOrDefault();
        }
        public static void JoinLonelyPoints(this DBObjectCollection gcl, double mindist = 5, string layer = "0")
        {
            // The first lonely point is paired with a nearby one from NearBut, and a ByLayer line
            // is added only when the pair is more than mindist apart. Both points are removed
            // either way, and each pass removes at least p0, so the loop ends.
            var lonelyPts = gcl.LonelyPoints(1);

            while (lonelyPts.Count > 1)
            {
                var p0 = lonelyPts[0];
                var p1 = lonelyPts[0].NearBut(mindist, lonelyPts.ToArray());
                if (p0.DistanceTo(p1) > mindist)
                {
                    var ln = new Line(p0, p1);
                    ln.ColorIndex = 256;
                    ln.SetLayer(layer);
                    gcl.Add(ln);
                }

                lonelyPts.Remove(p0);
                lonelyPts.Remove(p1);
            }
        }
        public static bool Compare(this Polyline pl, Polyline pl1, double tolerance = 1e-5)
        {
            // Areas must agree first; then every vertex of each polyline must lie on the other
            // within tolerance, so vertex order and start vertex do not matter.
            if (Math.Abs(pl.Area - pl1.Area) > tolerance) return false;
            bool exists = true;
            for (var i = 0; i < pl.NumberOfVertices; i++)
            {
                exists = pl1.MinDist(pl.GetPoint3dAt(i)) < tolerance;
                if (!exists)
                {
                    break;
                }
            }
            if (exists)
            {
                for (var i = 0; i < pl1.NumberOfVertices; i++)
                {
                    exists = pl.MinDist(pl1.GetPoint3dAt(i)) < tolerance;
                    if (!exists)
                    {
                        break;
                    }
                }
            }
            return exists;
        }
        /// <summary>
        /// get centroid of polyline
        /// </summary>
        /// <param name="pts"></param>
        /// <returns></returns>
        public static Point3d Centroid(this Point3dCollection pts)
        {
            var pl = Curves.FromVertexs(pts);
            return pl.Centroid();
        }
        /// <summary>
        /// get centroid of determited objects in 2d plan
        /// </summary>
        /// <param name="objs"></param>
        /// <returns></returns>
        public static Point3d Centroid(this DBObjectCollection objs)
        {
            // A region's XY centroid is read from a solid made by extruding it to height 1 with no
            // taper; a uniform extrusion keeps the same XY centroid. Other inputs are turned into
            // regions from the curves and only the first region is used. An empty input, or any
            // failure, gives the origin.
            Point3d centroid = new Point3d();
            if (objs.Count == 1 && objs[0] is Region)
            {
                Region reg = (Region)objs[0];
                var sd3 = new Solid3d();
                sd3.Extrude(reg, 1.0, 0.0);
                Point3d res = new Point3d(sd3.MassProperties.Centroid.X, sd3.MassProperties.Centroid.Y, 0);
                sd3.Dispose();
                return res;
            }
            try
            {
                if (objs.Count > 0)
                {
                    var sd3 = new Solid3d();
                    sd3.Extrude((Region)Autodesk.AutoCAD.DatabaseServices.Region.CreateFromCurves(objs)[0], 1.0, 0.0);
                    Point3d res = new Point3d(sd3.MassProperties.Centroid.X, sd3.MassProperties.Centroid.Y, 0);
                    sd3.Dispose();
                    return res;
                }
            }
            catch { }
            return centroid;
        }
        /// <summary>
        /// get centroid of determited objects in 2d plan
        /// </summary>
        /// <param name="objs"></param>
        /// <returns></returns>
        public static Point3d Centroid(this DBObject obj)
        {
            DBObjectCollection objs = new DBObjectCollection { obj };
            return objs.Centroid();
        }
        /// <summary>
        /// The exploded pieces are measured, with the bounds centre as the fallback point.
        /// </summary>
        public static Point3d CentroidInside(this Curve cv)
        {
            var dbs = cv.Explode();
            return dbs.CentroidInside(cv.MiddleCenter());
        }
        public static Point3d CentroidInside(this Region rg)
        {
            var dbs = rg.Explode();
            return dbs.CentroidInside(rg.Centroid());
        }
        public static Point3d CentroidInside(this DBObjectCollection dbs, Point3d pt)
        {
            // When the area centroid falls outside the first loop, or there are more loops, the
            // shape is triangulated. The largest triangle whose centroid lies inside the first
            // loop and outside every other loop is chosen, with ties going to the triangle nearest
            // the area centroid. This keeps the point inside concave or holed shapes such as an L
            // or a ring.
            Point3d centroid = pt;
            var region = dbs.CurveToRegion(10).FirstOrDefault();
            if (region != null && region.Count > 0)
            {
                centroid = region[0].Centroid();
                var pts0 = (region[0] as Curve).Coordinates();
                if (!centroid.Inside(pts0) || region.Count > 1)
                {
                    var tris = region.Count > 1 ?
                        region.ToList().Skip(1).Select(x => (x as Curve).Coordinates()).ToList() :
                        new List<Point3dCollection>();
                    var trianlges = new Triangulator(region).Triangles
                  .Where(x =>
                  {
                      var p = Polygons.ToPoint3d(x.Centroid()).NoZ();
                      return p.Inside(pts0) && !tris.Any(x1 => p.Inside(x1));
                  }).
                  OrderBy(x => -x.Area()).ThenBy(x => Polygons.ToPoint3d(x.Centroid()).Dist2d(centroid));
                    centroid = Polygons.ToPoint3d(
                       trianlges.FirstOrDefault().Centroid());
                }
            }

            return centroid;
        }
        /// <summary>
        /// These anchors read Bounds.Value, which throws InvalidOperationException when the object
        /// has no bounds. BottomLeft equals MinPoint and TopRight equals MaxPoint.
        /// </summary>
        public static Point3d MinPoint(this DBObject d)
        {
            return d.Bounds.Value.MinPoint;
        }
        public static Point3d MaxPoint(this DBObject d)
        {
            return d.Bounds.Value.MaxPoint;
        }
        public static Point3d BottomRight(this DBObject d)
        {
            return d.Bounds.Value.BottomRight();
        }
        public static Point3d BottomLeft(this DBObject d)
        {
            return d.Bounds.Value.MinPoint;
        }
        public static Point3d BottomCenter(this DBObject d)
        {
            return d.Bounds.Value.BottomCenter();
        }
        public static Point3d TopLeft(this DBObject d)
        {
            return d.Bounds.Value.TopLeft();
        }
        public static Point3d TopCenter(this DBObject d)
        {
            return d.Bounds.Value.TopCenter();
        }
        public static Point3d TopRight(this DBObject d)
        {
            return d.Bounds.Value.MaxPoint;
        }
        public static Point3d MiddleLeft(this DBObject d)
        {
            return d.Bounds.Value.MiddleLeft();
        }
        [HandleProcessCorruptedStateExceptions]
        [SecurityCritical]
        public static Point3d MiddleCenter(this DBObject d)
        {
            // Circles, rays and xlines are answered from their own geometry; rays and xlines are
            // unbounded and have no box centre.
            if (d is Circle circle) return circle.Center;

            if (d is Ray ray) return ray.BasePoint;

            if (d is Xline xline) return xline.BasePoint;
            try
            {
                // The attributes on this method let the catch below receive an
                // AccessViolationException, which .NET Framework otherwise does not deliver to
                // managed catch blocks. The fallback reads GeometricExtents instead.
                return d.Bounds.HasValue ? d.Bounds.Value.MiddleCenter() : (d as Entity).GeometricExtents.MiddleCenter();
            }
            catch (AccessViolationException ex)
            {
                ("ee=" + ex.Message).WriteLine();
                return (d as Entity).GeometricExtents.MiddleCenter();
            }
        }
        public static Point3d MiddleRight(this DBObject d)
        {
            return d.Bounds.Value.MiddleRight();
        }
        public static Point3d GetClosestPointTo(this DBObjectCollection dbs, Point3d givenpt, bool extend = false)
        {
            // If the nearest object is not a curve, the given point comes back unchanged.
            Point3d res = givenpt;
            Curve cv = dbs.Nearest(givenpt) as Curve;
            if (cv != null)
                res = cv.GetClosestPointTo(res, extend);
            return res;
        }
        /// <summary>
        /// Describes each exploded piece by rounded end points. A piece whose exact type is Arc
        /// also gets its mid-parameter point and its centre, giving {start, mid, end, centre}; any
        /// other piece gives {start, end}.
        /// </summary>
        public static List<Point3dCollection> Get(this Curve cv, int round = 5)
        {
            var result = new List<Point3dCollection>();
            if (cv != null)
            {
                var curves = cv.Explode();
                foreach (Curve c in curves)
                {
                    Point3d sp = c.StartPoint.Round(round);
                    Point3d ep = c.EndPoint.Round(round);
                    if (c.GetType() == typeof(Autodesk.AutoCAD.DatabaseServices.Arc))
                    {
                        Arc ac = c as Arc;
                        result.Add(new Point3dCollection { sp, c.GetPointAtParameter((c.GetParameterAtPoint(c.StartPoint) + c.GetParameterAtPoint(c.EndPoint)) * 0.5), ep, ac.Center });
                    }
                    else
                        result.Add(new Point3dCollection { sp, ep });
                }
            }
            return result;
        }
        public static List<T> BreakInSets<T>(this List<T> dbs0, params Point3d[] values) where T : Curve => dbs0.ToCollection().BreakInSets(values).ToList<T>();

        public static List<T> BreakInSets<T>(this List<T> dbs0, double tol, params Point3d[] values) where T : Curve => dbs0.ToCollection().BreakInSets(tol, values).ToList<T>();
        public static DBObjectCollection BreakInSets(this List<Curve> dbs0, double tol, params Point3d[] values) => dbs0.ToCollection().BreakInSets(tol, values);
        public static DBObjectCollection BreakInSets(this DBObjectCollection dbs0, params Point3d[] values) => dbs0.BreakInSets(1e-3, values);
        /// <summary>
        /// Works on a clone of the input. Near-miss ends are first extended by up to tol, so pieces
        /// that almost meet share an intersection. Each curve is then cut at its intersections with
        /// the set and at any given point within 1e-8 of it. Timing is only recorded for more than
        /// 1000 items.
        /// </summary>
        static DBObjectCollection BreakInSets(this DBObjectCollection dbs0, double tol, params Point3d[] values)
        {
            var stw = dbs0.Count > 1000 ? new lhStopwatch("BreakInSets Count=" + dbs0.Count) : null;
            DBObjectCollection broke = new DBObjectCollection();
            var dbs = dbs0.Clone();
            dbs.TryExtend(tol);
            if (stw != null) stw.StopPeriod("TryExtend");
            foreach (Curve cv in dbs)
            {
                Point3dCollection intersects = cv.IntersectWith(dbs);
                if (values != null && values.Length > 0)
                    intersects.Add(values.Where(x => cv.MinDist(x) < 1e-8));
                if (intersects.Count == 0)
                    broke.Add(cv.Clone() as DBObject);
                else
                    broke.Add(cv.BreakByPoints(intersects, 1e-5));
            }
            stw?.StopPeriod("Broken Count=" + broke.Count);
            stw?.EndJob();
            return broke;
        }

        public static void TryExtendToBoundary(this Curve cv, Curve thatcv)
        {
            // Needs at least two hits on the extended curve. A line takes the first two points as
            // its new ends, in the order they are returned, so its direction can flip.
            Point3dCollection intersection = cv.IntersectWith(thatcv, Intersect.ExtendThis);
            if (intersection.Count < 2) return;
            if (cv is Line ln)
            {
                ln.StartPoint = intersection[0];
                ln.EndPoint = intersection[1];
            }
            else
            {
                cv.TryExtend(intersection[0]);
                cv.TryExtend(intersection[1]);
            }
        }
        public static void TryExtend(this Curve cv, Curve thatcv, Intersect it)
        {
            // One hit extends only the nearer end toward it; two or more are handled like
            // TryExtendToBoundary.
            Point3dCollection intersection = cv.IntersectWith(thatcv, it);
            if (intersection.Count < 2)
            {
                if (intersection.Count == 1)
                    cv.TryExtend(intersection[0]);
            }
            else
            if (cv is Line ln)
            {
                ln.StartPoint = intersection[0];
                ln.EndPoint = intersection[1];
            }
            else
            {
                cv.TryExtend(intersection[0]);
                cv.TryExtend(intersection[1]);
            }
        }
        public static void ExtendInside(this Line cv, Curve thatcv, double tol = 1e-5)
        {
            // Duplicate hits are merged within tol. The rest are sorted by X, then by descending
            // Y, and the line spans the first to the last. Example: a vertical line x=5 meeting
            // y=0 and y=10 becomes (5,10) to (5,0).
            var points = cv.IntersectWith(thatcv, Intersect.ExtendThis).ToList().RemoveDuplicate(tol);
            if (points.Count < 2) return;
            else
            {
                points = points.OrderBy(x => x.X).ThenBy(x => -x.Y).ToList();
                cv.StartPoint = points[0];
                cv.EndPoint = points.LastOrDefault();
            }
        }
        public static void TryExtend(this List<Curve> dbs0, double max)
        {
            // Runs the collection version on the same curve objects, so the list's curves are
            // changed in place.
            dbs0.ToCollection().TryExtend(max);
        }
        /// <summary>
        /// extend small curve that has connection with another curve
        /// </summary>
        /// <param name="dbs0"></param>
        /// <param name="extend"></param>
        public static void TryExtend(this DBObjectCollection dbs0, double extend)
        {
            // Only curves longer than extend take part. The endpoint check with the summed lengths
            // is a loose prefilter. An intersection of the extended curve that lies off it by more
            // than 1e-10 and less than extend, at about that distance from one of its ends,
            // stretches that curve. Example: l1 (0,0)-(10,0) and l2 (10.5,-5)-(10.5,5) with extend
            // 1: l1 reaches (10.5,0), and l2 is then already on it.
            DBObjectCollection dbs = new DBObjectCollection();
            foreach (Curve c in dbs0) if (c.Length() > extend) dbs.Add(c);
            for (int j = 0; j < dbs.Count - 1; j++)
                for (int i = j + 1; i < dbs.Count; i++)
                {
                    Curve l1 = dbs[j] as Curve;
                    Curve l2 = dbs[i] as Curve;
                    if (!l1.IsConnectedTo(l2, l1.Length() + l2.Length())) continue;
                    Point3dCollection intersection = l1.IntersectWith(l2, Intersect.ExtendThis);
                    foreach (Point3d p in intersection)
                    {
                        double d = l1.MinDist(p);
                        if (d > 1e-10 && d < extend &&
                        (l1.StartPoint.Dist2d(p).Eq(d, extend) || l1.EndPoint.Dist2d(p).Eq(d, extend)))
                            l1.TryExtend(p);
                    }

                    intersection = l2.IntersectWith(l1, Intersect.ExtendThis);
                    foreach (Point3d p in intersection)
                    {
                        double d = l2.MinDist(p);
                        if (d > 1e-10 && d < extend && (l2.StartPoint.Dist2d(p).Eq(d, extend) || l2.EndPoint.Dist2d(p).Eq(d, extend)))
                            l2.TryExtend(p);
                    }
                }
        }
        public static void TryExtend(this Curve cv, Point3d p)
        {
            // The end nearer p is extended first. If AutoCAD refuses, the other end is tried, and
            // a second refusal leaves the curve unchanged.
            bool e1 = p.DistanceTo(cv.StartPoint) < p.DistanceTo(cv.EndPoint);
            try
            {
                cv.Extend(e1, p);
            }
            catch (Autodesk.AutoCAD.Runtime.Exception)
            {
                try
                {
                    cv.Extend(!e1, p);
                }
                catch (Autodesk.AutoCAD.Runtime.Exception)
                {
                }
            }
        }
        public static Point3dCollection Coordinates(this Mline cv) => Coords.Get((DBObject)cv);
        public static Point3dCollection Coordinates(this Curve cv) => Coords.Get((DBObject)cv);
        public static Point3dCollection Coordinates(this ObjectId cv) => Coords.Get(cv);
        /// <summary>
        /// The distance is the length of the closest pair found by MinPathTo.
        /// </summary>
        public static double MinDistanceTo(this Curve cv, Curve cv1) => cv.MinPathTo(cv1).Length();
        public static KeyValuePair<Point3d, Point3d> MinPathTo(this Curve cv, Curve cv1)
        {
            // Alternates closest-point projections between the two curves, starting from cv's
            // midpoint. It stops when the gap no longer shrinks by more than 1e-10 or after 19
            // refinements. The result is a local closest pair: (point on cv, point on cv1).
            Point3d mid = cv.MidPoint();
            Point3d ept = cv1.GetClosestPointTo(mid, false);
            double pr = mid.DistanceTo(ept);
            Point3d pt = cv.GetClosestPointTo(ept, false);
            Point3d ept1 = cv1.GetClosestPointTo(pt, false);
            double pr1 = pt.DistanceTo(ept1);
            int i = 1;
            while (i++ < 20 && pr1 < pr - 1e-10)
            {
                pr = pr1;
                pt = cv.GetClosestPointTo(ept1, false);
                ept1 = cv1.GetClosestPointTo(pt, false);
                pr1 = pt.DistanceTo(ept1);
            }
            return new KeyValuePair<Point3d, Point3d>(pt, ept1);
        }
        public static double Length(this KeyValuePair<Point3d, Point3d> kp) => kp.Key.DistanceTo(kp.Value);

        public static double MinDist(this Curve cv, Point3d p, bool extend = false) => p.DistanceTo(cv.GetClosestPointTo(p, extend));
        public static double MinDist(this Point3d p, Curve cv, bool extend = false) => p.DistanceTo(cv.GetClosestPointTo(p, extend));
        public static DBObjectCollection BreakByPoints(this DBObjectCollection dbs, params Point3d[] values)
        {
            // Non-curve items are dropped. A curve with no given point within 1e-8 of it is cloned
            // into the result unchanged.
            DBObjectCollection copied = new DBObjectCollection();
            for (int i = 0; i < dbs.Count; i++)
            {
                if (!(dbs[i] is Curve cv)) continue;
                Point3dCollection res = new Point3dCollection();
                if (values != null && values.Length > 0)
                {
                    foreach (var p in values)
                        if (cv.MinDist(p) < 1e-8) res.Add(p);
                }
                if (res.Count == 0)
                    copied.Add(cv.Clone() as DBObject);
                else
                {
                    var b = cv.BreakByPoints(res, 1e-5);
                    for (int j = 0; j < b.Count; j++)
                        copied.Add(b[j]);
                }
            }
            return copied;
        }
        public static DBObjectCollection BreakByPoints(this Curve cv, IEnumerable<Point3d> pts, double tol = 1e-5) => cv.BreakByPoints(pts.ToCollection(), tol);
        public static DBObjectCollection BreakByPoints(this Curve cv, double tol = 1e-5, params Point3d[] pts) => cv.BreakByPoints(new Point3dCollection(pts), tol);
        /// <summary>
        /// Each point is projected onto the curve. A projection within tol of either end is skipped
        /// so no zero-length piece is made, and repeated parameters are kept once. The parameters
        /// are then sorted ascending for GetSplitCurves. Example: line (0,0)-(10,0), whose
        /// parameter runs 0 to its length, with points (7,0), (3,0), (0,0) gives parameters [3,7]
        /// and three lines.
        /// </summary>
        public static DBObjectCollection BreakByPoints(this Curve cv, Point3dCollection pts, double tol = 1e-5)
        {
            var broke = new DBObjectCollection();
            Point3dCollection values2 = new Point3dCollection();
            if (cv == null) return broke;
            var xd = cv.XData;
            var prs = new DoubleCollection();
            foreach (Point3d p in pts)
            {
                Point3d p1 = Point3d.Origin;
                double pr1 = 0;
                try
                {
                    p1 = cv.GetClosestPointTo(p, false);
                    p1 = cv.GetClosestPointTo(p1, false);
                    if (p1.DistanceTo(cv.EndPoint) < tol || p1.DistanceTo(cv.StartPoint) < tol)
                    { continue; }
                    pr1 = cv.GetParameterAtPoint(p1);
                    if (!prs.Contains(pr1))
                    {
                        prs.Add(pr1);
                        values2.Add(p);
                    }
                }
                catch (Exception ex)
                {
                    ("GetParameterAtPoint:" + ex.Message).WriteLine();
                    (p + " d=" + p1.DistanceTo(p) + " cv: " + cv.StartPoint + "/" + cv.EndPoint).WriteLine();
                    ("Alll pr=" + string.Join(" ", prs.ToArray())).WriteLine();
                    ("p1=" + p1 + " r=" + pr1).WriteLine();
                }
            }
            // With nothing to split at, the original curve object itself is returned, not a copy;
            // the other paths return new objects.
            if (prs.Count == 0)
            {
                broke.Add(cv);
                return broke;
            }
            if (prs.Count > 1)
            {
                for (int i = 0; i < prs.Count - 1; i++)
                {
                    for (int j = i + 1; j < prs.Count; j++)
                        if (prs[i] > prs[j])
                        {
                            double d = prs[i];
                            prs[i] = prs[j];
                            prs[j] = d;
                        }
                }
            }
            try
            {
                var dbs1 = cv.GetSplitCurves(prs);
                foreach (DBObject o in dbs1)
                {
                    var e = o as Entity;
                    if (e == null) continue;
                    // Split pieces carry the XData of the source curve.
                    e.XData = xd;
                    broke.Add(e);
                }
            }
            catch (Exception ex)
            {
                ("GetSplitCurves:" + ex.Message).Princ();
                foreach (var p in values2) $"{p}".WriteLine();
                broke.Add(cv.Clone() as DBObject);
            }
            return broke;
        }
        public static Point3d[] IntersectWith(this Curve cur, Plane p, Intersect its = Intersect.OnBothOperands)
        {
            Point3dCollection values = new Point3dCollection();
            // The curve is projected onto the plane along its normal and intersected with that
            // projection. This gives the points where the curve meets the plane. The temporary
            // entity is disposed by the using block.
            var cv0 = cur.GetGeCurve();
            var curve0 = cv0.GetProjectedEntity(p, p.Normal) as Curve3d;
            if (curve0 != null)
                using (var curve1 = Curve.CreateFromGeCurve(curve0))
                {
                    cur.IntersectWith(curve1, its, values, IntPtr.Zero, IntPtr.Zero);
                }
            return values.ToArray();
        }
        /// <summary>
        /// Determine the object are codirectional or not.
        /// </summary>
        /// <returns></returns>
        public static bool IsCodirectionalTo(this Curve cv, Curve cv1, double tol = 0.0001)
        {
            // Compares chord angles. A difference above the fixed threshold has π taken off, up to
            // twice, so opposite directions also count. Example: 0.1 and 0.1+π differ by π, which
            // drops to 0, so the result is true.
            double a = cv.Angle();
            double a1 = cv1.Angle();
            double d = Math.Abs(a - a1);
            if (d > 2.827433388230814)
                d = Math.Abs(d - Math.PI);
            if (d > 2.827433388230814) d = Math.Abs(d - Math.PI);
            return d < tol;
        }
        /// <summary>
        /// is current curve connected to this curve
        /// </summary>
        /// <param name="cv1"></param>
        /// <param name="cv2"></param>
        /// <param name="tol"></param>
        /// <returns></returns>
        public static bool IsConnectedTo(this Curve cv, Curve cv1, double tol = 0.000001) => (cv1.StartPoint.DistanceTo(cv.StartPoint) <= tol || cv1.StartPoint.DistanceTo(cv.EndPoint) <= tol ||
                 cv1.EndPoint.DistanceTo(cv.StartPoint) <= tol || cv1.EndPoint.DistanceTo(cv.EndPoint) <= tol);
        public static bool IsConnectedTo(this Curve cv, Point3d EndPoint, double tol = 0.000001) => EndPoint.DistanceTo(cv.StartPoint) <= tol || EndPoint.DistanceTo(cv.EndPoint) <= tol;
        public static double Length(this ObjectId id)
        {
            var len = 0.0;
            // Opens the object read-only in its own transaction on the working database.
            // Non-curves give 0.
            using (var tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                if (tr.GetObject(id, OpenMode.ForRead) is Curve os) len = os.Length();
                tr.Commit();
            }
            return len;
        }
        /// <summary>
        /// Calculates the angle between the specified two-dimensional vector and the x axis.
        /// </summary>
        /// <returns>A double precision angle, in radians.</returns>
        public static double Angle(this Curve cv)
        {
            // The angle of the chord from start to end, not the tangent, so for an arc it ignores
            // the bulge.
            return cv.StartPoint.Angle2d(cv.EndPoint);
        }
        /// <summary>
        /// The tangent at the closest point, turned +90° about Z and made unit length. For a line
        /// heading +X the result is +Y.
        /// </summary>
        public static Vector3d NormalVectorAt(this Curve cv, Point3d bspt)
        {
            var v0 = cv.GetFirstDerivative(cv.GetClosestPointTo(bspt, false));
            v0 = v0.RotateBy(Math.PI*0.5,Vector3d.ZAxis);
            return v0.GetNormal();
        }
        /// <summary>
        /// get normalized vector at point in arc
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="bspt"></param>
        /// <returns></returns>
        public static Vector3d VectorAt(this Curve cv, Point3d bspt)
        {
            // This repeats NormalVectorAt exactly: the tangent turned +90° about Z and made unit
            // length.
            var v0 = cv.GetFirstDerivative(cv.GetClosestPointTo(bspt, false));
            v0 = v0.RotateBy(Math.PI * 0.5, Vector3d.ZAxis);
            return v0.GetNormal();
        }
        /// <summary>
        /// get angle at arc and defaut value if not
        /// </summary>
        /// <param name="cur"></param>
        /// <param name="pt"></param>
        /// <param name="def"></param>
        /// <returns></returns>
        public static double AngleAt(this Curve cur, Point3d pt, double def = 0)
        {
            // A null curve gives 0, not def. If the tangent cannot be taken, the angle is measured
            // from pt to a point a short step further along the curve, or back from the end when
            // too close to it. If that also fails, def is returned.
            try
            {
                return cur == null ? 0 : cur.GetFirstDerivative(cur.GetClosestPointTo(pt, false)).AngleOnPlane(new Plane());
            }
            catch (Exception ex)
            {
                try
                {
                    Point3d ep = cur.GetClosestPointTo(pt, false);
                    // The step is min(1e-5, one tenth of the length), so short curves get a step
                    // inside their length.
                    double d = Math.Min(0.00001, 0.1 * cur.Length());
                    Curve t = cur.Clone() as Curve;
                    double tp = cur.GetParameterAtPoint(ep);
                    double ap = cur.GetDistAtPoint(cur.GetClosestPointTo(pt, false));
                    double hp = 0;
                    Point3d hpt = pt;
                    if (ap < cur.GetDistAtPoint(cur.EndPoint) - 2 * d)
                    {
                        hp = ap + d;
                        hpt = cur.GetPointAtDist(hp);
                    }
                    else
                    {
                        hp = Math.Max(ap - d, cur.GetDistAtPoint(cur.StartPoint));
                        hpt = cur.GetPointAtDist(hp);
                    }
                    return pt.Angle2d(hpt);

                }
                catch
                {
                    ("AngleAt: " + pt + " d=" + pt.DistanceTo(cur) + " " + ex.Message).Princ();
                }
                return def;
            }
        }
        /// <summary>
        /// Moves a fraction d of the length from start toward end: 0.5 is the midpoint and 0.25 is
        /// the quarter point.
        /// </summary>
        public static Point3d MidPoint(this Line ln, double d = 0.5) => ln.StartPoint.Polar(ln.EndPoint, d * ln.Length);
        /// <summary>
        /// Measures along the arc length, so for an arc it is the true middle of the arc. A length
        /// at or below 1e-10 returns the start point.
        /// </summary>
        public static Point3d MidPoint(this Curve cv, double d = 0.5) => cv.Length() > 1e-10 ? cv.GetPointAtDist(d * cv.Length()) : cv.StartPoint;
        /// <summary>
        /// Walks dbs once, in order, comparing ends with ==. A curve touching the current start
        /// makes the old end the start and the curve's far end the new end. A curve touching the
        /// end moves only the end. Each match is also put in added, so it is skipped by later calls
        /// that share that collection.
        /// </summary>
        public static DBObjectCollection FindConnected(this Curve cv, DBObjectCollection dbs, DBObjectCollection added)
        {
            var lks = new DBObjectCollection();
            var start = cv.StartPoint;
            var end = cv.EndPoint;
            foreach (DBObject o in dbs)
            {
                if (added.Contains(o)) continue;
                if (!(o is Curve cv0)) continue;
                if (cv0.StartPoint == start)
                {
                    start = end;
                    end = cv0.EndPoint;
                    lks.Add(cv0);
                    added.Add(cv0);
                }
                else if (cv0.EndPoint == start)
                {
                    start = end;
                    end = cv0.StartPoint;
                    lks.Add(cv0);
                    added.Add(cv0);
                }
                else if (cv0.StartPoint == end)
                {
                    end = cv0.EndPoint;
                    lks.Add(cv0);
                    added.Add(cv0);
                }
                else if (cv0.EndPoint == end)
                {
                    end = cv0.StartPoint;
                    lks.Add(cv0);
                    added.Add(cv0);
                }
            }
            return lks;
        }
        /// <summary>
        /// Selects the tests applied by the params overload of Eq; Reverse changes how Start and
        /// End are matched instead of adding a test of its own.
        /// </summary>
        public enum CurveMatch
        {
            Start, End, Mid, Length, Coordinates, Reverse
        }
    }
}
