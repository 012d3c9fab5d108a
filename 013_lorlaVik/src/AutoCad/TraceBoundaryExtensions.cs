/*
 * Finds closed boundaries in sets of curves and returns them as polylines or regions. Several
 * methods start from TraceBoundary(DBObjectCollection, smooth), which hands the curves to
 * CurveToPolygonizer. The point-based overloads then keep the first traced polyline that contains
 * each point. The outside and region methods turn loops into Regions, unite them with
 * BooleanOperate and read their edges back as polylines. When region building throws, the methods
 * fall back to a polygonizer result, a direct region build, or an empty or null result.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

namespace lorlaVik.AutoCad
{
    public static class TraceBoundaryExtensions
    {
        /// <summary>
        /// Traces one boundary per pick point with Coords.TraceBoundary and the current editor.
        /// Results that are not curves are dropped, so the collection can be shorter than pts.
        /// </summary>
        public static DBObjectCollection TraceBoundaryByPick(this Point3dCollection pts)
        {
            var ed = EDs.ED();
            DBObjectCollection dbs = new DBObjectCollection();
            foreach (Point3d pt in pts)
            {
                var p = Coords.TraceBoundary(pt, ed);
                if (p is Curve cv) dbs.Add(cv);
            }
            return dbs;
        }
        public static DBObjectCollection TraceBoundary( this Point3dCollection pts)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            // Prompts for a selection limited to entity types whose DXF name ends in LINE, with *
            // as a wildcard. When nothing is picked, an empty collection is returned.
            var ids = Gets.OnScreen(true, new SelectionFilter(new[] { new TypedValue((int)DxfCode.Start, "*LINE") }), 0, 0);
            if (ids.Count > 0)
            {
                var pt0 = new Point3dCollection();
                var dbs0 = ids.Clone();
                var dbs1 = dbs0.TraceBoundary();
                Dictionary<DBObject, Point3dCollection> pt3 = new Dictionary<DBObject, Point3dCollection>();
                // Each traced polyline is sampled once with DividePts(0.1), so the containment
                // test below reuses the same point lists for every pick point.
                foreach (Polyline pl in dbs1) pt3.Add(pl, pl.DividePts(0.1));
                foreach (Point3d p in pts)
                {
                    // The first polyline whose sample points enclose p wins. When none does,
                    // DefaultIfEmpty yields a pair with an empty point list, which the Count check
                    // skips. Two pick points inside the same boundary add that polyline twice.
                    var kv = pt3.Where(x => p.Inside(x.Value)).DefaultIfEmpty(new KeyValuePair<DBObject, Point3dCollection>(null, new Point3dCollection())).FirstOrDefault();
                    if (kv.Value.Count > 0) dbs.Add(kv.Key);
                }

            }

            return dbs;
        }

        /// <summary>
        /// Returns the first traced polyline whose DividePts(0.1) samples enclose p, or null. With
        /// nested loops, the result depends on the order in which CurveToPolygonizer returns them.
        /// </summary>
        public static Curve TraceBoundary(this Point3d p, DBObjectCollection dbs0)
        {
            Curve v = null;
            var pls = dbs0.TraceBoundary();
            foreach (Polyline pl in pls)
                if (p.Inside(pl.DividePts(0.1)))
                {
                    v = pl;
                    break;
                }

            return v;
        }

        /// <summary>
        /// Runs the same search as the overload above, but the containment test uses the polyline's
        /// Coordinates() instead of sampled points.
        /// </summary>
        public static Curve TraceBoundary(this DBObjectCollection dbs0, Point3d p)
        {
            Curve v = null;
            var pls = dbs0.TraceBoundary();
            foreach (Polyline pl in pls)
                if (p.Inside(pl.Coordinates()))
                {
                    v = pl;
                    break;
                }

            return v;
        }

        public static List<Curve> TraceBoundary(this List<Curve> dbs0, int smooth = 10) => dbs0.ToCollection().TraceBoundary(smooth).ToList<Curve>();
        public static DBObjectCollection TraceBoundary(this DBObjectCollection dbs0, int smooth = 10) => dbs0.CurveToPolygonizer(smooth);
        /// <summary>
        /// Each group from CurveToRegion is read as an outer loop followed by holes. The first
        /// curve becomes the region, and every later curve with area above 1e-10 is subtracted from
        /// it. A group whose first region is null or has area of at most 1e-10 contributes nothing,
        /// holes included.
        /// </summary>
        public static List<Region> TraceRegions(this DBObjectCollection dbs0, int smooth = 10)
        {
            List<Region> res = new List<Region>();
            var p = dbs0.CurveToRegion(smooth);

            foreach (var dbs in p)
            {
                Region reg = (dbs.FirstOrDefault() as Curve).ToRegion();
                if (reg!=null && reg.Area > 1.0e-10 )
                {
                    if (dbs.Count > 1)
                    {
                        for (int i = 1; i < dbs.Count; i++)
                        {
                            var sg = (dbs[i] as Curve).ToRegion();
                            if (sg != null && sg.Area > 1.0e-10)
                            {
                                reg.BooleanOperation(BooleanOperationType.BoolSubtract, sg);
                            }
                        }
                    }
                    res.Add(reg);
                }
            }
            return res;
        }

        /// <summary>
        /// Returns the loops of the regions built from the exploded, extended curves, minus those
        /// that match an outer boundary of dbs0.
        /// </summary>
        public static DBObjectCollection TraceBoundaryByRegion(this DBObjectCollection dbs0)
        {
            DBObjectCollection pl = new DBObjectCollection();
            var dbs = dbs0.Explode();
            dbs.TryExtend(0.0001);

            try
            {
                // p0 holds the outer outline. Loops equal to one of its nonzero-area polylines
                // within 0.00001 are skipped below, so only the inner cells remain.
                var p0 = dbs0.TraceOutsideBoundary();
                var rs = Region.CreateFromCurves(dbs.BreakInSets());
                // When no regions are created, this returns the empty collection, not p0.
                if (rs.Count == 0) return pl;
                var pl0 = new List<Polyline>();
                foreach (Polyline pl1 in p0) if (pl1.Area != 0) pl0.Add(pl1);
                foreach (DBObject dBObjectrs in rs)
                {
                    if (dBObjectrs is Region rg0)
                    {
                        foreach (DBObject dBObject in Curves.GetPolylines(rg0))
                        {
                            if (dBObject is Polyline pl2 && pl2.Area != 0)
                            {
                                if (pl0.FirstOrDefault(x=>pl2.Compare(x, 0.00001)) == null) pl.Add(pl2);
                            }
                        }

                    }
                }
                // If every loop matched the outline, as with a single closed shape that has no
                // inner cells, the outline itself is returned.
                if (pl.Count == 0) pl = p0;
            }
            catch (Exception ex)
            {
                EDs.Princ("Using Topology: " + ex.Message);
                // Any failure is reported on the command line, and the extended, exploded curves
                // are polygonized with smooth 8 instead.
                pl = dbs.CurveToPolygonizer(8);
            }
            return pl;
        }

        public static Region BooleanOperate(this DBObjectCollection rs, BooleanOperationType tp)
        {
            // Starts from an empty Region and unites every Region item into it, skipping other
            // objects. An input with no regions returns the empty Region.
            Region reg = new Region();
            foreach (DBObject dBObject in rs)
            {
                if (!(dBObject is Region rg)) continue;
                reg.BooleanOperation(BooleanOperationType.BoolUnite, rg);
            }
            return reg;
        }

        public static List<Curve> TraceOutsideBoundary(this List<Curve> dbs0, int smooth = 10) => dbs0.ToCollection().TraceOutsideBoundary(smooth).ToList<Curve>();
        public static DBObjectCollection TraceOutsideBoundary(this DBObjectCollection dbs0, int smooth = 10)
        {
            // The polygonized loops are the result whenever region creation throws or yields
            // nothing. Otherwise they are replaced by the edges of their union.
            DBObjectCollection ts = dbs0.TraceBoundary(smooth);

            try
            {
                var rs = Region.CreateFromCurves(ts);
                Region reg = new Region();
                if (rs.Count > 0)
                {
                    reg = rs.BooleanOperate(BooleanOperationType.BoolUnite);
                    ts = Curves.GetPolylines(reg);
                }
            }
            catch
            {
            }

            return ts;
        }

        public static List<Curve> TraceOutsideBoundaryRegion(this List<Curve> dbs0, int smooth = 10) => dbs0.ToCollection().TraceOutsideBoundaryRegion().ToList<Curve>();
        /// <summary>
        /// Unlike TraceOutsideBoundary, regions are built straight from the exploded curves without
        /// polygonizing, and the edges of their union are returned.
        /// </summary>
        public static DBObjectCollection TraceOutsideBoundaryRegion(this DBObjectCollection dbs0)
        {
            var pl = new DBObjectCollection();
            var rs = new DBObjectCollection();
            Region reg = new Region();

            try
            {
                var dbs = dbs0.Explode();
                rs = Region.CreateFromCurves(dbs.BreakInSets());
            }
            catch (Exception)
            {
                // 如果遇到错误说明外面看是不构成环的轮廓，那就整体做一次布尔操作，构造一个大面
                try
                {
                    rs = Region.CreateFromCurves(dbs0);
                }catch
                {
                }
            }
            // If both attempts fail, rs stays empty and an empty collection is returned.
            if (rs.Count > 0)
            {
                reg = rs.BooleanOperate(BooleanOperationType.BoolUnite);
                pl = Curves.GetPolylines(reg);
            }

            return pl;
        }

        /// <summary>
        /// Uses the same region build and fallback as TraceOutsideBoundaryRegion, but returns the
        /// united Region itself, or null when no region could be created.
        /// </summary>
        public static Region TraceOutsideRegion(this DBObjectCollection dbs0)
        {
            var pl = new DBObjectCollection();
            var rs = new DBObjectCollection();
            Region reg = null;

            try
            {
                var dbs = dbs0.Explode();
                rs = Region.CreateFromCurves(dbs.BreakInSets());
            }
            catch (Exception)
            {
                // 如果遇到错误说明外面看是不构成环的轮廓，那就整体做一次布尔操作，构造一个大面
                try
                {
                    rs = Region.CreateFromCurves(dbs0);
                }
                catch
                {
                }
            }
            if (rs.Count > 0)
            {
                reg = rs.BooleanOperate(BooleanOperationType.BoolUnite);
            }

            return reg;
        }
    }
}
