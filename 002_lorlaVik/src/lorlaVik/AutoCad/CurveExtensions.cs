using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static class CurveExtensions
    {
        /// <summary>
        /// Remove straight points on polyline
        /// </summary>
        /// <param name="cv0"></param>
        /// <returns></returns>
        public static Curve RemoveStraight(this Curve cv0)
        {
            List<Curve> lcv = cv0.Explode<Curve>();
            EDs.Princ("cv0.explode=" + lcv.Count.ToString());

            DBObjectCollection dbs = new DBObjectCollection();

            // A curve that explodes into fewer than two pieces has nothing to merge, so null is
            // returned rather than the input curve.
            if (lcv.Count < 2) return null;

            bool added = false;
            while (!added && lcv.Count > 0)
            {
                int n = 0;
                int nAdded = 0;
                int i1 = -1;
                for (int indx = 0; indx < lcv.Count; indx++)
                {
                    Curve cv = lcv[indx];
                    // Null entries are counted in nAdded so that the chaining loops below stop
                    // once only nulls remain.
                    if (cv == null) { nAdded++; continue; }

                    // Closed pieces and pieces whose ends meet within 1e-6 cannot be chained end
                    // to end. They are moved to the result as they are. The index steps back
                    // because Remove shifts the next item into the current slot.
                    if (cv.Closed || cv.StartPoint.DistanceTo(cv.EndPoint) < 0.000001)
                    {
                        dbs.Add(cv);
                        lcv.Remove(cv);
                        indx--;
                        continue;
                    }
                    n++;
                    if (i1 == -1) i1 = indx;
                }

                if (i1 >= 0)
                {
                    Curve cv1 = lcv[i1];
                    Polyline pl = new Polyline() { XData = cv0.XData, LayerId = cv0.LayerId };
                    int nvert = pl.NumberOfVertices;
                    // The first piece seeds the polyline. If it is an arc, its bulge sits on the
                    // start vertex so the first segment keeps the arc shape.
                    pl.AddVertexAt(nvert, cv1.StartPoint.To2d(), cv1 is Arc arc ? arc.GetArcBulge() : 0, 0.0, 0.0);

                    pl.AddVertexAt(pl.NumberOfVertices, cv1.EndPoint.To2d(), 0, 0.0, 0.0);

                    lcv.Remove(cv1);

                    Point3d nextPt = cv1.EndPoint;
                    Curve  cv2 = cv1;
                    // nbef starts one above the count so the loop runs at least once. The loop
                    // then stops as soon as a pass removes no piece, meaning no further piece
                    // touches the open end.
                    int nbef = lcv.Count + 1;
                    while (lcv.Count > nAdded && lcv.Count < nbef)
                    {
                        nbef = lcv.Count;
                        EDs.Princ("looop cvs=" + lcv.Count(cv => cv.StartPoint.Equal(nextPt, 0.000001) || cv.EndPoint.Equal(nextPt, 0.000001)).ToString());
                        foreach (Curve cv in lcv)
                        {
                            if (cv.StartPoint.Equal(nextPt, 0.000001) || cv.EndPoint.Equal(nextPt, 0.000001))
                            {
                                // The far end of the touching piece becomes the new open end,
                                // whichever way round that piece is stored.
                                Point3d nextPt1 = Coords.Far(nextPt, cv.StartPoint, cv.EndPoint);
                                EDs.Princ("mind=" + MinDist(cv2, nextPt1, true).ToString() + " at p=" + nextPt1.ToString());
                                // If the new end lies on the extension of the previous piece and
                                // both pieces are the same type, the two are collinear or
                                // co-circular. The last vertex is moved instead of adding one,
                                // which drops the straight intermediate point.
                                if (MinDist(cv2, nextPt1, true).Eq(0, 0.00001) && cv2.GetType() == cv.GetType())
                                {
                                    EDs.Princ("extent not join " + MinDist(cv2, nextPt1, true).ToString());
                                    pl.TryExtend(nextPt1);
                                }
                                else
                                {
                                    EDs.Princ("join not extent");
                                    // The bulge is taken from the piece as it is walked, so
                                    // reversed pieces get their sign flipped. It is written on the
                                    // current last vertex, which starts the new segment.
                                    double bulge = Curves.BulgeFromCurve(cv, cv.EndPoint.Equal(nextPt, 0.000001));
                                    if (bulge != 0) pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge);

                                    pl.AddVertexAt(pl.NumberOfVertices, nextPt1.To2d(), 0, 0.0, 0.0);

                                }

                                lcv.Remove(cv);
                                nextPt = nextPt1;
                                cv2 = cv;

                                // The foreach must stop after a removal, since changing lcv while
                                // enumerating it would throw. The while loop then rescans from the
                                // new open end.
                                break;
                            }
                        }
                    }
                    // Reversing the polyline turns the original start of the first piece into the
                    // open end, so the second loop can grow the chain in the other direction.
                    pl.ReverseCurve();

                    nextPt = pl.EndPoint;
                    // A reversed clone of the first piece stands in as the previous piece, so the
                    // collinearity test in the second loop compares against the correct direction.
                    // The source piece is left unchanged.
                    cv2 = cv1.Clone() as Curve;
                    cv2.ReverseCurve();
                    nbef = lcv.Count + 1;
                    while (lcv.Count > nAdded && lcv.Count < nbef)
                    {
                        nbef = lcv.Count;
                        EDs.Princ("looop 2 cvs=" + lcv.Count(cv => cv.StartPoint.Equal(nextPt, 0.000001) || cv.EndPoint.Equal(nextPt, 0.000001)).ToString());
                        foreach (Curve cv in lcv)
                        {
                            if (cv.StartPoint.Equal(nextPt, 0.000001) || cv.EndPoint.Equal(nextPt, 0.000001))
                            {
                                Point3d nextPt2 = Coords.Far(nextPt, cv.StartPoint, cv.EndPoint);
                                EDs.Princ("mind2=" + MinDist(cv2, nextPt2, true).ToString() + " at p=" + nextPt2.ToString());
                                // As in the first loop, this branch extends only when the two
                                // pieces share a type.
                                if (MinDist(cv2, nextPt2, true).Eq(0, 0.00001) && cv2.GetType() == cv.GetType()) pl.TryExtend(nextPt2);
                                else
                                {
                                    double bulge = Curves.BulgeFromCurve(cv, cv.EndPoint.Equal(nextPt, 0.000001));
                                    if (bulge != 0) pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge);

                                    pl.AddVertexAt(pl.NumberOfVertices, nextPt2.To2d(), 0, 0.0, 0.0);

                                }

                                lcv.Remove(cv);
                                nextPt = nextPt2;
                                cv2 = cv;

                                break;
                            }
                        }
                    }
                    // A second reversal restores the walking direction of the first piece.
                    pl.ReverseCurve();
                    dbs.Add(pl);
                    // The outer loop stops once every remaining entry is null. Otherwise it starts
                    // a new chain from the pieces left over.
                    if (lcv.Count == nAdded) added = true;
                }

            }
            EDs.Princ("remove straight=" + dbs.Count.ToString());
            // Only the first collected curve is returned. This may be a closed piece moved aside
            // earlier rather than the merged polyline.
            return dbs.FirstOrDefault<Curve>();
        }

        /// <summary>
        /// Converteix un Arc a Polyline
        /// </summary>
        /// <param name="arc"></param>
        /// <returns></returns>
        public static Polyline ConvertToPolyline(this Arc arc)
        {
            Polyline pl = new Polyline();

            // The bulge goes on the first vertex because it shapes the segment that leaves that
            // vertex. Z is dropped, so the arc is assumed to lie in a plane parallel to XY.
            pl.AddVertexAt(0, new Point2d(arc.StartPoint.X, arc.StartPoint.Y), arc.GetArcBulge(), 0.0, 0.0);
            pl.AddVertexAt(1, new Point2d(arc.EndPoint.X, arc.EndPoint.Y), 0, 0.0, 0.0);

            return pl;
        }

        /// <summary>
        /// calcula el Bulge des d'un arc
        /// </summary>
        /// <param name="arc"></param>
        /// <returns>Bulge</returns>
        public static double GetArcBulge(this Arc arc)
        {
            // Arc angles are measured counter-clockwise, so an end angle below the start angle
            // means the arc crosses angle zero; adding 2π gives the true sweep.
            double includedAngle = arc.EndAngle - arc.StartAngle;

            if (includedAngle < 0)
                includedAngle += 2 * Math.PI;
            // Bulge is the tangent of a quarter of the included angle. Example: a half circle
            // sweeps π, so the bulge is tan(π/4) = 1. A quarter arc sweeps π/2, giving about
            // 0.414.
            return Math.Tan(includedAngle / 4);
        }


        /// <summary>
        /// Es busca una secuencia de cvs units pel punt extrem fins ha tocar el punt ext0
        /// </summary>
        /// <param name="cv0"></param>
        /// <param name="_cvs"></param>
        /// <param name="exp"></param>
        /// <returns></returns>
        public static List<Curve> FindConnected(this Curve cv0, List<Curve> _cvs, double exp = 0.00001)
        {
            List<Curve> dbs = new List<Curve>();

            List<Curve> cvs = new List<Curve>();
            // The input list is copied so the caller's list is never changed by the removals
            // below.
            cvs.Add(_cvs);
            cvs.Remove(cv0);
            List<Curve> dbsToExplore = cvs.Where(x => x != cv0 && cv0.IsConnectedTo(x, exp)).ToList();
            if (dbsToExplore.Any())
            {
                // Direct neighbours are taken out of the pool before recursing. This stops a
                // neighbour from being found again through another branch, and it ends the
                // recursion.
                cvs = cvs.Except(dbsToExplore).ToList();
                dbs.Add(dbsToExplore);
                foreach (Curve cv in dbsToExplore)
                {
                    // The recursive call passes exp on, so deeper levels match at the same
                    // tolerance.
                    List<Curve> cvs1 = FindConnected(cv, cvs, exp);
                    if (cvs1.Any())
                    {
                        cvs = cvs.Except(cvs1).ToList();
                        dbs.Add(cvs1);
                    }
                }
            }

            return dbs;
        }


        /// <summary>
        /// Talla la curva per la boundary i es queda amb els trossos de dins.
        /// </summary>
        /// <param name="boundary">polilinea amb els punts boundary</param>
        /// <param name="cv">Curve a clipar</param>
        /// <returns>DBObjectCollection amb les corbes</returns>
        public static DBObjectCollection TrimCurveOutside(this Curve boundary, Curve cv)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            // Points sampled along the boundary form the polygon used for the inside test. Its
            // accuracy depends on that sampling density.
            Point3dCollection pts = boundary.DividePts(0.1, 10); // els punts interiors

            if (pts.Count < 3) EDs.WriteLine("boundary=" + boundary, "");
            Point3dCollection inter = boundary.IntersectWith(cv, Intersect.OnBothOperands); // points on es talla

            // With no crossing, the curve is entirely on one side, so testing its midpoint
            // classifies the whole curve.
            if (inter.Count == 0)
            {
                if (cv.MidPoint(0.5).Inside(pts))
                    dbs.Add(cv.Clone() as Curve);
                return dbs;
            }

            foreach (Curve cv1 in cv.BreakByPoints(inter))
            {
                // After splitting at the crossings, each piece lies wholly inside or wholly
                // outside, so one midpoint per piece decides it.
                if (cv1.MidPoint(0.5).Inside(pts))
                    dbs.Add(cv1);
            }

            return dbs;
        }

        public static Curve FirstTrimCurveOutside(this Curve boundary, Curve cv)
        {
            DBObjectCollection dbs = boundary.TrimCurveOutside(cv);

            // When trimming leaves several pieces, the longest is kept.
            return dbs.Count > 0 ? dbs.ToList<Curve>().OrderBy(x => x.Length()).LastOrDefault() : null;
        }

        /// <summary>
        /// Talla la curva per la boundary i es queda amb els trossos de fora.
        /// </summary>
        /// <param name="boundary">polilinea amb els punts boundary</param>
        /// <param name="cv">Curve a clipar</param>
        /// <returns>DBObjectCollection amb les corbes</returns>
        public static DBObjectCollection TrimCurveInside(this Curve boundary, Curve cv)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            Point3dCollection pts = boundary.DividePts(0.1, 10); // els punts interiors
            Point3dCollection inter = boundary.IntersectWith(cv, Intersect.OnBothOperands); // points on es talla

            if (inter.Count == 0)
            {
                if (!cv.MidPoint(0.5).Inside(pts))
                    dbs.Add(cv.Clone() as Curve);
                return dbs;
            }

            foreach (Curve cv1 in cv.BreakByPoints(inter))
            {
                if (!cv1.MidPoint(0.5).Inside(pts))
                    dbs.Add(cv1);
            }

            return dbs;
        }
        public static Curve FirstTrimCurveInside(this Curve boundary, Curve cv)
        {
            DBObjectCollection dbs = boundary.TrimCurveInside(cv);

            return dbs.Count > 0 ? dbs.ToList<Curve>().OrderBy(x => x.Length()).LastOrDefault() : null;
        }
        /// <summary>
        ///  Desplaça ln fins al punt passat
        /// </summary>
        /// <param name="ln">La línia a desplaçar</param>
        /// <param name="dragPoint">el punt de destí</param>
        /// <returns></returns>
        public static Curve OffsetToPoint(this Curve ln, Point3d dragPoint)
        {
            Curve cv = null;
            // The offset distance is the perpendicular gap to the drag point, measured without
            // extending the curve.
            Point3d p = ln.GetClosestPointTo(dragPoint, false);

            double d = p.DistanceTo(dragPoint);

            var dbs = new DBObjectCollection();
            // Both signs are tried because the side that positive offsets go to depends on the
            // curve's direction. The copy closer to the drag point is then chosen.
            dbs.Add(ln.GetOffsetCurves(d));
            dbs.Add(ln.GetOffsetCurves(-d));
            // A single offset may yield several curves. The result is then ambiguous, so null is
            // returned.
            if (dbs.Count > 2) EDs.WriteLine("OffsetToPoint more than one curve in an offset: " + dbs.Count, "");
            else if (dbs.Count == 2) cv = dbs.ToList<Curve>().OrderBy(x => MinDist(x, dragPoint, false)).FirstOrDefault();
            else
            {
                EDs.WriteLine("OffsetToPoint cannot offset that curve to Point: " + dragPoint + " ds=" + dbs.Count + " d=" + d);
                EDs.Princ("ln=" + string.Join("\n", ln.Coordinates().ToArray()));
            }
            return cv;
        }
        public static Curve FitInBoundary(this Curve ln, Curve bound)
        {
            Curve cvOut = null;

            if (ln == null) throw new Exception("FitInBoundary: Input Curve is null");
            // Work on a clone so the caller's curve is never trimmed or extended.
            Curve cv = ln.Clone() as Curve;
            Curve cv2 = cv.FirstTrimCurveOutside(bound);
            if (cv2 != null)
            {
                // The kept inside piece is stretched until both ends reach the boundary.
                cv2.TryExtendToBoundary(bound);
                cvOut = cv2;
            }
            else EDs.Princ("FitInBoundary: FirstTrimCurveOutside return null cv2");


            return cvOut;
        }
        /// <summary>
        ///  Desplaça ln fins al punt passat i el limita dintre de la boundary
        /// </summary>
        /// <param name="ln"></param>
        /// <param name="bound"></param>
        /// <param name="dragPoint"></param>
        /// <returns></returns>
        public static Curve OffsetToPointInBoundary(this Curve ln, Curve bound, Point3d dragPoint)
        {
            Curve cv = null;
            Curve cv0 = ln.OffsetToPoint(dragPoint);
            if (cv0 != null)
            {
                cv0 = cv0.FitInBoundary(bound);
                if (cv0 != null) cv = cv0;
            }
            return cv;
        }


        /// <summary>
        /// Mira que el punts demanats siguin inclosos per la polyline per pts close
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="pts"></param>
        /// <returns></returns>
        public static bool IncludedIn(this Curve cv, params Point3d[] pts)
        {
            // Points are read in pairs, one pair per segment. A curve matches when its two ends
            // lie on a pair in either order, with the summed end gaps under one drawing unit. An
            // odd last point is ignored.
            double exp = 1;
            if (pts.Length < 2) return false;

            Point3d st = cv.StartPoint;
            Point3d ed = cv.EndPoint;

            for (int i = 0; i < pts.Length - 1; i += 2)
                if ((st.DistanceTo(pts[i]) + ed.DistanceTo(pts[i + 1]) < exp) || (ed.DistanceTo(pts[i]) + st.DistanceTo(pts[i + 1]) < exp))
                    return true;
            return false;
        }
        public static bool IncludedIn(this Curve cv, List<Point3d> pts)
        {
            double exp = 1;
            if (pts.Count < 2) return false;

            Point3d st = cv.StartPoint;
            Point3d ed = cv.EndPoint;

            for (int i = 0; i < pts.Count - 1; i += 2)
                if ((st.DistanceTo(pts[i]) + ed.DistanceTo(pts[i + 1]) < exp) || (ed.DistanceTo(pts[i]) + st.DistanceTo(pts[i + 1]) < exp))
                    return true;
            return false;
        }

        /// <summary>
        /// Fins un punt de la llista el mes A prop de cv
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="pts"></param>
        /// <returns></returns>
        public static Point3d Near(this Curve cv, params Point3d[] pts)
        {
            // Sorting uses each point's distance to the curve. An empty input gives the default
            // point, which is the origin.
            return pts.OrderBy(x => x.DistanceTo(cv)).FirstOrDefault();
        }
        public static Point3d Near(this Curve cv, IEnumerable<Point3d> pts)
        {
            return pts.OrderBy(x => x.DistanceTo(cv)).FirstOrDefault();
        }
        public static Point3d Near(this Curve cv, Point3dCollection pts)
        {
            return pts.ToList().OrderBy(x => x.DistanceTo(cv)).FirstOrDefault();
        }
        /// <summary>
        /// Fins un punt de la llista el mes lluny de cv
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="pts"></param>
        /// <returns></returns>
        public static Point3d Far(this Curve cv, params Point3d[] pts)
        {
            // Negating the distance sorts descending, so the first item is the farthest point.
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

        /// <summary>
        /// Le união de las lineas cuyos extremos sólo tengan un entito <br/>
        /// es un poco brutal pues une trios o quatre puntos que en teoría no es deurien unir
        /// </summary>
        /// <param name="gcl"></param>
        /// <param name="mindist"></param>
        /// <param name="layer"></param>
        public static void JoinLonelyPoints(this DBObjectCollection gcl, double mindist = 5, string layer = "0")

        {
            // Loose ends are endpoints that belong to only one entity. Each pass takes the first
            // loose end and pairs it with another, then removes both, so the loop runs at most
            // half the count.
            Point3dCollection pts1 = gcl.LonelyPoints(1);
            while (pts1.Count > 1)
            {
                Point3d p1 = pts1[0];
                Point3d p2 = p1.NearBut(mindist, pts1.ToArray());
                // A bridging line is added only when the pair is farther apart than mindist.
                // Closer pairs are dropped without being joined.
                if (p1.DistanceTo(p2) > mindist)
                {
                    Line ln = new Line(p1, p2);
                    // Color 256 means ByLayer, so the new line takes its color from the layer.
                    ln.ColorIndex = 256;
                    ln.SetLayer(layer);
                    gcl.Add(ln);
                }
                pts1.Remove(p1);
                pts1.Remove(p2);
            }
        }

        public static bool Compare(this Polyline pl, Polyline pl1, double tolerance = 0.00001)
        {
            // Comparing areas first is a cheap rejection before the vertex checks.
            if (Math.Abs(pl.Area - pl1.Area) > tolerance) return false;

            bool found = true;
            // Checking in both directions means every vertex of each polyline must lie on the
            // other. Two shapes with equal area but different outlines therefore do not match.
            for (int i = 0; i < pl.NumberOfVertices; i++)
            {
                found = pl1.MinDist(pl.GetPoint3dAt(i), false) < tolerance;
                if (!found) break;
            }
            if (found)
            {
                for (int i = 0; i < pl1.NumberOfVertices; i++)
                {
                    found = pl.MinDist(pl1.GetPoint3dAt(i), false) < tolerance;
                    if (!found) break;
                }
            }
            return found;
        }

        /// <summary>
        /// Calcula el centroide a partir de una coleccion de points. en 2d
        /// </summary>
        /// <param name="pts"></param>
        /// <returns></returns>
        public static Point3d Centroid(this Point3dCollection pts)
        {
            Polyline pl = Curves.FromVertexs(pts);
            return Centroid((DBObject)pl);
        }


        public static Point3d Centroid(this DBObjectCollection objs)
        {
            Point3d centroid = new Point3d();

            try
            {
                Solid3d solid = new Solid3d();

                // The region is extruded by a height of 1 so the solid's centroid can be read. X
                // and Y give the centroid of the planar region.
                solid.Extrude(Region.CreateFromCurves(objs)[0] as Region, 1, 0);

                Point3d result3d = new Point3d(solid.MassProperties.Centroid.X, solid.MassProperties.Centroid.Y, 0);


                // The solid is not disposed when the extrusion throws.
                solid.Dispose();
                return result3d;
            }
            catch { }


            // Any failure, such as curves that do not form a closed region, returns the origin
            // rather than throwing.
            return centroid;
        }
        public static Point3d Centroid(this DBObject obj)
        {
            var collectionObject = new DBObjectCollection
                {
                    obj
                };

            return Centroid(collectionObject);
        }


#pragma warning disable 1591

        /// <summary>
        /// Bounds is nullable. Entities without extents make Value throw.
        /// </summary>
        public static Point3d MinPoint(this DBObject d)
        { return d.Bounds.Value.MinPoint; }
        public static Point3d MaxPoint(this DBObject d)
        {
            return d.Bounds.Value.MaxPoint;
        }

        /// <summary>
        /// Els punts Bottom d'una bounding box
        /// </summary>
        /// <param name="d"></param>
        /// <returns></returns>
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

        /// <summary>
        /// Els punts TOP d'una bounding box
        /// </summary>
        /// <param name="d"></param>
        /// <returns></returns>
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

        /// <summary>
        /// Els punts middle d'una bouding box
        /// </summary>
        /// <param name="d"></param>
        /// <returns></returns>
        public static Point3d MiddleLeft(this DBObject d)
        {
            return d.Bounds.Value.MiddleLeft();
        }
        public static Point3d MiddleCenter(this DBObject d)
        {
            return d.Bounds.Value.MiddleCenter();
        }
        public static Point3d MiddleRight(this DBObject d)
        {
            return d.Bounds.Value.MiddleRight();
        }
#pragma warning restore 1591



        /// <summary>
        /// Separa un objecte en segments de recta i arcs.<br/>
        /// Moltes vegades la resolució numerica de les corves sol ser del centesim
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="round">decimals als que s'arrodoneixen els extrems</param>
        /// <returns></returns>
        public static List<Point3dCollection> Get(this Curve cv, int round = 5)
        {
            List<Point3dCollection> res = new List<Point3dCollection>();
            if (cv != null)
            {
                foreach (Curve cv1 in cv.Explode())
                {
                    Point3d p1 = cv1.StartPoint.Round(round);
                    Point3d p2 = cv1.EndPoint.Round(round);
                    if (cv1.GetType() == typeof(Arc))
                    {
                        Arc ar = cv1 as Arc;
                        // An arc is described by its start, the point at its middle parameter, its
                        // end and its center. The middle point is taken from the unrounded ends,
                        // so it is exact while the ends are rounded.
                        res.Add(new Point3dCollection() { p1, cv1.GetPointAtParameter(0.5 * (cv1.GetParameterAtPoint(cv1.StartPoint) + cv1.GetParameterAtPoint(cv1.EndPoint))), p2, ar.Center });
                    }
                    else res.Add(new Point3dCollection() { p1, p2 });
                }
            }
            return res;
        }


        /// <summary>
        /// Retalla les curves per els punts definits pels cruïlls entre les curves donçades
        /// </summary>
        /// <param name="dbs0">Les dbs</param>
        /// <param name="values">punts a forçar en les divisiones</param>
        /// <returns></returns>
        public static List<Curve> BreakInSets(this List<Curve> dbs0, params Point3d[] values)
        {
            return dbs0.ToCollection().BreakInSets(values).ToList<Curve>();
        }
        /// <summary>
        /// Retalla les curves per els punts definits pels cruïlls entre les curves donçades
        /// </summary>
        /// <param name="dbs0">Les dbs</param>
        /// <param name="values">punts a forçar en les divisiones</param>
        /// <returns></returns>
        public static DBObjectCollection BreakInSets(this DBObjectCollection dbs0, params Point3d[] values)
        {
            DBObjectCollection res = new DBObjectCollection();
            var dbs = dbs0.Clone();
            try
            {
                // Curves in the clone are first joined to near neighbours within 0.0001. Gaps this
                // small then still produce intersections. Any failure is ignored so the split can
                // go ahead.
                dbs.TryExtend(0.0001);
            }
            catch
            {
            }

            foreach (Curve c in dbs)
            {
                Point3dCollection pint = c.IntersectWith(dbs, Intersect.OnBothOperands);
                if (values != null && values.Length > 0)
                    foreach (Point3d p in values)
                        if (c.MinDist(p) < 1e-08) pint.Add(p);
                if (pint.Count == 0)
                {
                    res.Add(c.Clone() as DBObject);
                    continue;
                }
                DBObjectCollection dbs1 = c.BreakByPoints(pint);
                res.Add(dbs1);
            }
            return res;
        }

        public static void TryExtendToBoundary(this Curve cv, Curve thatcv)
        {
            var n = cv.IntersectWith(thatcv, Intersect.ExtendThis);
            if (n.Count >= 2)
                if (cv is Line)
                {
                    var l = cv as Line;
                    // For a line, the first two intersections with the extended line replace both
                    // ends at once. The line can shrink as well as grow.
                    l.StartPoint = n[0];
                    l.EndPoint = n[1];
                }
                else
                {
                    cv.TryExtend(n[0]);
                    cv.TryExtend(n[1]);
                }
        }

        public static void TryExtend(this Curve cv, Curve thatcv, Intersect it)
        {
            var n = cv.IntersectWith(thatcv, it);
            if (n.Count >= 2)
                if (cv is Line)
                {
                    var l = cv as Line;
                    l.StartPoint = n[0];
                    l.EndPoint = n[1];
                }
                else
                {
                    cv.TryExtend(n[0]);
                    cv.TryExtend(n[1]);
                }
            else if (n.Count == 1) cv.TryExtend(n[0]);
        }

        public static void ExtendInside(this Line cv, Curve thatcv, double tol = 0.00001)
        {

            var n = cv.IntersectWith(thatcv, Intersect.ExtendThis).ToList().RemoveDuplicate(tol);
            if (n.Count >= 2)
            {
                // Intersections are sorted by X, then by descending Y, so the new line runs from
                // its leftmost intersection to its rightmost.
                n = n.OrderBy(x => x.X).ThenBy(x => -x.Y).ToList();
                cv.StartPoint = n[0];
                cv.EndPoint = n.LastOrDefault();
            }
        }

        /// <summary>
        /// Ajusta els extrems de cada corba a la corba mes propera de la llista fins maxim la distancia max
        /// </summary>
        /// <param name="dbs0"></param>
        /// <param name="max"></param>
        public static void TryExtend(this List<Curve> dbs0, double max)
        {
            TryExtend(dbs0.ToCollection(), max);
        }
        /// <summary>
        /// Ajusta els extrems de cada corba a la corba mes propera de la llista fins maxim la distancia max
        /// </summary>
        /// <param name="dbs0"></param>
        /// <param name="max"></param>
        public static void TryExtend(this DBObjectCollection dbs0, double max)
        {
            double tolerancia = max;
            DBObjectCollection dbs = new DBObjectCollection();
            foreach (Curve c in dbs0)
                if (c.Length() > tolerancia) dbs.Add(c);

            foreach (Curve c0 in dbs)
            {
                foreach (Curve c1 in dbs)
                {
                    if (c1 == c0)
                        continue;

                    Point3dCollection pint = c0.IntersectWith(c1, Intersect.ExtendThis);

                    foreach (Point3d p in pint)
                    {
                        var d0 = c0.MinDist(p);
                        // A point is used only if it lies beyond an end of c0, meaning its
                        // distance to the nearest end equals its distance to the curve. It must
                        // also be closer than the tolerance and not already on the curve.
                        if ((c0.StartPoint.Dist2d(p).Eq(d0, tolerancia) || c0.EndPoint.Dist2d(p).Eq(d0, tolerancia)) && d0 > 0.0000000001 && d0 < tolerancia)
                        {
                            c0.TryExtend(p);
                        }
                    }
                }
            }
        }

        public static void TryExtend(this Curve cv, Point3d p)//cv i p són al mateix pla amb XY
        {
            // The end closer to p is tried first. If the API rejects it, the other end is tried.
            // Both failing leaves the curve unchanged.
            var up = p.DistanceTo(cv.StartPoint) < p.DistanceTo(cv.EndPoint);

            try
            {
                cv.Extend(up
                , p);
            }
            catch (System.Exception)
            {
                try
                {
                    cv.Extend(!up, p);
                }
                catch (System.Exception)
                {
                }
            }
        }
        /// <summary>
        /// Separa un objecte en segments de recta o arcs(Polyline no empren ) expresats en el sistema.
        /// </summary>
        /// <param name="cv"></param>
        /// <returns></returns>
        public static Point3dCollection Coordinates(this Curve cv) => Coords.Get((DBObject)cv);
        /// <summary>
        ///  Separa un objecte en segments de recta o arcs(Polyline no empren ) expresats en el sistema.
        /// </summary>
        /// <param name="cv"></param>
        /// <returns></returns>
        public static Point3dCollection Coordinates(this ObjectId cv) => cv.Get();


        /// <summary>
        ///  la distancia desde un punt fins a la corba projectada en el mateix sistema
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="p">punt inicial</param>
        /// <param name="extend"><c>true</c>, si p s'allunya de la curva pot tenir una distancia major a la total de la curva /></param>
        /// <returns></returns>
        public static double MinDist(this Curve cv, Point3d p, bool extend = false)
        {
            return p.DistanceTo(cv.GetClosestPointTo(p, extend));
        }
        /// <summary>
        /// la distancia de la curva des del punt p projectada en el mateix sistema
        /// </summary>
        /// <param name="p"></param>
        /// <param name="cv"></param>
        /// <param name="extend">si <c>true</c>, p s'allunya de la curva pot tenir una distancia major a la total de la curva</param>
        /// <returns></returns>
        public static double MinDist(this Point3d p, Curve cv, bool extend = false)
        {
            return p.DistanceTo(cv.GetClosestPointTo(p, extend));
        }


        /// <summary>
        /// Talla corbes pels punts convenits
        /// </summary>
        /// <param name="dbs"></param>
        /// <param name="values">Punts a forçar de ser dividits</param>
        /// <returns></returns>
        public static DBObjectCollection BreakByPoints(this DBObjectCollection dbs, params Point3d[] values)
        {

            DBObjectCollection res = new DBObjectCollection();
            for (int i = 0; i < dbs.Count; i++)
            {
                if (!(dbs[i] is Curve c)) continue;
                Point3dCollection pts0 = new Point3dCollection();
                if (values != null && values.Length > 0)
                    foreach (Point3d p in values)
                        if (c.MinDist(p) < 1e-08) pts0.Add(p);
                if (pts0.Count == 0)
                {
                    res.Add(c.Clone() as DBObject);
                    continue;
                }

                Point3dCollection pts = pts0;
                DBObjectCollection dbs1 = c.BreakByPoints(pts);
                for (int j = 0; j < dbs1.Count; j++) res.Add(dbs1[j]);
            }
            return res;
        }

        /// <summary>
        /// Talla una curva per punts de tall
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="pts"></param>
        /// <returns></returns>
        public static DBObjectCollection BreakByPoints(this Curve cv, IEnumerable<Point3d> pts) => cv.BreakByPoints(pts.ToCollection());
        /// <summary>
        /// Talla una curva per punts de tall
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="pts"></param>
        /// <returns></returns>
        public static DBObjectCollection BreakByPoints(this Curve cv, params Point3d[] pts) => cv.BreakByPoints(new Point3dCollection(pts));

        /// <summary>
        /// Talla una curva per punts de tall
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="pts"></param>
        /// <returns></returns>
        public static DBObjectCollection BreakByPoints(this Curve cv, Point3dCollection pts)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            Point3dCollection pts1 = new Point3dCollection();

            if (cv == null) return dbs;

            ResultBuffer xData = cv.XData;

            DoubleCollection points = new DoubleCollection();

            foreach (Point3d pt in pts)
            {
                // point projectat sobre cv

                Point3d pt2 = Point3d.Origin;
                double d0 = 0;
                try
                {
                    pt2 = cv.GetClosestPointTo(pt, false);
                    // Projecting a second time snaps the point firmly onto the curve, so the
                    // parameter lookup does not reject it.
                    pt2 = cv.GetClosestPointTo(pt2, false);
                    // Points off the curve, or at its ends, are skipped because splitting there
                    // would create zero-length pieces.
                    if (pt2.DistanceTo(pt) > 0.00001
                        || pt2.DistanceTo(cv.EndPoint) < 0.00001
                        || pt2.DistanceTo(cv.StartPoint) < 0.00001) continue;

                    d0 = cv.GetParameterAtPoint(pt2);
                    // Duplicate parameters are skipped so no empty piece is produced.
                    if (!points.Contains(d0))
                    {
                        points.Add(d0);
                        pts1.Add(pt);
                    }
                }
                catch (System.Exception ex)
                {
                    EDs.WriteLine("GetParameterAtPoint:" + ex.Message, "");
                    EDs.WriteLine(pt + " d=" + pt2.DistanceTo(pt) + " cv: " + cv.StartPoint + "/" + cv.EndPoint, "");
                    EDs.WriteLine("Alll pr=" + string.Join(" ", points.ToArray()), "");
                    EDs.WriteLine("p1=" + pt2 + " r=" + d0, "");
                }
            }

            if (points.Count == 0)
            {
                // With nothing to split at, the input curve itself is returned, not a copy, unlike
                // the other fallbacks.
                dbs.Add(cv);
                return dbs;
            }

            if (points.Count > 1)
            {
                // The split parameters must be increasing, so they are sorted first.
                for (int j = 0; j < points.Count - 1; j++)
                    for (int k = j + 1; k < points.Count; k++)
                        if (points[j] > points[k])
                        {
                            double t = points[j];
                            points[j] = points[k];
                            points[k] = t;
                        }
            }

            try
            {
                var dbs0 = cv.GetSplitCurves(points);
                foreach (var item in dbs0)
                {
                    var c1 = item as Entity;
                    if (c1 == null) continue;
                    // Each piece inherits the source curve's XData.
                    c1.XData = xData;

                    dbs.Add(c1);
                }
            }
            catch (System.Exception ex)
            {
                EDs.Princ("GetSplitCurves:" + ex.Message);
                foreach (Point3d p in pts1)
                    EDs.WriteLine(p.ToString(), "");
                // If splitting fails, an unsplit clone is returned and the split points are
                // logged.
                dbs.Add(cv.Clone() as DBObject);
            }

            return dbs;

        }

        /// <summary>
        /// Interseccions de la curva amb la seva projecció sobre el pla p
        /// </summary>
        /// <param name="cur"></param>
        /// <param name="p"></param>
        /// <param name="its"></param>
        /// <returns></returns>
        public static Point3d[] IntersectWith(this Curve cur, Plane p, Intersect its = Intersect.OnBothOperands)
        {
            Point3dCollection pc = new Point3dCollection();

            Autodesk.AutoCAD.Geometry.Curve3d gcv = cur.GetGeCurve();

            Autodesk.AutoCAD.Geometry.Curve3d o = gcv.GetProjectedEntity(p, p.Normal) as Autodesk.AutoCAD.Geometry.Curve3d;
            if (o != null) using (Curve drji = Curve.CreateFromGeCurve(o))
                    cur.IntersectWith(drji, its, pc, IntPtr.Zero, IntPtr.Zero);

            return pc.ToArray();
        }

        public static bool IsCodirectionalTo(this Curve cv, Curve cv1, double tol = 0.0001)
        {
            var a = cv.Angle();
            var b = cv1.Angle();

            var d = Math.Abs(a - b);
            // Directions that differ by about π are parallel, so π is taken off. This is done
            // twice to handle wraps near 2π as well.
            if (d > 0.9 * Math.PI) d = Math.Abs(d - Math.PI);
            if (d > 0.9 * Math.PI) d = Math.Abs(d - Math.PI);
            return d < tol;
        }

        public static bool IsConnectedTo(this Curve cv, Curve cv1, double tol = 0.000001)
        {
            if (cv1.StartPoint.DistanceTo(cv.StartPoint) <= tol) return true;
            if (cv1.StartPoint.DistanceTo(cv.EndPoint) <= tol) return true;
            if (cv1.EndPoint.DistanceTo(cv.StartPoint) <= tol) return true;
            if (cv1.EndPoint.DistanceTo(cv.EndPoint) <= tol) return true;
            return false;
        }
        /// <summary>
        /// Calcula la longitut d'una linia o polylinia
        /// </summary>
        /// <param name="cv"></param>
        /// <returns></returns>
        public static double Length(this Curve cv)
        {
            return Curves.Length(cv);
        }
        /// <summary>
        /// Calcula la longitut d'una linia o polylinia
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public static double Length(this ObjectId id)
        {
            double l = 0;

            using (Transaction transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                if (transaction.GetObject(id, OpenMode.ForRead) is Curve cv) l = cv.Length();

                transaction.Commit();
            }
            return l;
        }
        public static double Angle(this Curve cv)
        {
            return cv.StartPoint.Angle2d(cv.EndPoint);
        }
        /// <summary>
        /// Vector perpendicular en pt
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="bspt"></param>
        /// <returns></returns>
        public static Vector3d NormalVectorAt(this Curve cv, Point3d bspt)
        {
            var v = cv.GetFirstDerivative(cv.GetClosestPointTo(bspt, false));

            // Turning the tangent by 90° about Z gives the in-plane normal. This assumes the curve
            // lies in the XY plane.
            v = v.RotateBy(Math.PI / 2, Vector3d.ZAxis);

            return v.GetNormal();
        }
        /// <summary>
        /// Vector perpendicular en pt
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="bspt"></param>
        /// <returns></returns>
        public static Vector3d VectorAt(this Curve cv, Point3d bspt)
        {
            // The result is the same as NormalVectorAt. It returns the rotated tangent, not the
            // tangent itself.
            var v = cv.GetFirstDerivative(cv.GetClosestPointTo(bspt, false));

            v = v.RotateBy(Math.PI / 2, Vector3d.ZAxis);

            return v.GetNormal();
        }
        /// <summary>
        /// angle en el punt pt
        /// </summary>
        /// <param name="cur"></param>
        /// <param name="pt"></param>
        /// <returns></returns>
        public static double AngleAt(this Curve cur, Point3d pt)
        {
            if (cur == null) return 0;
            try
            {
                return cur.GetFirstDerivative(cur.GetClosestPointTo(pt, false)).AngleOnPlane(new Plane());
            }
            catch (System.Exception ex)
            {
                EDs.Princ("AngleAt: " + pt + " d=" + pt.DistanceTo(cur) + " " + ex.Message);
            }
            return 0;
        }
        /// <summary>
        /// Mètode per trobar un punt a partir de la longitut. pensat per polilíneas
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="d"></param>
        /// <returns></returns>
        public static Point3d MidPoint(this Curve cv, double d = 0.5)
        {
            // d is a fraction of the total length. For example, 0.5 on a 20-unit curve gives the
            // point 10 units from the start.
            return cv.GetPointAtDist(d * cv.Length());
        }

        /// <summary>
        /// Es busca una secuencia de cvs units pels punts extrems de cv
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="dbs"></param>
        /// <param name="added"></param>
        /// <returns></returns>
        public static DBObjectCollection FindConnected(this Curve cv, DBObjectCollection dbs, DBObjectCollection added)
        {
            DBObjectCollection res = new DBObjectCollection();

            Point3d st = cv.StartPoint;
            Point3d ed = cv.EndPoint;
            foreach (DBObject dbo in dbs)
            {
                // Curves already in added are skipped. Each match is appended to added, so chains
                // found in later calls do not reuse them.
                if (added.Contains(dbo)) continue;

                if (!(dbo is Curve dbo1)) continue;

                // Endpoints are compared with exact equality, so tiny gaps break the chain. The
                // scan runs once in collection order, so a piece that comes before its neighbour
                // is missed.
                if (dbo1.StartPoint == st)
                {
                    // Joining at the start moves the chain's front to the old end. The newly
                    // joined far end becomes the free end.
                    st = ed;
                    ed = dbo1.EndPoint;
                    res.Add(dbo1);
                    added.Add(dbo1);
                }
                else if (dbo1.EndPoint == st)
                {
                    st = ed;
                    ed = dbo1.StartPoint;
                    res.Add(dbo1);
                    added.Add(dbo1);

                }
                else if (dbo1.StartPoint == ed)
                {
                    ed = dbo1.EndPoint;
                    res.Add(dbo1);
                    added.Add(dbo1);

                }
                else if (dbo1.EndPoint == ed)
                {
                    ed = dbo1.StartPoint;
                    res.Add(dbo1);
                    added.Add(dbo1);

                }
            }
            return res;
        }



    }
}
