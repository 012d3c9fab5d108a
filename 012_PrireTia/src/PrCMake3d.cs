/*
 * Builds AutoCAD 3D solids for structural members (beams, walls, columns, floors) by sweeping a
 * cross-section region along a short path line, once per base level of the member. Swept picks the
 * profile and path for each member type, using the shared level list in MyCommands.MS.Levels to
 * find each level's elevation and the next level above it. ToDB then writes each solid into the
 * given block table record with extended data, a per-level copy of the member and an optional name
 * label. Swept1 builds a single solid from the member's dimension text without adding it to the
 * drawing, and the remaining helpers create polylines from points.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PrireTia
{
    public static class PRCMake3d
    {
        /// <summary>
        /// 사각형지오매트리 돌출체를 생성한다.
        /// </summary>
        public static List<ObjectId> Swept(this ItemSegment pp, Transaction tr, BlockTableRecord btr)
        {
            // Switches the extra progress messages printed through Princ.
            bool test = true;
            var ids = new List<ObjectId>();
            ("\n\nSwept: pp=" + pp.ItemType.ToString() + " " + pp.Curve?.ToString()).Princ();
            if (pp.ItemType == ItemType.Beam)
            {
                // Width and depth are reread from the dimension text only when one of them is
                // zero; if either is still zero the beam is reported and an empty list is
                // returned.
                if (pp.B.Eq(0) || pp.H.Eq(0))
                    pp.ReadBxH(pp.Dimension);

                if (pp.B.Eq(0) || pp.H.Eq(0)) { ("pp.Name=" + pp.Name + " B/H=" + pp.B + "/" + pp.H).Princ(); return ids; }
                foreach (var lv in pp.GetBaseLevels)
                {
                    var h0 = MyCommands.MS.Levels.FirstOrDefault(x => x.Name.Eq(lv)).Elevation;
                    // The top is the lowest level strictly above the base level, found after
                    // sorting by elevation; a base level with nothing above it produces no beam.
                    var top = MyCommands.MS.Levels.OrderBy(x => x.Elevation).FirstOrDefault(x => x.Elevation > h0);
                    if (top == null) continue;
                    var h1 = top.Elevation;
                    // The path runs half the depth below the top level, so a solid centred on it
                    // sits just under that level: with h1 = 3000 and H = 600 the path lies at
                    // 2700.
                    var pl = new Line(pp.Start().Move(0, 0, h1 - (0.5) * pp.H), pp.End().Move(0, 0, h1 - (0.5) * pp.H));
                    // Segments shorter than 10 drawing units are skipped.
                    if (pl == null || pl.Length() < 10) continue;
                    if (test) ("Swept: " + pp.ItemType.ToString() + " draw pl: " + pl.StartPoint + "/" + pl.EndPoint).Princ();
                    var v = pl.GetFirstDerivative(pl.StartPoint);
                    var pl1 = Curves.Rectangle(pp.B, pp.H);
                    // The rectangle is turned to face along the path so the sweep gives a true
                    // cross-section.
                    pl1.Normal = v.GetNormal();
                    var rg = pl1.ToRegion();
                    if (test) ("Swept: rg=" + rg.Area).Princ();
                    try
                    {
                        var sd = new Solid3d();
                        sd.CreateSweptSolid(rg, pl, new SweepOptions());
                        // Moves the solid so its centroid lands on the path midpoint, whatever
                        // position the profile had before the sweep.
                        sd.TransformBy(Matrix3d.Displacement(sd.MassProperties.Centroid.GetVectorTo(pl.MidPoint(.5))));
                        if (sd != null) ids.Add(sd.ToDB(pp, lv, tr, btr));
                    }
                    catch (Autodesk.AutoCAD.Runtime.Exception ex)
                    {
                        ("Error: " + ex.Message).Princ();
                        // On failure the path and profile are written into the drawing so the
                        // inputs that failed can be inspected.
                        pl.ToDatabase();
                        rg.ToDatabase();
                    }
                }
            }
            else if (pp.ItemType == ItemType.Wall)
            {
                foreach (var lv in pp.GetBaseLevels)
                {
                    var h0 = MyCommands.MS.Levels.FirstOrDefault(x => x.Name.Eq(lv)).Elevation;
                    // Takes the first level above the base in list order, or the base plus H when
                    // none is higher; the list is in elevation order only once the column branch
                    // has sorted it.
                    var h1 = MyCommands.MS.Levels.Any(x => x.Elevation > h0) ? MyCommands.MS.Levels.Where(x => x.Elevation > h0).First().Elevation : h0 + pp.H;

                    // The path is vertical, rising from the plan midpoint of the wall line at the
                    // base elevation up to h1.
                    var pt = pp.Start().NoZ().MidPointTo(pp.End().NoZ(), 0.5).Move(0, 0, h0);
                    var pl = new Line(pt, pt.Move(0, 0, h1 - h0));
                    if (pl == null || pl.Length() < 10) continue;
                    if (test) ("Swept: " + pp.ItemType.ToString() + " draw pl: " + pl.StartPoint + "/" + pl.EndPoint).Princ();

                    // The wall centre line at base height is offset by half of B to each side,
                    // giving a footprint B thick, for example 100 each way for B = 200.
                    var pl1 = Curves.FromVertexs(pp.Start().MatchZ(h0), pp.End().MatchZ(h0)).RecOffset(0.5 * pp.B, 0.5 * pp.B);
                    var rg = pl1.ToRegion();
                    if (test) ("Swept: rg=" + rg.Area).Princ();

                    try
                    {
                        var sd = new Solid3d();
                        sd.CreateSweptSolid(rg, pl, new SweepOptions());
                        sd.TransformBy(Matrix3d.Displacement(sd.MassProperties.Centroid.GetVectorTo(pl.MidPoint(.5))));
                        if (sd != null) ids.Add(sd.ToDB(pp, lv, tr, btr));
                    }
                    catch (Autodesk.AutoCAD.Runtime.Exception ex)
                    {
                        ("Error: " + ex.Message).Princ();
                        pl.ToDatabase();
                        rg.ToDatabase();
                    }
                }
            }
            else if (pp.ItemType == ItemType.Column)
            {
                if (pp.B.Eq(0) || pp.H.Eq(0)) pp.ReadBxH(pp.Dimension);
                // A column uses its own outline when it has one; otherwise it gets a B by H
                // rectangle centred on (X1, Y1) at zero elevation.
                var rg = (pp.Curve != null
                    ? pp.Curve.Clone() as Curve
                    : Curves.ToPolyline(
                    new Extents3d(
                    new Point3d(-0.5 * pp.B + pp.X1, -0.5 * pp.H + pp.Y1, 0),
                    new Point3d(0.5 * pp.B + pp.X1, 0.5 * pp.H + pp.Y1, 0)), true)).ToRegion();

                // Regions with an area of 0.001 or less are treated as empty and produce no solid.
                if (rg != null && rg.Area > 0.001)
                {
                    try
                    {
                        if (MyCommands.MS.Levels == null) MyCommands.MS.Levels = new List<NamedLine>();
                        // Sorts the shared level list and stores it back, so every later lookup by
                        // list order, including the wall branch, sees levels from lowest to
                        // highest.
                        MyCommands.MS.Levels = MyCommands.MS.Levels.OrderBy(x => x.Elevation).ToList();
                        foreach (var lv in pp.GetBaseLevels)
                        {
                            var h0 = MyCommands.MS.Levels.FirstOrDefault(x => x.Name.Eq(lv)).Elevation;
                            var h1 = MyCommands.MS.Levels.Any(x => x.Elevation > h0) ? MyCommands.MS.Levels.Where(x => x.Elevation > h0).First().Elevation : h0 + pp.H;

                            // Z1 offsets the column base from its level and Z2 offsets its top
                            // from the next level: with h0 = 0, Z1 = 0, h1 = 3000 and Z2 = -200
                            // the path is 2800 long.
                            var pt0 = new Point3d(pp.X1, pp.Y1, 0).Move(0, 0, h0 + pp.Z1);
                            // Each level gets its own copy of the region, so the original stays at
                            // its first position.
                            var rg2 = rg.Clone() as Region;
                            rg2.Move(rg2.Centroid(), pt0);
                            ("Swept: rg=" + rg2.Area).Princ();
                            var ln = new Line(pt0, pt0.Move(0, 0, h1 + pp.Z2 - pt0.Z));
                            var sd = new Solid3d();
                            ("Swept: ln=" + ln.StartPoint + "/" + ln.EndPoint).Princ();

                            sd.CreateSweptSolid(rg2, ln, new SweepOptions());
                            sd.TransformBy(Matrix3d.Displacement(sd.MassProperties.Centroid.GetVectorTo(ln.MidPoint(.5))));

                            if (sd != null) ids.Add(sd.ToDB(pp, lv, tr, btr));
                        }
                    }
                    catch (Autodesk.AutoCAD.Runtime.Exception ex)
                    {
                        ("Error: " + ex.Message).Princ();
                    }
                }
            }
            else if (pp.ItemType == ItemType.Floor)
            {
                var c0 = pp.Curve;
                if (c0 != null)
                {
                    // The floor solid takes the layer of its outline curve.
                    pp.Layer = c0.Layer;
                    var rg = (c0.Clone() as Curve)?.ToRegion();
                    ("swept: " + c0.ToXY()).Princ();
                    try
                    {
                        foreach (var lv in pp.GetBaseLevels)
                        {
                            var h0 = MyCommands.MS.Levels.FirstOrDefault(x => x.Name.Eq(lv)).Elevation;
                            var h1 = MyCommands.MS.Levels.OrderBy(x => x.Elevation).FirstOrDefault(x => x.Elevation > h0).Elevation;
                            var pt0 = rg.Centroid();
                            // The slab starts at the region's plan centroid, raised to the level
                            // elevation plus Z1, and is swept upward by its thickness H.
                            pt0 = new Point3d(pt0.X, pt0.Y, h0 + pp.Z1);
                            var rg2 = rg.Clone() as Region;
                            rg2.Move(rg2.Centroid(), pt0);
                            ("Swept: rg=" + rg2.Area).Princ();
                            var cc = new Line(pt0, pt0.Move(0, 0, pp.H));
                            var sd = new Solid3d();
                            ("Swept: ln=" + cc.StartPoint + "/" + cc.EndPoint).Princ();

                            sd.CreateSweptSolid(rg2, cc, new SweepOptions());
                            sd.TransformBy(Matrix3d.Displacement(sd.MassProperties.Centroid.GetVectorTo(cc.MidPoint(.5))));
                            if (sd != null) ids.Add(sd.ToDB(pp, lv, tr, btr));

                        }
                    }
                    catch (Autodesk.AutoCAD.Runtime.Exception ex)
                    {
                        ("Error: " + ex.Message).Princ();
                    }
                }
            }
            return ids;
        }
        /// <summary>
        /// Adds a solid to the drawing and returns its id, followed by the id of its name label
        /// when one is drawn.
        /// </summary>
        static List<ObjectId> ToDB(this Solid3d s3d, ItemSegment pp, string lv, Transaction tr, BlockTableRecord btr)
        {
            var ids = new List<ObjectId>();
            if (pp.Curve != null) s3d.Color = pp.Curve.Color;
            s3d.ToDatabase(tr, btr);
            s3d.SetLayer(pp.Layer);
            // The extended data holds the source object id, the member type and the printed
            // property list, and the same data is attached to the label.
            var ls = new List<object>() { pp.ObjectId, pp.ItemType };
            ls.Add(pp.PrincProperties());
            s3d.AddXdata("MIVELIA.BRT.3DSOLID", ls.ToArray());
            // The member is copied with its base levels cut down to the one level of this solid,
            // so each per-level solid stores only its own level.
            var pp1 = pp.Clone();
            pp1.BaseLevels = lv.ConvertToList<string>();
            pp1.BaseLevel = lv;
            pp1.Save(s3d);
            ids.Add(s3d.ObjectId);

            // A label is drawn only when the DrawNameTxt setting is on and the member has a
            // non-empty name.
            if ("MIVELIA\\BR".Get("DrawNameTxt", true) && pp.Name != null && pp.Name != "")
            {
                var txt = new DBText
                {
                    Color = s3d.Color,
                    Height = Math.Max(100, Math.Min(200, 0.5 * pp.H)),
                    TextString = pp.Name,
                    Normal = (!pp.Start().Dist2d(pp.End()).Eq(0, 0.00001))
                    ? pp.Start().GetVectorTo(pp.End()).GetNormal().RotateBy(-Math.PI / 2, Vector3d.ZAxis) : -Vector3d.YAxis
                };
                // Moves the label so its middle centre sits on the solid's centroid.
                txt.TransformBy(Matrix3d.Displacement(txt.MiddleCenter().GetVectorTo(s3d.MassProperties.Centroid)));
                txt.AddXdata("MIVELIA.BRT.3DSOLID", ls.ToArray());
                ids.Add(txt.ToDatabase(tr, btr));
            }
            return ids;
        }
        /// <summary>
        /// Returns a solid that has not been added to any database, or null when the segment is
        /// under 10 units, the dimensions have no value above 10, or the sweep fails.
        /// </summary>
        public static Solid3d Swept1(this ItemSegment pp)
        {
            var pl = new Line(pp.Start(), pp.End());
            if (pl == null || pl.Length() < 10) return null;
            var test = true;
            if (test) ($" draw pl: {pl.StartPoint}/{pl.EndPoint} pp.z1/2={pp.Z1}/{pp.Z2} back: {pp.BackStart}/{pp.BackEnd}")
                    .Princ();
            var ddd = pp.Dimension.SplitToDouble();
            (@"Swept: pp.dim=" + pp.Dimension).Princ();
            // Only values above 10 count as section sizes; the first gives the width and the last
            // the depth, so values of 300 and 600 give a 300 by 600 section and a single value
            // gives a square.
            if (ddd.Any(x => x > 10))
            {
                var v0 = pl.GetFirstDerivative(pl.StartPoint);
                // This rectangle has a corner at the origin, and the displacement after the sweep
                // recentres the solid on the segment midpoint.
                var pl1 = Curves.Rec(new Point2d(0, 0), new Point2d(ddd.FirstOrDefault(x => x > 10),
                    ddd.LastOrDefault(x => x > 10)), false);
                pl1.Normal = v0.GetNormal();
                var rg = pl1.ToRegion();
                ("Swept: rg=" + rg.Area).Princ();
                try
                {
                    var sd = new Solid3d();
                    if (test) ("Swept: ln=" + $"{pl.StartPoint}/{pl.EndPoint}").Princ();
                    sd.CreateSweptSolid(rg, pl, new SweepOptions());
                    sd.TransformBy(Matrix3d.Displacement(sd.MassProperties.Centroid.GetVectorTo(pl.MidPoint(.5))));
                    if (sd != null)
                    {
                        // Colour is copied only for an index from 1 to 255, leaving the solid's
                        // own colour otherwise.
                        if (pp.Curve != null && pp.Curve.ColorIndex > 0 && pp.Curve.ColorIndex < 256) sd.ColorIndex = pp.Curve.ColorIndex;
                        sd.SetLayer(pp.Layer);
                    }
                    return sd;
                }
                catch (Autodesk.AutoCAD.Runtime.Exception ex)
                {
                    ("Error: " + ex.Message).Princ();
                    pl.ToDatabase();
                    rg.ToDatabase();
                }
            }
            return null;
        }

        /// <summary>
        /// 3D폴리라인을 그린다.
        /// </summary>
        public static Polyline3d New3DPline(this Point3d p1, params Point3d[] pts)
        {
            // Builds an open simple 3D polyline through p1 and then each of the given points.
            var pt3dc = new Point3dCollection();
            pt3dc.Add(p1);
            pt3dc.Add(pts);
            return new Polyline3d(Poly3dType.SimplePoly, pt3dc, false);
        }

        /// <summary>
        /// 2D폴리라인을 그린다.
        /// </summary>
        public static Polyline2d New2DPline(this Point3d p1, params Point3d[] pts)
        {
            var pt3dc = new Point3dCollection();
            pt3dc.Add(p1);
            pt3dc.Add(pts);
            // One zero bulge per vertex, keeping every segment straight; elevation and widths are
            // also zero.
            var dd = new DoubleCollection();
            foreach (var d in pt3dc) dd.Add(0);
            return new Polyline2d(Poly2dType.SimplePoly, pt3dc, 0, false, 0, 0, dd);
        }

        /// <summary>
        /// 2D폴리라인을 그린다.
        /// </summary>
        public static Polyline NewPline(this Point3d p1, params Point3d[] pts)
        {
            Polyline pl = null;
            // Returns null when no points follow p1, as one vertex makes no polyline.
            if (pts.Length > 0)
            {
                pl = new Polyline();
                int ii = 0;
                // Vertices keep only X and Y; the Z of every point is dropped.
                pl.AddVertexAt(ii++, p1.To2d(), 0, 0, 0);
                foreach (var p in pts)
                    pl.AddVertexAt(ii++, new Point2d(p.X, p.Y), 0, 0, 0);
            }
            return pl;
        }
    }
}
