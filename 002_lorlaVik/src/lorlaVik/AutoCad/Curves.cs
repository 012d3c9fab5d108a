/*
 * Turns AutoCAD geometry into other database curves. Hatch loops become lines, arcs, circles,
 * ellipses, splines and polylines. Loose segments are chained end to end into polylines.
 * Rectangles and polylines are built from points and extents. Curves are split at points or at
 * intersections, offset toward a picked side, measured for length, area and direction, and sampled
 * into point lists. The class holds no state. The methods chain into one another: GetBoundaries,
 * GetPolylines and the multi-collection FromVertexs all finish through TryCombine, and Divide
 * builds on DividePts. The TryCombine family consumes the collection passed in, removing every
 * curve it places in its result, so callers should use only the returned collection afterwards.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace lorlaVik.AutoCad
{
    public static partial class Curves
    {
        #region Hatch
        /// <summary>
        /// Walks the hatch loops in order. A polyline loop is rebuilt from its bulge vertices. Any
        /// other loop is converted segment by segment into 3D entities lying in the hatch plane,
        /// and after each such loop the whole accumulated collection is passed through TryCombine
        /// so the connected segments join into polylines.
        /// </summary>
        public static DBObjectCollection GetBoundaries(this Hatch hatch)
        {
            // Holds results from every loop. Because TryCombine runs on this whole collection,
            // output from earlier loops goes through it again; closed items simply pass straight
            // into its result.
            DBObjectCollection nes = new DBObjectCollection();
            // Loop geometry is 2D in the hatch's own plane, so the Point3d(plane, Point2d) and
            // Vector3d(plane, Vector2d) constructors used below map each 2D value into world
            // coordinates on that plane.
            Plane wcsPlane = hatch.GetPlane();
            int cLoops = hatch.NumberOfLoops;
            for (int cLoop = 0; cLoop < cLoops; cLoop++)
            {
                HatchLoop hl = hatch.GetLoopAt(cLoop);
                EDs.Princ("lop=" + hl.IsPolyline.ToString(), "");
                if (hl.IsPolyline)
                {
                    Polyline pl = new Polyline();
                    int i = 0;
                    foreach (BulgeVertex bv in hl.Polyline)
                    {
                        // Vertices are inserted in their loop order with zero start and end
                        // widths. Unlike the segment branch below, this branch does not map them
                        // through wcsPlane.
                        pl.AddVertexAt(i++, bv.Vertex, bv.Bulge, 0, 0);
                    }

                    nes.Add(pl);
                }
                else
                {
                    foreach (Curve2d cv in hl.Curves)
                    {
                        LineSegment2d line = cv as LineSegment2d;
                        CircularArc2d arc = cv as CircularArc2d;
                        EllipticalArc2d elipArc = cv as EllipticalArc2d;
                        NurbCurve2d nurCurve = cv as NurbCurve2d;

                        if (line != null)
                        {
                            // Line ends go through To3d instead of through wcsPlane, unlike the
                            // arc, ellipse and spline branches.
                            Line lne = new Line(line.StartPoint.To3d(), line.EndPoint.To3d());
                            nes.Add(lne);
                        }
                        else if (arc != null)
                        {
                            // A closed arc, or one whose start and end angles differ by less than
                            // 1e-5, becomes a full Circle. A sweep from 0 to 2π has a difference
                            // of 2π and is caught by IsClosed, not by the angle test.
                            if (arc.IsClosed() || Math.Abs(arc.EndAngle - arc.StartAngle) < 0.00001)
                            {
                                Circle cir = new Circle(new Point3d(wcsPlane, arc.Center), wcsPlane.Normal, arc.Radius);
                                nes.Add(cir);
                            }
                            else
                            {
                                // An Arc entity always sweeps counterclockwise about its normal. A
                                // clockwise 2D arc is therefore reversed first so that its start
                                // and end angles describe a counterclockwise sweep.
                                if (arc.IsClockWise)
                                {
                                    arc = arc.GetReverseParameterCurve() as CircularArc2d;
                                }
                                // CircularArc2d angles are measured from its ReferenceVector, so
                                // the reference vector's angle in the plane is added to both ends.
                                // Example: reference at π/2 with a sweep from 0 to π/2 gives an
                                // Arc from π/2 to π.
                                double ang = new Vector3d(wcsPlane, arc.ReferenceVector).AngleOnPlane(wcsPlane);
                                double ang1 = arc.StartAngle + ang;
                                double ang2 = arc.EndAngle + ang;
                                Arc arc3d = new Arc(new Point3d(wcsPlane, arc.Center), wcsPlane.Normal,
                                    arc.Radius, ang1, ang2);
                                nes.Add(arc3d);
                            }
                        }
                        else if (elipArc != null)
                        {
                            // The major axis vector is scaled by the major radius, and the
                            // minor/major ratio gives the radius ratio. For a circle-like ellipse
                            // with radii 2 and 2, the ratio is 1.
                            Ellipse elip = new Ellipse(new Point3d(wcsPlane, elipArc.Center), wcsPlane.Normal,
                                new Vector3d(wcsPlane, elipArc.MajorAxis) * elipArc.MajorRadius,
                                elipArc.MinorRadius / elipArc.MajorRadius, elipArc.StartAngle, elipArc.EndAngle);

                            // Reflection writes the StartParam and EndParam properties by name
                            // after construction, so the trims end up as parameter values equal to
                            // the 2D arc's StartAngle and EndAngle.
                            elip.GetType().InvokeMember("StartParam",
                                BindingFlags.SetProperty, null,
                                elip, new object[] { elipArc.StartAngle });
                            elip.GetType().InvokeMember("EndParam",
                                BindingFlags.SetProperty, null,
                                elip, new object[] { elipArc.EndAngle });
                            nes.Add(elip);
                        }
                        else if (nurCurve != null)
                        {
                            // A NURBS segment that carries fit data is rebuilt from its fit points
                            // and end tangents. Otherwise it is rebuilt from its control points,
                            // knots and weights.
                            if (nurCurve.HasFitData)
                            {
                                NurbCurve2dFitData fitData = nurCurve.FitData;
                                using (var pline = new Point3dCollection())
                                {
                                    foreach (Point2d pnt in fitData.FitPoints) pline.Add(new Point3d(wcsPlane, pnt));

                                    // The fit tolerance's EqualPoint value is passed as the
                                    // spline's fit tolerance, and both end tangents are mapped
                                    // into the hatch plane.
                                    Spline spline = new Spline(pline, new Vector3d(wcsPlane, fitData.StartTangent),
                                        new Vector3d(wcsPlane, fitData.EndTangent), fitData.Degree,
                                        fitData.FitTolerance.EqualPoint);
                                    nes.Add(spline);
                                }
                            }
                            else
                            {
                                NurbCurve2dData data = nurCurve.DefinitionData;
                                using (var pline = new Point3dCollection())
                                {
                                    // The knot vector is copied into a DoubleCollection, which the
                                    // Spline constructor takes. The knot tolerance is passed for
                                    // both the control-point and the knot tolerance arguments.
                                    DoubleCollection knots = new DoubleCollection(data.Knots.Count);
                                    foreach (Point2d ctpnt in data.ControlPoints) pline.Add(new Point3d(wcsPlane, ctpnt));

                                    foreach (double num in data.Knots) knots.Add(num);

                                    // The period value returned by IsPeriodic is not used; only
                                    // the boolean result goes to the constructor.
                                    double d;
                                    Spline spline = new Spline(data.Degree, data.Rational,
                                        nurCurve.IsClosed(), nurCurve.IsPeriodic(out d), pline,
                                        knots, data.Weights, data.Knots.Tolerance, data.Knots.Tolerance);
                                    nes.Add(spline);
                                }
                            }
                        }
                    }

                    // Runs once per non-polyline loop, after all of that loop's segments have been
                    // added, so the segments of one loop can chain into a single polyline.
                    nes = nes.TryCombine(false);
                }
            }

            foreach (DBObject db in nes)
            {
                Entity ent = db as Entity;

                // Layer and colour are copied from the hatch. Any exception is swallowed,
                // including the null reference raised when an item is not an Entity, so the item
                // keeps its defaults.
                try
                {
                    ent.Layer = hatch.Layer;
                    ent.ColorIndex = hatch.ColorIndex;
                }
                catch
                {
                }
            }

            return nes;
        }
        #endregion


        #region Combine

        /// <summary>
        /// Grows cv in place by joining into it every curve of dbs whose end meets it within 1e-6.
        /// With checkcodirect set, a connected curve must also be codirectional within 1e-4. After
        /// any successful join the whole scan restarts, because cv's endpoints have moved. The loop
        /// ends when a full pass joins nothing.
        /// </summary>
        static void AddNextSegment(Curve cv, DBObjectCollection dbs, ref DBObjectCollection skip, bool checkcodirect)
        {
            bool keeptry = true;
            while (keeptry)
            {
                keeptry = false;
                foreach (DBObject item in dbs)
                {
                    Curve curve = item as Curve;
                    // Skips non-curves, cv itself, and curves already joined into some chain,
                    // which are recorded in skip.
                    if (curve == null || curve == cv || skip.Contains(item)) continue;

                    bool isconnected = cv.IsConnectedTo(curve, 0.000001);
                    if (checkcodirect & isconnected) isconnected = cv.IsCodirectionalTo(curve, 0.0001);

                    if (isconnected)
                    {
                        // A join that throws is ignored, and the candidate stays available for
                        // later passes or later seeds.
                        try
                        {
                            cv.JoinEntity(curve);
                            skip.Add(curve);
                            keeptry = true;
                        }
                        catch
                        {
                        }
                    }
                }
            }
        }

        /// <summary>
        /// A greedy chaining pass. Each curve not yet consumed becomes a seed, absorbs its
        /// neighbours through AddNextSegment, and is added to the result. The input curves are
        /// modified by JoinEntity. With zero or one item the same collection comes back; otherwise
        /// non-curves are dropped.
        /// </summary>
        public static DBObjectCollection Combine(DBObjectCollection dbs, bool checkcodirect)
        {
            if (dbs.Count <= 1) return dbs;
            DBObjectCollection res = new DBObjectCollection();
            DBObjectCollection skip = new DBObjectCollection();
            foreach (DBObject item in dbs)
            {
                Curve curve = item as Curve;
                if (curve == null || skip.Contains(curve)) continue;

                // The seed is marked before growing, so a later seed can never rejoin it.
                skip.Add(curve);
                AddNextSegment(curve, dbs, ref skip, checkcodirect);
                res.Add(curve);
            }

            return res;
        }

        /// <summary>
        /// Works like the codirectional overload but without the direction check. Each seed's
        /// candidates come from FindConnected in one batch and are joined with a single
        /// JoinEntities call.
        /// </summary>
        public static DBObjectCollection Combine(DBObjectCollection dbs)
        {
            if (dbs.Count <= 1) return dbs;
            DBObjectCollection res = new DBObjectCollection();
            DBObjectCollection skip = new DBObjectCollection();
            foreach (DBObject item in dbs)
            {
                Curve curve = item as Curve;
                if (curve == null || skip.Contains(curve)) continue;

                skip.Add(curve);

                DBObjectCollection wilcombine = curve.FindConnected(dbs, skip);
                if (wilcombine.Count > 0) curve.JoinEntities(wilcombine.ToArray().Cast<Entity>().ToArray());
                res.Add(curve);
            }

            return res;
        }

        /// <summary>
        /// With extend true, the closest point may lie on the curve's extension, so the distance
        /// can be smaller than the distance to the drawn curve.
        /// </summary>
        public static double MinDist(Curve cv, Point3d p, bool extend)
        {
            Point3d pnt = cv.GetClosestPointTo(p, extend);
            return p.DistanceTo(pnt);
        }
        #endregion Combine

        #region Curve Draw
        /// <summary>
        /// Builds the rectangle from the extents' corners. The polyline is open because closed
        /// defaults to false.
        /// </summary>
        public static Polyline Rec(Extents2d ext)
        {
            Point2d p1 = ext.MinPoint;
            Point2d p2 = ext.MaxPoint;
            return Rec(p1, p2);
        }

        /// <summary>
        /// Every vertex is inserted at index 0, so the final order is the reverse of the insert
        /// order. Example: min (0,0) and max (2,1) give (2,0), (2,1), (0,1), (0,0), a
        /// counterclockwise path. When closed is false the side from (0,0) back to (2,0) is not
        /// drawn.
        /// </summary>
        public static Polyline Rec(Point2d minp, Point2d maxp, bool closed = false)
        {
            Polyline pl = new Polyline(4);
            pl.AddVertexAt(0, minp, 0, 0, 0);
            pl.AddVertexAt(0, new Point2d(minp.X, maxp.Y), 0, 0, 0);
            pl.AddVertexAt(0, maxp, 0, 0, 0);
            pl.AddVertexAt(0, new Point2d(maxp.X, minp.Y), 0, 0, 0);
            pl.Closed = closed;
            return pl;
        }

        /// <summary>
        /// Same corner order as the 2D overload; the Z values of both points are dropped.
        /// </summary>
        public static Polyline Rec(Point3d minp, Point3d maxp, bool closed = false)
        {
            Polyline pl = new Polyline(4);
            pl.AddVertexAt(0, new Point2d(minp.X, minp.Y), 0, 0, 0);
            pl.AddVertexAt(0, new Point2d(minp.X, maxp.Y), 0, 0, 0);
            pl.AddVertexAt(0, new Point2d(maxp.X, maxp.Y), 0, 0, 0);
            pl.AddVertexAt(0, new Point2d(maxp.X, minp.Y), 0, 0, 0);
            pl.Closed = closed;
            return pl;
        }

        /// <summary>
        /// Builds a band around segment p1→p2, reaching left on the +90° side and right on the −90°
        /// side of the segment's angle. Because of the index-0 inserts, the vertices come out as p1
        /// right, p2 right, p2 left, p1 left.
        /// </summary>
        public static Polyline Rec(Point3d p1, Point3d p2, double left, double right, bool closed = false)
        {
            double ang = p1.GetAngleTo(p2);
            Polyline poly = new Polyline(4);
            poly.AddVertexAt(0, p1.Polar(ang + 0.5 * Math.PI, left).To2d(), 0, 0, 0);
            poly.AddVertexAt(0, p2.Polar(ang + 0.5 * Math.PI, left).To2d(), 0, 0, 0);
            poly.AddVertexAt(0, p2.Polar(ang - 0.5 * Math.PI, right).To2d(), 0, 0, 0);
            poly.AddVertexAt(0, p1.Polar(ang - 0.5 * Math.PI, right).To2d(), 0, 0, 0);
            poly.Closed = closed;
            return poly;
        }


        /// <summary>
        /// Offsets the polyline once by left and once by −right. When both first results are
        /// Polylines, it joins the two end caps and the second offset onto the first to form an
        /// outline. Returns null when either offset gives no polyline or the join throws.
        /// </summary>
        public static Polyline RecOffset(this Polyline pl, double left, double right)
        {
            Polyline respl = null;
            DBObjectCollection dbs1 = pl.GetOffsetCurves(left);
            DBObjectCollection dbs2 = pl.GetOffsetCurves(-right);
            if (dbs1.Count > 0 && dbs2.Count > 0 &&
                dbs1[0].GetType() == typeof(Polyline) && dbs2[0].GetType() == typeof(Polyline))
            {
                Polyline pl1 = dbs1[0] as Polyline;
                Polyline pl2 = dbs2[0] as Polyline;
                // The caps connect matching ends of the two offsets, start to start and end to
                // end, which lets JoinEntities close the chain through pl2.
                Line l1 = new Line(pl1.StartPoint, pl2.StartPoint);
                Line l2 = new Line(pl1.EndPoint, pl2.EndPoint);

                try
                {
                    pl1.JoinEntities(new Entity[] { l1, pl2, l2 });
                    respl = pl1;
                }
                catch
                {
                }
            }

            return respl;
        }

        public static Polyline RecOffset(this Line ln, double left, double right)
        {
            // The line becomes a two-vertex polyline so that the polyline overload can do the
            // offsetting.
            Polyline pl = FromVertexs(ln.StartPoint, ln.EndPoint);
            return RecOffset(pl, left, right);
        }

        /// <summary>
        /// Gets the four corners from RecOffsetTo without the repeated first point, then closes the
        /// shape through the polyline's Closed flag. Its extend default is false, while
        /// RecOffsetTo's default is true.
        /// </summary>
        public static Polyline RecOffset(this Point3d _p1, Point3d _p2, double left, bool extend = false,
            bool closed = true)
        {
            return _p1.RecOffsetTo(_p2, left, extend, false).FromVertexs(closed);
        }

        /// <summary>
        /// Returns the corners of a rectangle of half-width left centred on p1→p2. With extend,
        /// both ends first move outward by left along the direction. Example: p1 (0,0), p2 (10,0),
        /// left 1, no extend gives (0,1), (0,-1), (10,-1), (10,1), and (0,1) again when closed.
        /// </summary>
        public static List<Point3d> RecOffsetTo(this Point3d _p1, Point3d _p2, double left, bool extend = true,
            bool closed = true)
        {
            Point3d p1 = _p1;
            Point3d p2 = _p2;

            // Coincident p1 and p2 give a zero vector here, so the points should differ.
            Vector3d v = p1.GetVectorTo(p2).GetNormal();

            if (extend)
            {
                p1 -= v * left;
                p2 += v * left;
            }

            // The perpendiculars are rotations of the unit direction about the world Z axis, so
            // the rectangle lies in a plane parallel to XY.
            Point3d r1 = p1 + v.RotateBy(0.5 * Math.PI, Vector3d.ZAxis) * left;
            Point3d r2 = p1 + v.RotateBy(-0.5 * Math.PI, Vector3d.ZAxis) * left;
            Point3d r3 = p2 + v.RotateBy(0.5 * Math.PI, Vector3d.ZAxis) * left;
            Point3d r4 = p2 + v.RotateBy(-0.5 * Math.PI, Vector3d.ZAxis) * left;

            List<Point3d> pts = new List<Point3d>() { r1, r2, r4, r3 };
            if (closed) pts.Add(r1);
            return pts;
        }

        /// <summary>
        /// Bulge is tan(sweep/4); any curve that is not an Arc gives 0. Example: start 3π/2 and end
        /// π/2 give angle −π/2 and sweep π, so the bulge is tan(π/4) = 1. With clockwise set, the
        /// sign is negated.
        /// </summary>
        public static double BulgeFromCurve(this Curve cv, bool clockwise)
        {
            double bulge = 0;
            Arc arc = cv as Arc;
            if (arc != null)
            {
                double angle;
                // 8·atan(1) is 2π. An arc whose start angle is larger than its end angle crosses
                // angle 0, so its start is shifted down a full turn to keep the sweep positive.
                if (arc.StartAngle > arc.EndAngle)
                    angle = arc.StartAngle - 8 * Math.Atan(1);
                else angle = arc.StartAngle;
                bulge = Math.Tan((arc.EndAngle - angle) / 4);
                if (clockwise) bulge = -bulge;
            }

            return bulge;
        }

        /// <summary>
        /// Repeats passes over cvs. Closed curves move straight into the result. The first open
        /// curve seeds a polyline, which grows forward from its end by taking curves whose
        /// StartPoint equals the current point, then is reversed, grown the same way from its other
        /// end, and reversed back. Consumed curves are removed from cvs and disposed. With
        /// samelayer, only curves on the seed's layer are taken.
        /// </summary>
        public static DBObjectCollection TryCombineRoute(DBObjectCollection cvs, bool samelayer)
        {
            DBObjectCollection res = new DBObjectCollection();
            if (cvs.Count < 2) return cvs;
            // A default Plane supplies the 2D coordinates for the vertices and, through
            // PlaneToWorld, maps the finished polyline back; it is disposed by the using block.
            Plane plane = new Plane();
            using (plane)
            {
                bool first = false;
                while (!first && cvs.Count > 0)
                {
                    int count = 0;
                    int countnull = 0;
                    int ifirst = -1;

                    for (int k = 0; k < cvs.Count; k++)
                    {
                        Curve fcv = cvs[k] as Curve;
                        if (fcv == null)
                            countnull++;
                        else
                        {
                            // Curves whose ends lie within 1e-9 of each other count as closed and
                            // are passed through unchanged.
                            if (fcv.Closed || fcv.StartPoint.DistanceTo(fcv.EndPoint) < 0.000000001)
                            {
                                res.Add(fcv);
                                cvs.Remove(fcv);
                                // Stepping k back after a removal keeps the next item, which has
                                // shifted into slot k, from being skipped.
                                k--;
                            }
                            else
                            {
                                count++;
                                if (ifirst == -1) ifirst = k;
                            }
                        }
                    }

                    if (ifirst >= 0)
                    {
                        Curve crv = (Curve)cvs[ifirst];
                        ;
                        Polyline pl = new Polyline();
                        // The seed's own bulge goes on the first vertex. BulgeFromCurve(false)
                        // gives an arc its positive counterclockwise bulge and any other curve 0.
                        pl.AddVertexAt(pl.NumberOfVertices, crv.StartPoint.Convert2d(plane),
                            crv.BulgeFromCurve(false), 0, 0);
                        pl.AddVertexAt(pl.NumberOfVertices, crv.EndPoint.Convert2d(plane), 0, 0, 0);
                        cvs.Remove(crv);

                        // The end point and the layer are read before Dispose, because the seed
                        // cannot be used afterwards.
                        Point3d pt = crv.EndPoint;
                        pl.Layer = crv.Layer;
                        crv.Dispose();

                        int count1 = cvs.Count + 1;
                        // The break below means each pass consumes at most one curve. count1 holds
                        // the count from before the pass, so the loop stops after a pass that
                        // removes nothing or when only non-curves remain.
                        while (cvs.Count > countnull && cvs.Count < count1)
                        {
                            count1 = cvs.Count;
                            foreach (DBObject dbobj in cvs)
                            {
                                Curve cv = dbobj as Curve;
                                if (cv == null || (samelayer && cv.Layer != pl.Layer)) continue;
                                //cv not null
                                if (cv.StartPoint == pt)
                                {
                                    // The bulge is set on the current last vertex, the start of
                                    // the new segment, before the segment's far end is appended as
                                    // a new vertex.
                                    double bulge = cv.BulgeFromCurve(cv.EndPoint == pt);
                                    if (bulge != 0) pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge);
                                    if (cv.StartPoint == pt)
                                        pt = cv.EndPoint;
                                    else pt = cv.StartPoint;
                                    pl.AddVertexAt(pl.NumberOfVertices, pt.Convert2d(plane), 0, 0, 0);
                                    cvs.Remove(cv);
                                    cv.Dispose();
                                    break;
                                }
                            }
                        }

                        // Reversing flips the vertex order and the bulge signs, so the route's
                        // original start becomes its end and the same append logic can extend that
                        // side.
                        pl.ReverseCurve();
                        pt = pl.EndPoint;
                        count1 = cvs.Count + 1;
                        while (cvs.Count > countnull && cvs.Count < count1)
                        {
                            count1 = cvs.Count;
                            foreach (DBObject dbobj in cvs)
                            {
                                Curve cv = dbobj as Curve;
                                if (cv == null || (samelayer && cv.Layer != pl.Layer)) continue;
                                //cv not null
                                if (cv.StartPoint == pt)
                                {
                                    double bulge = cv.BulgeFromCurve(cv.EndPoint == pt);
                                    if (bulge != 0) pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge);
                                    if (cv.StartPoint == pt)
                                        pt = cv.EndPoint;
                                    else pt = cv.StartPoint;
                                    pl.AddVertexAt(pl.NumberOfVertices, pt.Convert2d(plane), 0, 0, 0);
                                    cvs.Remove(cv);
                                    cv.Dispose();
                                    break;
                                }
                            }
                        }

                        // The second reverse restores the seed's direction before the 2D plane
                        // coordinates are mapped back to world.
                        pl.ReverseCurve();
                        pl.TransformBy(Matrix3d.PlaneToWorld(plane));
                        res.Add(pl);
                        // Once only non-curves are left in cvs, the outer loop ends after this
                        // pass.
                        if (cvs.Count == countnull) first = true;
                    }

                    // Non-curve leftovers that are Regions are replaced by their boundary
                    // polylines from GetPolylines, and each region is removed and disposed.
                    if (countnull > 0 && cvs.Count > 0)
                    {
                        foreach (DBObject dbobj in cvs)
                        {
                            Region reg = dbobj as Region;
                            if (reg != null)
                            {
                                DBObjectCollection dbs = reg.GetPolylines();
                                foreach (DBObject db in dbs) res.Add(db);
                                cvs.Remove(reg);
                                reg.Dispose();
                            }
                        }
                    }


                    if (cvs.Count == 0) first = true;
                }
            }

            return res;
        }


        /// <summary>
        /// Explodes the curve into its segments and chains them back, merging only the pieces that
        /// run in the same direction.
        /// </summary>
        public static DBObjectCollection TryCombineOnDirection(this Curve pl0)
        {
            DBObjectCollection cvs = pl0.Explode();
            return cvs.TryCombineOnDirection();
        }

        /// <summary>
        /// Chains like TryCombineRoute, but a candidate may meet the current point at either end
        /// and must pass IsCodirectionalTo against the growing polyline within 1e-4. recombine is
        /// always true here, so that check always applies. Regions are not expanded, and a failure
        /// to set the layer is ignored.
        /// </summary>
        public static DBObjectCollection TryCombineOnDirection(this DBObjectCollection cvs)
        {
            bool recombine = true;
            DBObjectCollection res = new DBObjectCollection();
            if (cvs.Count < 2) return cvs;
            Plane plane = new Plane();
            using (plane)
            {
                bool first = false;
                while (!first && cvs.Count > 0)
                {
                    int count = 0;
                    int countnull = 0;
                    int ifirst = -1;

                    for (int k = 0; k < cvs.Count; k++)
                    {
                        Curve fcv = cvs[k] as Curve;
                        if (fcv == null)
                            countnull++;
                        else
                        {
                            if (fcv.Closed || fcv.StartPoint.DistanceTo(fcv.EndPoint) < 0.000000001)
                            {
                                res.Add(fcv);
                                cvs.Remove(fcv);
                                k--;
                            }
                            else
                            {
                                count++;
                                if (ifirst == -1) ifirst = k;
                            }
                        }
                    }

                    if (ifirst >= 0)
                    {
                        Curve crv = (Curve)cvs[ifirst];
                        ;
                        Polyline pl = new Polyline();
                        pl.AddVertexAt(pl.NumberOfVertices, crv.StartPoint.Convert2d(plane),
                            crv.BulgeFromCurve(false), 0, 0);
                        pl.AddVertexAt(pl.NumberOfVertices, crv.EndPoint.Convert2d(plane), 0, 0, 0);
                        cvs.Remove(crv);

                        Point3d pt = crv.EndPoint;
                        try
                        {
                            pl.Layer = crv.Layer;
                        }
                        catch
                        {
                        }

                        crv.Dispose();

                        int count1 = cvs.Count + 1;
                        while (cvs.Count > countnull && cvs.Count < count1)
                        {
                            count1 = cvs.Count;
                            foreach (DBObject dbobj in cvs)
                            {
                                Curve cv = dbobj as Curve;
                                // The check is made against the whole growing polyline, not only
                                // its last segment.
                                if (cv == null || (recombine && !cv.IsCodirectionalTo(pl, 0.0001))) continue;
                                //cv not null
                                if (cv.StartPoint == pt || cv.EndPoint == pt)
                                {
                                    double bulge = cv.BulgeFromCurve(cv.EndPoint == pt);
                                    if (bulge != 0) pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge);
                                    if (cv.StartPoint == pt)
                                        pt = cv.EndPoint;
                                    else pt = cv.StartPoint;
                                    // On the forward side the last vertex is replaced instead of
                                    // kept, so a codirectional run collapses into one segment.
                                    // Example: (0,0)-(1,0) followed by (1,0)-(3,0) gives
                                    // (0,0)-(3,0).
                                    pl.RemoveVertexAt(pl.NumberOfVertices - 1);
                                    pl.AddVertexAt(pl.NumberOfVertices, pt.Convert2d(plane), 0, 0, 0);
                                    cvs.Remove(cv);
                                    cv.Dispose();
                                    break;
                                }
                            }
                        }

                        pl.ReverseCurve();
                        pt = pl.EndPoint;
                        count1 = cvs.Count + 1;
                        while (cvs.Count > countnull && cvs.Count < count1)
                        {
                            count1 = cvs.Count;
                            foreach (DBObject dbobj in cvs)
                            {
                                Curve cv = dbobj as Curve;
                                if (cv == null || (recombine && !cv.IsCodirectionalTo(pl, 0.0001))) continue;
                                //cv not null
                                if (cv.StartPoint == pt || cv.EndPoint == pt)
                                {
                                    double bulge = cv.BulgeFromCurve(cv.EndPoint == pt);
                                    if (bulge != 0) pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge);
                                    if (cv.StartPoint == pt)
                                        pt = cv.EndPoint;
                                    else pt = cv.StartPoint;
                                    // On the reversed side the new end is appended without
                                    // removing a vertex, so the joints there stay as vertices.
                                    pl.AddVertexAt(pl.NumberOfVertices, pt.Convert2d(plane), 0, 0, 0);
                                    cvs.Remove(cv);
                                    cv.Dispose();
                                    break;
                                }
                            }
                        }

                        pl.ReverseCurve();

                        pl.TransformBy(Matrix3d.PlaneToWorld(plane));
                        res.Add(pl);
                        if (cvs.Count == countnull) first = true;
                    }

                    if (cvs.Count == 0) first = true;
                }
            }

            return res;
        }

        /// <summary>
        /// Passes the list through the DBObjectCollection version with its default arguments, then
        /// turns the result back into a typed list.
        /// </summary>
        public static List<T> TryCombine<T>(this List<T> cvs, bool samelayer = false) where T : Curve =>
            cvs.ToCollection().TryCombine().ToList<T>();

        /// <summary>
        /// The main chaining routine used across this class. Endpoints match within 1e-6 at either
        /// end of a candidate. The seed's XData goes to the new polyline, and vertices keep raw X
        /// and Y via To2d. Removed curves are not disposed, so they stay owned by the caller.
        /// Regions are replaced by their polylines. With fewer than two items, the same collection
        /// is returned.
        /// </summary>
        public static DBObjectCollection TryCombine(this DBObjectCollection cvs, bool samelayer = false)
        {
            DBObjectCollection res = new DBObjectCollection();
            if (cvs.Count < 2) return cvs;
            bool first = false;
            while (!first && cvs.Count > 0)
            {
                int count = 0;
                int countnull = 0;
                int ifirst = -1;

                for (int k = 0; k < cvs.Count; k++)
                {
                    Curve fcv = cvs[k] as Curve;
                    if (fcv == null)
                        countnull++;
                    else
                    {
                        // Closed curves, or curves whose ends lie within 1e-6, go to the result as
                        // they are and are not rebuilt.
                        if (fcv.Closed || fcv.StartPoint.DistanceTo(fcv.EndPoint) < 0.000001)
                        {
                            res.Add(fcv);
                            cvs.Remove(fcv);
                            k--;
                        }
                        else
                        {
                            count++;
                            if (ifirst == -1) ifirst = k;
                        }
                    }
                }

                if (ifirst >= 0)
                {
                    Curve crv = (Curve)cvs[ifirst];
                    ;
                    Polyline pl = new Polyline();
                    // XData is copied before the vertices are added, so the merged polyline
                    // carries the seed's data and not that of the curves joined later.
                    pl.XData = crv.XData;
                    pl.AddVertexAt(pl.NumberOfVertices, crv.StartPoint.To2d(), crv.BulgeFromCurve(false), 0, 0);
                    pl.AddVertexAt(pl.NumberOfVertices, crv.EndPoint.To2d(), 0, 0, 0);
                    cvs.Remove(crv);

                    Point3d pt = crv.EndPoint;
                    try
                    {
                        pl.Layer = crv.Layer;
                    }
                    catch
                    {
                    }

                    int count1 = cvs.Count + 1;
                    while (cvs.Count > countnull && cvs.Count < count1)
                    {
                        count1 = cvs.Count;
                        foreach (DBObject dbobj in cvs)
                        {
                            Curve cv = dbobj as Curve;
                            if (cv == null || (samelayer && cv.Layer != pl.Layer)) continue;
                            //cv not null
                            if (cv.StartPoint.Equal(pt, 0.000001) || cv.EndPoint.Equal(pt, 0.000001))
                            {
                                // A candidate met at its EndPoint is walked backward, so its bulge
                                // is negated. Example: an arc with bulge 0.5 walked from end to
                                // start contributes −0.5.
                                double bulge = cv.BulgeFromCurve(cv.EndPoint.Equal(pt, 0.000001));
                                if (bulge != 0) pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge);
                                // The next search point is the candidate's far end: its EndPoint
                                // when it was met at its start, otherwise its StartPoint.
                                if (cv.StartPoint.Equal(pt, 0.000001))
                                    pt = cv.EndPoint;
                                else pt = cv.StartPoint;
                                pl.AddVertexAt(pl.NumberOfVertices, pt.To2d(), 0, 0, 0);
                                cvs.Remove(cv);
                                break;
                            }
                        }
                    }

                    pl.ReverseCurve();
                    pt = pl.EndPoint;
                    count1 = cvs.Count + 1;
                    while (cvs.Count > countnull && cvs.Count < count1)
                    {
                        count1 = cvs.Count;
                        foreach (DBObject dbobj in cvs)
                        {
                            Curve cv = dbobj as Curve;
                            if (cv == null || (samelayer && cv.Layer != pl.Layer)) continue;
                            //cv not null
                            if (cv.StartPoint.Equal(pt, 0.000001) || cv.EndPoint.Equal(pt, 0.000001))
                            {
                                double bulge = cv.BulgeFromCurve(cv.EndPoint.Equal(pt, 0.000001));
                                if (bulge != 0) pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge);
                                if (cv.StartPoint.Equal(pt, 0.000001))
                                    pt = cv.EndPoint;
                                else pt = cv.StartPoint;
                                pl.AddVertexAt(pl.NumberOfVertices, pt.To2d(), 0, 0, 0);
                                cvs.Remove(cv);
                                break;
                            }
                        }
                    }

                    pl.ReverseCurve();
                    res.Add(pl);
                    if (cvs.Count == countnull) first = true;
                }

                if (countnull > 0 && cvs.Count > 0)
                {
                    foreach (DBObject dbobj in cvs)
                    {
                        Region reg = dbobj as Region;
                        if (reg != null)
                        {
                            // The region's polylines come from GetPolylines, which calls back into
                            // TryCombine, so nested boundaries are chained as well.
                            res.Add(reg.GetPolylines());
                            cvs.Remove(reg);
                        }
                    }
                }


                if (cvs.Count == 0) first = true;
            }

            return res;
        }

        /// <summary>
        /// Returns an empty collection for a null or zero-area region. Otherwise it explodes the
        /// region, replaces any nested sub-regions recursively with their polylines, and chains all
        /// the pieces with TryCombine.
        /// </summary>
        public static DBObjectCollection GetPolylines(this Region reg)
        {
            DBObjectCollection res = new DBObjectCollection();
            if (reg == null || reg.Area == 0) return res;
            DBObjectCollection dbs = reg.Explode();
            // Iterates over a snapshot list because dbs gains and loses items inside the loop.
            foreach (DBObject dbobj in dbs.Cast<DBObject>().ToList())
            {
                Region reg1 = dbobj as Region;
                if (reg1 != null) { dbs.Add(reg1.GetPolylines()); dbs.Remove(reg1); }
            }

            return dbs.TryCombine();
        }
        #endregion

        #region Create
        /// <summary>
        /// Converts the hatch loops the same way as GetBoundaries, with the same plane mapping and
        /// layer and colour copy, but it never runs TryCombine. Segment loops therefore come back
        /// as separate Line, Arc, Circle, Ellipse and Spline entities.
        /// </summary>
        public static DBObjectCollection From(this Hatch hatch)
        {
            DBObjectCollection nes = new DBObjectCollection();
            Plane wcsPlane = hatch.GetPlane();
            int cLoops = hatch.NumberOfLoops;
            for (int cLoop = 0; cLoop < cLoops; cLoop++)
            {
                HatchLoop hl = hatch.GetLoopAt(cLoop);
                if (hl.IsPolyline)
                {
                    Polyline pl = new Polyline();
                    int i = 0;
                    foreach (BulgeVertex bv in hl.Polyline)
                    {
                        pl.AddVertexAt(i++, bv.Vertex, bv.Bulge, 0, 0);
                    }

                    nes.Add(pl);
                }
                else
                {
                    foreach (Curve2d cv in hl.Curves)
                    {
                        LineSegment2d line = cv as LineSegment2d;
                        CircularArc2d arc = cv as CircularArc2d;
                        EllipticalArc2d elipArc = cv as EllipticalArc2d;
                        NurbCurve2d nurCurve = cv as NurbCurve2d;

                        if (line != null)
                        {
                            Line lne = new Line(line.StartPoint.To3d(), line.EndPoint.To3d());
                            nes.Add(lne);
                        }
                        else if (arc != null)
                        {
                            if (arc.IsClosed() || Math.Abs(arc.EndAngle - arc.StartAngle) < 0.00001)
                            {
                                Circle cir = new Circle(new Point3d(wcsPlane, arc.Center), wcsPlane.Normal, arc.Radius);
                                nes.Add(cir);
                            }
                            else
                            {
                                if (arc.IsClockWise)
                                {
                                    arc = arc.GetReverseParameterCurve() as CircularArc2d;
                                }
                                double ang = new Vector3d(wcsPlane, arc.ReferenceVector).AngleOnPlane(wcsPlane);
                                double ang1 = arc.StartAngle + ang;
                                double ang2 = arc.EndAngle + ang;
                                Arc arc3d = new Arc(new Point3d(wcsPlane, arc.Center), wcsPlane.Normal,
                                    arc.Radius, ang1, ang2);
                                nes.Add(arc3d);
                            }
                        }
                        else if (elipArc != null)
                        {
                            Ellipse elip = new Ellipse(new Point3d(wcsPlane, elipArc.Center), wcsPlane.Normal,
                                new Vector3d(wcsPlane, elipArc.MajorAxis) * elipArc.MajorRadius,
                                elipArc.MinorRadius / elipArc.MajorRadius, elipArc.StartAngle, elipArc.EndAngle);

                            elip.GetType().InvokeMember("StartParam",
                                BindingFlags.SetProperty, null,
                                elip, new object[] { elipArc.StartAngle });
                            elip.GetType().InvokeMember("EndParam",
                                BindingFlags.SetProperty, null,
                                elip, new object[] { elipArc.EndAngle });
                            nes.Add(elip);
                        }
                        else if (nurCurve != null)
                        {
                            if (nurCurve.HasFitData)
                            {
                                NurbCurve2dFitData fitData = nurCurve.FitData;
                                using (var pline = new Point3dCollection())
                                {
                                    foreach (Point2d pnt in fitData.FitPoints) pline.Add(new Point3d(wcsPlane, pnt));

                                    Spline spline = new Spline(pline, new Vector3d(wcsPlane, fitData.StartTangent),
                                        new Vector3d(wcsPlane, fitData.EndTangent), fitData.Degree,
                                        fitData.FitTolerance.EqualPoint);
                                    nes.Add(spline);
                                }
                            }
                            else
                            {
                                NurbCurve2dData data = nurCurve.DefinitionData;
                                using (var pline = new Point3dCollection())
                                {
                                    DoubleCollection knots = new DoubleCollection(data.Knots.Count);
                                    foreach (Point2d ctpnt in data.ControlPoints) pline.Add(new Point3d(wcsPlane, ctpnt));

                                    foreach (double num in data.Knots) knots.Add(num);

                                    double d = 0.0;
                                    Spline spline = new Spline(data.Degree, data.Rational,
                                        nurCurve.IsClosed(), nurCurve.IsPeriodic(out d), pline,
                                        knots, data.Weights, data.Knots.Tolerance, data.Knots.Tolerance);
                                    nes.Add(spline);
                                }
                            }
                        }
                    }
                }
            }

            foreach (DBObject db in nes)
            {
                Entity ent = db as Entity;

                try
                {
                    ent.Layer = hatch.Layer;
                    ent.ColorIndex = hatch.ColorIndex;
                }
                catch
                {
                }
            }

            return nes;
        }
        #endregion

        #region Create

        /// <summary>
        /// Projects each point onto the curve, gathers the distinct parameters, sorts them
        /// ascending, and splits the curve there. Every piece gets the original XData. A point
        /// whose projection throws is skipped. A non-curve or a failed split gives an empty
        /// collection.
        /// </summary>
        public static DBObjectCollection BreakByPoints(DBObject db, Point3dCollection pts)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            Curve cv = db as Curve;
            if (cv == null) return dbs;
            ResultBuffer xdata = cv.XData;
            DoubleCollection pars = new DoubleCollection();
            foreach (Point3d pt in pts)
            {
                try
                {
                    Point3d p = cv.GetClosestPointTo(pt, false);
                    // Duplicate parameters are dropped by exact equality. Example: points
                    // projecting to 2.5, 1.0 and 2.5 leave {2.5, 1.0}, which the sort below turns
                    // into {1.0, 2.5}.
                    if (!pars.Contains(cv.GetParameterAtPoint(p))) pars.Add(cv.GetParameterAtPoint(p));
                }
                catch
                {
                }
            }

            if (pars.Count > 1)
            {
                // An exchange sort that puts the parameters in ascending order before they are
                // passed to GetSplitCurves.
                for (int i = 0; i < pars.Count - 1; i++)
                {
                    for (int j = i + 1; j < pars.Count; j++)
                        if (pars[i] > pars[j])
                        {
                            double d = pars[i];
                            pars[i] = pars[j];
                            pars[j] = d;
                        }
                }
            }

            try
            {
                DBObjectCollection dbs1 = cv.GetSplitCurves(pars);
                foreach (DBObject dbb in dbs1)
                {
                    Entity curv = dbb as Entity;
                    if (curv == null) continue;
                    curv.XData = xdata;
                    dbs.Add(curv);
                }
            }
            catch
            {
            }

            return dbs;
        }
        #endregion

        #region Modify Pl

        /// <summary>
        /// Opens the curve for write, then tries to extend its start to p. If that throws, it tries
        /// the end and returns false. It returns true when the start was extended, and also when
        /// both attempts failed.
        /// </summary>
        public static bool TryExtend(Curve c, Point3d p)
        {
            bool res = true;
            try
            {
                // The failure is ignored, for example when the curve is not open through a
                // transaction, and the Extend calls then decide the outcome.
                c.UpgradeOpen();
            }
            catch
            {
            }

            try
            {
                c.Extend(true, p);
            }
            catch
            {
                try
                {
                    c.Extend(false, p);
                    res = false;
                }
                catch
                {
                }
            }

            return res;
        }
        #endregion

        #region Create
        /// <summary>
        /// Each entry describes one piece. Two distinct points make a straight polyline. Four
        /// points make an Arc centred at pts[3] with radius |pts[3]pts[0]| and angles toward pts[0]
        /// and pts[2]; pts[1] is not read. The pieces are chained with TryCombine and the first
        /// result is returned if it is a Polyline, else null; a list with fewer than two entries
        /// also gives null.
        /// </summary>
        public static Polyline FromVertexs(List<Point3dCollection> ptss)
        {
            Polyline res = null;
            if (ptss.Count > 1)
            {
                var dbs = new DBObjectCollection();
                foreach (var pts in ptss)
                {
                    if (pts.Count == 2 && pts.Dist(0, 1) > 0.0)
                    {
                        Polyline pt = pts.FromVertexs();
                        dbs.Add(pt);
                    }
                    else if (pts.Count == 4 && pts.Dist(0, 2) > 0.0)
                    {
                        Arc arc = new Arc(pts[3], pts[3].DistanceTo(pts[0]), pts[3].GetAngleTo(pts[0]),
                            pts[3].GetAngleTo(pts[2]));
                        dbs.Add(arc);
                    }
                }

                if (dbs.Count > 0)
                    dbs = dbs.TryCombine();

                if (dbs.Count > 0)
                    res = dbs[0] as Polyline;
            }

            return res;
        }

        /// <summary>
        /// Drops Z and gives null for fewer than two points. The sequence is enumerated twice, once
        /// by Count() and once by the loop.
        /// </summary>
        public static Polyline FromVertexs(this IEnumerable<Point3d> pts, bool closed = false)
        {
            Polyline res = null;
            if (pts.Count() > 1)
            {
                res = new Polyline();
                int i = 0;
                foreach (Point3d pt in pts)
                {
                    res.AddVertexAt(i++, new Point2d(pt.X, pt.Y), 0, 0, 0);
                }

                res.Closed = closed;
            }

            return res;
        }

        /// <summary>
        /// Open polyline with Z dropped; fewer than two points give null.
        /// </summary>
        public static Polyline FromVertexs(params Point3d[] pts)
        {
            Polyline res = null;
            if (pts.Length > 1)
            {
                res = new Polyline();
                int i = 0;
                foreach (Point3d pt in pts)
                {
                    res.AddVertexAt(i++, new Point2d(pt.X, pt.Y), 0, 0, 0);
                }
            }

            return res;
        }

        public static Polyline FromVertexs(params Point2d[] pts)
        {
            Polyline res = null;
            if (pts.Length > 1)
            {
                res = new Polyline(pts.Length);
                int i = 0;
                foreach (Point2d pt in pts)
                {
                    res.AddVertexAt(i++, pt, 0, 0, 0);
                }
            }

            return res;
        }

        public static Polyline FromVertexs(this Point3dCollection pts)
        {
            Polyline res = null;
            if (pts.Count > 1)
            {
                res = new Polyline(pts.Count);
                int i = 0;
                foreach (Point3d pt in pts)
                {
                    res.AddVertexAt(i++, new Point2d(pt.X, pt.Y), 0, 0, 0);
                }
            }

            return res;
        }

        /// <summary>
        /// Builds the same open polyline as FromVertexs(Point3dCollection), with Z dropped.
        /// </summary>
        public static Polyline ToPolyline(this Point3dCollection pts)
        {
            Polyline res = null;
            if (pts.Count > 1)
            {
                res = new Polyline(pts.Count);
                int i = 0;
                foreach (Point3d pt in pts)
                {
                    res.AddVertexAt(i++, new Point2d(pt.X, pt.Y), 0, 0, 0);
                }
            }

            return res;
        }


        public static Polyline FromVertexs(Point2dCollection pts)
        {
            Polyline res = null;
            if (pts.Count > 1)
            {
                res = new Polyline(pts.Count);
                int i = 0;
                foreach (Point2d pt in pts)
                {
                    res.AddVertexAt(i++, pt, 0, 0, 0);
                }
            }

            return res;
        }

        public static Polyline ToPolyline(this Extents3d ext) => ext.MinPoint.FromExtents(ext.MaxPoint);
        public static Polyline FromExtents(this Extents3d ext) => ext.MinPoint.FromExtents(ext.MaxPoint);

        public static Polyline FromExtents(this Point3d MinPoint, Point3d MaxPoint)
        {
            // The five points repeat MinPoint, so the outline is closed by a duplicate vertex
            // while the polyline's Closed flag stays false.
            return new Point3d[] {
                MinPoint,
                new Point3d(MinPoint.X, MaxPoint.Y, 0),
                MaxPoint,
                new Point3d(MaxPoint.X, MinPoint.Y, 0),
                MinPoint}.FromVertexs();
        }

        /// <summary>
        /// Ordering is by distance along the curve from its start, after exact duplicate points are
        /// removed. The sequence is lazy, so GetDistAtPoint runs only when the result is
        /// enumerated.
        /// </summary>
        public static IEnumerable<Point3d> OrderPointsOnCurve(Curve curve, Point3dCollection pointsOnCurve)
        {
            if (curve == null) throw new ArgumentNullException(nameof(curve));
            if (pointsOnCurve == null) throw new ArgumentNullException("input");
            if (pointsOnCurve.Count == 0) return Enumerable.Empty<Point3d>();
            return pointsOnCurve.Cast<Point3d>().Distinct().OrderBy(p => curve.GetDistAtPoint(p));
        }

        public static DBObjectCollection GetIntersectionCurves(Curve curve, Entity entity)
        {
            if (curve == null) throw new ArgumentNullException(nameof(curve));
            if (entity == null) throw new ArgumentNullException(nameof(entity));
            var pts = new Point3dCollection();
            // Only intersections lying on both the curve and the entity are collected, and the
            // sorted points are then used to split the curve into pieces in order.
            curve.IntersectWith(entity, Intersect.OnBothOperands, pts, default(IntPtr), default(IntPtr));
            if (pts.Count > 0)
            {
                return curve.GetSplitCurves(new Point3dCollection(OrderPointsOnCurve(curve, pts).ToArray()));
            }
            else
                return new DBObjectCollection();
        }


        /// <summary>
        /// Splits Bound_Curve where it crosses pl. With several pieces, they are sorted longest
        /// first and the second longest is chosen; with one piece, that piece is used. pl is then
        /// split by the chosen piece, and each resulting Polyline is closed through the chosen
        /// piece's inner vertices.
        /// </summary>
        public static DBObjectCollection SplitCurveByCurve(Curve pl, Curve Bound_Curve)
        {
            DBObjectCollection res = new DBObjectCollection();
            DBObjectCollection inter = GetIntersectionCurves(Bound_Curve, pl);
            Curve boundary = null;
            if (inter.Count > 1)
            {
                // Exchange sort into descending length. Example: lengths 3, 7, 5 become 7, 5, 3,
                // so the piece of length 5 is chosen.
                for (int i = 0; i < inter.Count - 1; i++)
                {
                    for (int j = i + 1; j < inter.Count; j++)
                    {
                        Curve p1 = inter[i] as Curve;
                        Curve p2 = inter[j] as Curve;
                        if (Length(p1) < Length(p2))
                        {
                            inter[i] = p2;
                            inter[j] = p1;
                        }
                    }
                }

                boundary = inter[1] as Curve;
            }
            else
                boundary = inter[0] as Curve;

            Point3dCollection bcoor = Coords.Get(boundary);
            inter = GetIntersectionCurves(pl, boundary);
            foreach (DBObject db in inter)
            {
                var pol = db as Polyline;
                if (bcoor.Count > 2)
                {
                    // The boundary coordinates are reversed when this piece does not end at their
                    // first point. The reversed order is kept for the following pieces.
                    if (pol.EndPoint.DistanceTo(bcoor[0]) > 0.000001) bcoor = Coords.Reverse(bcoor);
                    // The first and last boundary points are skipped because they coincide with
                    // the piece's own ends.
                    for (int i = 1; i < bcoor.Count - 1; i++)
                    {
                        pol.AddVertexAt(pol.NumberOfVertices, new Point2d(bcoor[i].X, bcoor[i].Y), 0, 0, 0);
                    }
                }

                pol.Closed = true;
                res.Add(pol);
            }

            return res;
        }
        #endregion
        #region Props

        public static bool AddVertex(Curve cv, Point3d p)
        {
            Polyline pl = cv as Polyline;
            if (pl != null)
            {
                Point3d pt = pl.GetClosestPointTo(p, false);
                double par = pl.GetParameterAtPoint(pt);
                // The vertex goes in after the segment containing the closest point. Example:
                // parameter 1.4 becomes index 2, between vertices 1 and 2. A parameter of exactly
                // 0 inserts at the front.
                pl.AddVertexAt(par == 0 ? 0 : (int)Math.Ceiling(par), new Point2d(p.X, p.Y), 0, 0, 0);
            }
            else
            {
                Polyline3d poln = cv as Polyline3d;

                if (poln != null)
                {
                    Point3d pt = poln.GetClosestPointTo(p, false);
                    double par = poln.GetParameterAtPoint(pt);
                }
            }

            return true;
        }

        public static double Length(ObjectId id)
        {
            double res = 0;
            // Reads through a short transaction on the active document's database. Any failure
            // leaves 0, and the read-only transaction is still committed.
            using (Transaction tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
                       .StartTransaction())
            {
                try
                {
                    Curve cv = tr.GetObject(id, OpenMode.ForRead) as Curve;
                    res = Length(cv);
                }
                catch
                {
                }

                tr.Commit();
            }

            return res;
        }

        public static double Area(ObjectId id)
        {
            double res = 0.0;
            // Uses the working database, unlike Length(ObjectId), which uses the active document's
            // database.
            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                try
                {
                    DBObject db = tr.GetObject(id, OpenMode.ForRead);
                    res = Area(db);
                }
                catch
                {
                }

                tr.Commit();
            }

            return res;
        }


        /// <summary>
        /// Curves and Regions report their Area property; null and any other type give 0.
        /// </summary>
        public static double Area(DBObject db)
        {
            if (db == null) return 0;
            Curve cv = db as Curve;
            if (cv != null) return cv.Area;
            Region reg = db as Region;
            if (reg != null) return reg.Area;
            return 0;
        }

        /// <summary>
        /// Matching is on the exact type, so subclasses and other curves such as Circle or Ellipse
        /// return 0. Spline length is the difference of its distances at the end and start
        /// parameters.
        /// </summary>
        public static double Length(Curve cv)
        {
            if (cv == null) return 0;
            if (cv.GetType() == typeof(Line)) return (cv as Line).Length;
            if (cv.GetType() == typeof(Polyline)) return (cv as Polyline).Length;
            if (cv.GetType() == typeof(Polyline2d)) return (cv as Polyline2d).Length;
            if (cv.GetType() == typeof(Polyline3d)) return (cv as Polyline3d).Length;
            if (cv.GetType() == typeof(Arc)) return (cv as Arc).Length;
            if (cv.GetType() == typeof(Spline))
            {
                Spline sp = cv as Spline;
                double d = sp.GetDistanceAtParameter(sp.StartParam);
                double d1 = sp.GetDistanceAtParameter(sp.EndParam);
                return d1 - d;
            }

            return 0;
        }

        /// <summary>
        /// Takes the absolute difference of the two directions at pt and folds it into 0..π.
        /// Example: 6.1 and 0.2 differ by 5.9, which folds to 2π − 5.9 ≈ 0.38.
        /// </summary>
        public static double InternalAngle(Curve cv1, Curve cv2, Point3d pt)
        {
            double res = 0.0;
            double ang1 = AngleAtPoint(cv1, pt);
            double ang2 = AngleAtPoint(cv2, pt);
            res = Math.Abs(ang1 - ang2);
            if (res > Math.PI) res = 2 * Math.PI - res;

            return res;
        }

        /// <summary>
        /// Measures direction from pt toward a point one tolerance further along the curve. Within
        /// 2·tolerance of the end it steps backward instead, clamped to the start, so near the end
        /// the angle points back along the curve. Errors are printed and 0 is returned.
        /// </summary>
        public static double AngleAtPoint(Curve cur, Point3d pt, double tolerance = 0.000001)
        {
            double ang = 0;
            try
            {
                double par = cur.GetDistAtPoint(cur.GetClosestPointTo(pt, false));
                double par1 = 0;
                Point3d pt1 = pt;
                if (par < cur.GetDistAtPoint(cur.EndPoint) - 2 * tolerance)
                {
                    par1 = par + tolerance;
                    pt1 = cur.GetPointAtDist(par1);
                }
                else
                {
                    par1 = Math.Max(par - tolerance,
                        cur.GetDistAtPoint(cur.StartPoint));
                    pt1 = cur.GetPointAtDist(par1);
                }

                ang = Coords.Angle2d(pt, pt1);
            }
            catch (Exception ex)
            {
                EDs.Princ("ee=" + ex.Message + " cur:" + cur.StartPoint.ToString() + " " + cur.EndPoint.ToString(),
                    "");
            }

            return ang;
        }

        /// <summary>
        /// Returns the angle of the whole parameter span around the vertex nearest vert: [start,
        /// start+1] at the start, [end−1, end] at the end, otherwise [floor, floor+1]. Example:
        /// parameter 2.6 uses the points at 2 and 3. On polylines whole parameters are vertices.
        /// </summary>
        public static double AngleOfSegment(Curve cur, Point3d vert)
        {
            double par = cur.GetParameterAtPoint(cur.GetClosestPointTo(vert, false));
            double par1 = 0;
            if (par == cur.StartParam) par1 = par + 1;
            else if (par == cur.EndParam)
            {
                par1 = par;
                par = par1 - 1;
            }
            else
            {
                par = Math.Floor(par);
                par1 = par + 1;
            }

            return Coords.Angle2d(cur.GetPointAtParameter(par), cur.GetPointAtParameter(par1));
        }

        public static bool IntersectP(this DBObject db1, DBObject db2, Intersect itype = Intersect.OnBothOperands)
        {
            Point3dCollection res = db1.Intersects(db2, itype);
            return res.Count > 0 ? true : false;
        }

        /// <summary>
        /// True at the first member of dbs that has an intersection point with db; an empty
        /// collection gives false.
        /// </summary>
        public static bool IntersectP(this DBObject db, DBObjectCollection dbs, Intersect itype)
        {
            bool isvalid = false;
            foreach (DBObject cv in dbs)
            {
                isvalid = cv.IntersectP(db, itype);
                if (isvalid)
                {
                    break;
                }
            }

            return isvalid;
        }

        /// <summary>
        /// Index of the first member of dbs that intersects db, or −1 when none does.
        /// </summary>
        public static int IntersectWhere(this DBObject db, DBObjectCollection dbs, Intersect itype)
        {
            bool isvalid = false;
            int i = 0;
            foreach (DBObject cv in dbs)
            {
                isvalid = cv.IntersectP(db, itype);
                if (isvalid)
                {
                    return i;
                }

                i++;
            }

            return -1;
        }

        /// <summary>
        /// Only entities can intersect; if either object is not an Entity, the result is empty.
        /// </summary>
        public static Point3dCollection Intersects(this DBObject db1, DBObject db2,
            Intersect itype = Intersect.OnBothOperands)
        {
            Point3dCollection res = new Point3dCollection();
            Entity ent1 = db1 as Entity;
            Entity ent2;
            if (ent1 != null && (ent2 = (db2 as Entity)) != null)
                ent1.IntersectWith(ent2, itype, res, default(IntPtr), default(IntPtr));
            return res;
        }

        /// <summary>
        /// Checks every unordered pair once, i.e. n·(n−1)/2 pairs, and skips points already present
        /// within tol, so shared crossings are reported once.
        /// </summary>
        public static Point3dCollection Intersects(this DBObjectCollection dbs, double tol = 0.001)
        {
            Point3dCollection res = new Point3dCollection();
            for (int i = 0; i < dbs.Count - 1; i++)
            {
                for (int j = i + 1; j < dbs.Count; j++)
                {
                    Curve cvi = dbs[i] as Curve;
                    Curve cvj = dbs[j] as Curve;
                    foreach (Point3d pt in cvi.IntersectWith(cvj, tol))
                        if (!res.Contains(pt, tol))
                            res.Add(pt);
                }
            }

            return res;
        }

        public static Point3dCollection Intersects(this List<Curve> dbs, double tol = 0.001)
        {
            Point3dCollection res = new Point3dCollection();
            for (int i = 0; i < dbs.Count - 1; i++)
            {
                for (int j = i + 1; j < dbs.Count; j++)
                {
                    Curve cvi = dbs[i];
                    Curve cvj = dbs[j];
                    foreach (Point3d pt in cvi.IntersectWith(cvj, tol))
                        if (!res.Contains(pt, tol))
                            res.Add(pt);
                }
            }

            return res;
        }

        public static Point3dCollection Intersects(this DBObject db, DBObjectCollection dbs,
            Intersect itype = Intersect.OnBothOperands)
        {
            Point3dCollection res = new Point3dCollection();
            // Collects db's intersections with each member of dbs in turn through Maths.AddTo.
            foreach (DBObject act in dbs) Maths.AddTo(ref res, db.Intersects(act, itype), true);

            return res;
        }

        public static List<Point3d> Intersects<T>(this DBObject db, List<T> dbs,
            Intersect itype = Intersect.OnBothOperands) where T : DBObject
        {
            List<Point3d> res = new List<Point3d>();
            foreach (T act in dbs) res.Add(db.Intersects(act, itype).ToList());

            return res;
        }

        /// <summary>
        /// Returns the intersection as a boxed Point3d, or null when there is none. For the extend
        /// modes it picks the point nearest the real curve, measured against db1 for ExtendArgument
        /// and db2 for ExtendBoth; otherwise it returns the first point found.
        /// </summary>
        public static object FirstIntersects(this DBObject db1, DBObject db2,
            Intersect itype = Intersect.OnBothOperands)
        {
            Point3dCollection res = new Point3dCollection();
            res = db1.Intersects(db2, itype);
            if (res != null && res.Count > 0)
            {
                if (itype == Intersect.ExtendArgument || itype == Intersect.ExtendBoth)
                {
                    Curve cv = (itype == Intersect.ExtendArgument) ? db1 as Curve : db2 as Curve;
                    if (cv != null)
                    {
                        Point3d res1 = res[0];
                        double d = res1.DistanceTo(cv.GetClosestPointTo(res1, false));
                        foreach (Point3d pt in res)
                        {
                            if (pt.DistanceTo(cv.GetClosestPointTo(pt, false)) < d)
                            {
                                res1 = pt;
                                d = res1.DistanceTo(cv.GetClosestPointTo(res1, false));
                            }
                        }

                        return res1;
                    }
                }

                return res[0];
            }

            return null;
        }

        #endregion

        #region Пр и быстрый оффсет


        /// <summary>
        /// Uses the point's distance to the curve as the offset, tries both signs, and keeps the
        /// result nearer to p. The unchanged clone is returned when p lies within 0.0001 of the
        /// curve or when either offset fails.
        /// </summary>
        public static Curve TryOffset(this Curve cv, Point3d p)
        {
            Curve res = cv.Clone() as Curve;
            double d = cv.MinDist(p, false);
            if (d > 0.0001)
            {
                Curve offset = cv.TryOffset(d);
                Curve offset1 = cv.TryOffset(-d);
                if (offset != null && offset1 != null)
                {
                    res = offset;
                    if (offset1.MinDist(p, false) < offset.MinDist(p, false))
                        res = offset1;
                }
            }

            return res;
        }

        /// <summary>
        /// Same side choice as above with a given distance. A failed offset is logged and the clone
        /// is returned.
        /// </summary>
        public static Curve TryOffset(this Curve cv, double d, Point3d p)
        {
            Curve res = cv.Clone() as Curve;
            if (d > 0.0001)
            {
                Curve offset = cv.TryOffset(d);
                Curve offset1 = cv.TryOffset(-d);
                if (offset != null && offset1 != null)
                    res = offset1.MinDist(p, false) < offset.MinDist(p, false) ? offset1 : offset;
                else EDs.WriteLine("TryOffset: fail at d="+d+" "+p);
            }

            return res;
        }

        /// <summary>
        /// Positive offsets are meant to grow the enclosed area and negative ones to shrink it.
        /// Example: a square of area 100 offset by +1 whose first result has area 64 is recomputed
        /// with −1, giving area 144. Null comes back when no usable offset exists.
        /// </summary>
        public static Curve TryOffset(this Curve cv, double offset)
        {
            if (Math.Abs(offset) < 0.0001 || cv.Length().Eq(1e-10, 0.1)) return cv.Clone() as Curve;
            double a = cv.Area;
            DBObjectCollection dbs1 = cv.GetOffsetCurves(offset);
            Curve pl = null;

            // If the requested sign gives nothing, the opposite sign is tried before the area
            // check.
            if (dbs1.Count > 0)
            {
                pl = dbs1[0] as Curve;
            }
            else
            {
                dbs1 = cv.GetOffsetCurves(-offset);
                if (dbs1.Count > 0)
                {
                    pl = dbs1[0] as Curve;
                }
            }

            if (pl != null)
            {
                if (offset < 0)
                {
                    if (pl.Area > a)
                    {
                        // The first result grew the area for a negative request, so the other sign
                        // is used instead. If that also gives nothing, execution falls through to
                        // the null return.
                        dbs1 = cv.GetOffsetCurves(-offset);
                        if (dbs1.Count > 0)
                        {
                            pl = dbs1[0] as Curve;
                            return pl;
                        }
                    }
                    else return pl;
                }
                else
                {
                    if (pl.Area < a)
                    {
                        dbs1 = cv.GetOffsetCurves(-offset);
                        if (dbs1.Count > 0)
                        {
                            pl = dbs1[0] as Curve;
                            return pl;
                        }
                    }
                    else return pl;
                }
            }

            return null;
        }
        
        /// <summary>
        /// Same side choice by area as TryOffset(double), without the length check on the input
        /// curve.
        /// </summary>
        public static Curve GetFirstOffsetCurve(this Curve cv, double offset)
        {

            if (Math.Abs(offset) < 0.0001) return cv.Clone() as Curve;
            double a = cv.Area;
            DBObjectCollection dbs1 = cv.GetOffsetCurves(offset);
            Curve pl = null; 

            if (dbs1.Count > 0)
            {
                pl = dbs1[0] as Curve;
            }
            else
            {
                dbs1 = cv.GetOffsetCurves(-offset);
                if (dbs1.Count > 0)
                {
                    pl = dbs1[0] as Curve;
                }
            }

            if (pl != null)
            {
                if (offset < 0)
                {
                    if (pl.Area > a)
                    {
                        dbs1 = cv.GetOffsetCurves(-offset);
                        if (dbs1.Count > 0)
                        {
                            pl = dbs1[0] as Curve;
                            return pl;
                        }
                    }
                    else return pl;
                }
                else
                {
                    if (pl.Area < a)
                    {
                        dbs1 = cv.GetOffsetCurves(-offset);
                        if (dbs1.Count > 0)
                        {
                            pl = dbs1[0] as Curve;
                            return pl;
                        }
                    }
                    else return pl;
                }
            }

            return null;
        }

        #endregion

        #region Divide

        /// <summary>
        /// Returns the polyline's vertices with each arc segment densified at steps of min(mind,
        /// arcLength/number). Example: an arc of length 2 with the defaults uses steps of 0.1. A
        /// Polyline2d is converted and processed the same way; any other curve, or a result with
        /// fewer than two points, gives null.
        /// </summary>
        public static Point3dCollection DividePts(this Curve input, double mind = 0.1, double number = 10)
        {
            Point3dCollection res = new Point3dCollection();
            Polyline pl = input as Polyline;
            if (pl != null)
            {
                int count = pl.NumberOfVertices;
                res.Add(pl.GetPoint3dAt(0));
                // Distance 0 maps to the start parameter; par then advances by one per segment,
                // matching the polyline's vertex parameters.
                double par = pl.GetParameterAtDistance(0);
                if (count > 1)
                {
                    for (int i = 1; i < count; i++)
                    {
                        double bulge = pl.GetBulgeAt(i - 1);
                        if (bulge == 0) res.Add(pl.GetPoint3dAt(i));
                        else
                        {
                            double d1 = pl.GetDistanceAtParameter(par);
                            double dl = pl.GetDistanceAtParameter(par + 1) - pl.GetDistanceAtParameter(par);
                            double dm = Math.Min(mind, dl / number);
                            double dd = dm;
                            // Stepping stops before the segment's full length, and the segment's
                            // end vertex is added exactly afterwards.
                            while (dd < dl)
                            {
                                res.Add(pl.GetPointAtDist(d1 + dd));
                                dd += dm;
                            }

                            res.Add(pl.GetPoint3dAt(i));
                        }

                        par += 1;
                    }

                    // A closed polyline's last segment, from the last vertex back to vertex 0, is
                    // handled the same way and ends on vertex 0.
                    if (pl.Closed)
                    {
                        double bulge = pl.GetBulgeAt(count - 1);
                        if (bulge == 0) res.Add(pl.GetPoint3dAt(0));
                        else
                        {
                            double d1 = pl.GetDistanceAtParameter(par);
                            double dl = pl.GetDistanceAtParameter(par + 1) - pl.GetDistanceAtParameter(par);
                            double dm = Math.Min(mind, dl / number);
                            double dd = dm;
                            while (dd < dl)
                            {
                                res.Add(pl.GetPointAtDist(d1 + dd));
                                dd += dm;
                            }

                            res.Add(pl.GetPoint3dAt(0));
                        }
                    }
                }
            }
            else
            {
                Polyline2d pl2 = input as Polyline2d;
                if (pl2 != null)
                {
                    Polyline pl1 = new Polyline();
                    ObjectId id = ObjectId.Null;
                    // Works on a clone. When the input is not in a database the clone is added to
                    // one before conversion, and the stored copy is deleted afterwards.
                    pl2 = pl2.Clone() as Polyline2d;
                    if (input.ObjectId == ObjectId.Null) id = pl2.ToDatabase();
                    // Converts to a lightweight Polyline without moving the ObjectId, then
                    // recurses through the Polyline branch.
                    pl1.ConvertFrom(pl2, false);
                    id.Delete();
                    return pl1.DividePts(mind, number);
                }
            }

            if (res.Count < 2) return null;
            return res;
        }


        /// <summary>
        /// Builds a polyline through the densified points using Coords.Set; it returns null when
        /// DividePts gives fewer than two points.
        /// </summary>
        public static Polyline Divide(this Curve input, double mind = 0.1, double number = 10)
        {
            Polyline res = new Polyline();
            Point3dCollection pts = input.DividePts(mind, number);
            if (pts != null && pts.Count > 1)
            {
                res = new Polyline();
                Coords.Set(res, pts, null);
            }
            else return null;

            return res;
        }
        #endregion
    }
}
