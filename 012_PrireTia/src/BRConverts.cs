/*
 * Turns pairs of parallel drawing lines into beam multilines and names each beam from nearby text.
 * BRRecognizeBeams selects line and text entities, pairs curves of similar length, and uses
 * FindConnected to stretch each curve across connected pieces before building an Mline between the
 * two edges. The Mline uses the style from CreateMlinestyle. FindNearTxt then runs up to three
 * passes that attach the closest text as the beam name, using NearName and the BottomBase/TopBase
 * offsets. The MLS dictionary caches style widths across passes, and the shared text list loses
 * each text once it has been used.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;
using lorlaVik;
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.ApplicationServices;
using lorlaVik.AutoCad.ObjectExtents;
using Autodesk.AutoCAD.EditorInput;
using System.Windows.Forms;

namespace PrireTia
{
    /// <summary>
    /// Extension helpers for beam recognition; every method works inside a caller's transaction
    /// except CreateMlinestyle, which commits its own.
    /// </summary>
    internal static class BRConverts
    {
        /// <summary>
        /// Returns the ids of every Mline saved as a beam; returns an empty collection when the
        /// selection holds fewer than two entities.
        /// </summary>
        static internal ObjectIdCollection BRRecognizeBeams(this ItemSegment pp)
        {
            double MaxBeamB;
           
            ObjectIdCollection ret = new ObjectIdCollection();
            Database db = Curs.Database;
            ObjectId msid = db.CreateMlinestyle();
            // When no layer is configured, an "Auto" colour entry is used so the filters below
            // fall back to matching on type alone.
            lhColor ptc = MyCommands.prc.Layer.Layer ?? new lhColor(lhColor.InitColor.Auto, "Auto", "-", 30);
            lhColor ttc = MyCommands.prc.LayerText.Layer ?? new lhColor(lhColor.InitColor.Auto, "Auto", "-", 30);
            // Builds a DXF filter of the form OR( AND(lines[, layer]), AND(texts[, layer]) ) so
            // one selection gets both curves and labels.
            List<object> filter = new List<object>() { -4, "<OR" };
            if (ptc != null && !ptc.Key.Any("auto")) filter.Add(-4, "<AND", 0, "*LINE", 8, ptc.Key, -4, "AND>");
            else filter.Add(-4, "<AND", "0", "*LINE", -4, "AND>");
            if (ttc != null && !ttc.Key.Any("auto")) filter.Add(-4, "<AND", 0, "*TEXT", 8, ttc.Key, -4, "AND>");
            else filter.Add(-4, "<AND", 0, "*TEXT", -4, "AND>");
            filter.Add(-4, "OR>");
            Editor edt = Curs.Editor;
            var all = Selects.Select(edt, filter.ToArray());
            if (all.Count < 2) return ret;
            List<ObjectId> UnknownObjs = new List<ObjectId>();
            // Both thresholds are read from the registry with a default of 1000 and a floor of
            // 500.
            MaxBeamB = Maths.Max(500, Regs.Get("MIVELIA\\BR", "MaxBeamB", 1000d));
            double MinBeamL = Maths.Max(500, Regs.Get("MIVELIA\\BR", "MinBeamLength", 1000d));
            using (Transaction tr = Curs.StartTransaction(db))
            {
                var bt = tr.GetBlockTableRecord(OpenMode.ForWrite);
                var ents = all.ToDBS<Entity>(tr, OpenMode.ForWrite);

                // Texts come from DBText and from exploded MText; single-character strings are
                // dropped because they are unlikely to be beam names.
                var txts = ents.Where<DBText>().Union(ents.Where<MText>().Explode().Where<DBText>())
                    .Where(x => x.Bounds.HasValue && x.Visible && x.TextString.Length > 1).ToList();
                var crvs = ents.Where<Curve>(x => x.Bounds.HasValue);
                var mlns = ents.Where<Mline>(x => x.Bounds.HasValue);
                lhProgressMeter pm = new lhProgressMeter("Beams Recognizing", mlns.Count + 1, true);
                // Pairing works on the exploded pieces, while FindConnected below searches the
                // unexploded curve list.
                var cvs = crvs.Explode();
                List<Curve> skips = new List<Curve>();
                Dictionary<ObjectId, double> MLS = new Dictionary<ObjectId, double>();
                foreach (Curve cv in cvs)
                {
                    // Curves already paired, erased, or shorter than MinBeamL cannot start a beam.
                    if (skips.Contains(cv) || cv.IsErased || cv.Length() < MinBeamL) continue;
                    // A partner must be within 25% of this curve's length. Each curve's midpoint
                    // must lie at the same distance (within 0.1) from the other curve, which
                    // roughly means the two are parallel. The gap must be between 10 and MaxBeamB.
                    // Example: a 4000 curve accepts partners of 3000–5000 long, and the one
                    // closest in length wins.
                    var cvres = cvs.Where(x => !skips.Contains(x) && x != cv && !x.IsErased && (x.Length()).Eq(cv.Length(), 0.25 * cv.Length())
                    && (x.MidPoint(0.5).MinDist(cv, true)).Eq(cv.MidPoint(0.5).MinDist(x, true), 0.1)
                    && (x.MinDist(cv.MidPoint(0.5), true)).Inside(10, MaxBeamB))
                        .OrderBy(x => (x.Length() - cv.Length()).Abs()).FirstOrDefault();

                    if (cvres != null)
                    {
                        // The beam width is the distance from this curve's start to the nearer end
                        // of the partner.
                        var d = new List<double> { cvres.StartPoint.Dist2d(cv.StartPoint), cvres.EndPoint.Dist2d(cv.StartPoint) }.Min();
                        if (d.Inside(10, MaxBeamB))
                        {
                            // Extends each edge in turn across collinear connected pieces, and
                            // marks those pieces as used so they never start another beam.
                            skips.FindConnected(crvs, cv, cvres);
                            skips.FindConnected(crvs, cvres, cv);
                            Mline ml = new Mline();
                            ml.Style = msid;
                            ml.Normal = Vector3d.ZAxis;
                            ml.Layer = cv.Layer;
                            ml.ColorIndex = cv.ColorIndex;
                            // Each Mline vertex is the midpoint between an edge end and the
                            // nearest partner end, so the Mline runs along the beam's centreline.
                            ml.AppendSegment(cv.StartPoint.MidPointTo(cv.StartPoint.Near(cvres.StartPoint, cvres.EndPoint), .5));
                            ml.AppendSegment(cv.EndPoint.MidPointTo(cv.EndPoint.Near(cvres.StartPoint, cvres.EndPoint), .5));
                            // The style's elements span 1 unit in total (see GetWidth), so a scale
                            // of d gives a drawn width of d.
                            ml.Scale = d;
                            ml.ToDatabase(tr, bt);
                            mlns.Add(ml);
                            skips.Add(cv);
                            skips.Add(cvres);
                        }
                    }
                }
                // Source curves are recoloured to 251 to show they have been processed.
                foreach (var item in crvs)
                {
                    item.ColorIndex = 251;
                }
                pm.StopPeriod("Combine Curves", 5);
                double space = 1.5;
                // The first pass uses a tight text distance of 1.5 text heights. Any Mline left
                // unnamed goes to a second pass at 5 heights. A final pass with finished set saves
                // the beams that are still unnamed.
                mlns = mlns.FindNearTxt(tr, ref MLS, pp, ref ret, space, ref txts, ref UnknownObjs, pm);
                if (mlns.Any())
                {
                    // Unknown objects are added only in a pass run with finished set, so clearing
                    // the list here discards nothing.
                    UnknownObjs = new List<ObjectId>();
                    space = 5;
                    mlns = mlns.FindNearTxt(tr, ref MLS, pp, ref ret, space, ref txts, ref UnknownObjs, pm);
                    if (mlns.Any())
                    {
                        mlns = mlns.FindNearTxt(tr, ref MLS, pp, ref ret, space, ref txts, ref UnknownObjs, pm, true);
                    }
                }
                pm.StopPeriod("Preparing Arranged: txts/cvs/mls=" + txts.Count + "/" + crvs.Count() + "/" + mlns.Count(), 5);
                pm.EndJob("Ending");
                tr.Commit();
            }
            // Asks the user whether to review the unnamed beams. Yes selects those beams; any
            // other answer, or no unnamed beams, selects every beam that was created.
            if (UnknownObjs.Count > 0 && EDs.Message("Có " + UnknownObjs.Count.ToString() + " đối tượng không Xác định Tên (Text). Bạn có muốn kiểm tra lại hay không?", "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning) == DialogResult.Yes)
            {
                UnknownObjs.SetImpiled(false);
                edt.Regen();
            }

            else
            {
                ret.SetImpiled(false);
                edt.Regen();
            }
            return ret;
        }
        /// <summary>
        /// Names and saves each Mline, and returns those left without a name. When finished is true
        /// the nameless ones are saved too, coloured 30 and listed in UnknownObjs. Matched texts
        /// are removed from txts so no label names two beams.
        /// </summary>
        static List<Mline> FindNearTxt(this List<Mline> mls, Transaction tr, ref Dictionary<ObjectId, double> MLS, ItemSegment pp, ref ObjectIdCollection ret, double max, ref List<DBText> txts, ref List<ObjectId> UnknownObjs
            , lhProgressMeter pm = null, bool finished = false)
        {
            var dimens = pp.Dimension.SplitToDouble();
            List<Mline> remod = new List<Mline>();
            foreach (var ml in mls)
            {
                pm.Step();
                // Style widths are cached per style id in MLS, so each style is opened only once
                // across all passes.
                if (!MLS.ContainsKey(ml.Style))
                {
                    MlineStyle mlstyle = tr.GetObject(ml.Style, OpenMode.ForRead) as MlineStyle;
                    MLS.Add(ml.Style, mlstyle.GetWidth());
                }
                // The drawn width is the style width times the Mline scale; with the style from
                // CreateMlinestyle this equals the scale.
                var w = (MLS[ml.Style] * ml.Scale).Abs();
                var vertices = ml.Coordinates();
                if (vertices.Count < 2) continue;
                var p01 = vertices.First();
                var p02 = vertices.Last(1);
                var angl = p01.GetAngleTo(p02);
                // Mlines narrower than 5 units are skipped and never named or saved.
                if (w < 5) continue;
                if (mls.Count < 10) EDs.Princ("Width=" + w.ToString(), "");
                string name = "";
                var txt = txts.NearName(p01, p02, angl, max);
                ObjectId txtOid = ObjectId.Null;
                if (txt != null)
                {
                    name = txt.TextString;
                    txtOid = txt.ObjectId;
                    txts.Remove(txt);
                }
                // Unnamed Mlines are kept for the next pass. On a finished pass they go on to be
                // saved with an empty name.
                if (name == "")
                {//tim trong cac mline khac dat sau no
                    remod.Add(ml);
                    if (!finished) continue;
                }
                ml.AddXdata(ItemType.Beam.XName(), txtOid);
                ItemSegment ir = new ItemSegment();
                pp.CopyPropertiesTo(ir);
                ir.ItemType = ItemType.Beam;
                ir.Name = name;
                ir.Layer = ml.Layer;
                // If the template dimension holds several numbers, they are rejoined with "x".
                // Otherwise the measured width is placed in front of it, e.g. width 300 and
                // dimension "600" give "300…x600".
                ir.Dimension = (dimens.Count > 1 ? string.Join("x", dimens.Select(x => x.ToString(3))) : w.ToString(3) + "x" + pp.Dimension);
                ir.Save(ml);
                ret.Add(ml.ObjectId);
                if (txtOid == ObjectId.Null)
                {
                    ml.ColorIndex = 30;
                    UnknownObjs.Add(ml.ObjectId);
                }
            }
            return remod;
        }
        /// <summary>
        /// Extends match along its own line across curves chained to either end, and adds each
        /// chained curve to skips. Note that start begins at match's EndPoint and end at its
        /// StartPoint.
        /// </summary>
        static public void FindConnected(this List<Curve> skips, List<Curve> cvs, Curve match, Curve opposite)
        {
            var start = match.EndPoint;
            var end = match.StartPoint;
            double tol = 3;
            Point3d nx = start;
            // A candidate must not be match or opposite, and must not already be skipped. Its end
            // must touch the current chain tip within 3 units.
            var tes = cvs.Where(x => !x.Eq(match, 0.001) && !x.Eq(opposite, 0.001) && !skips.Contains(x)
             && !skips.Any(s => s.Eq(x, tol)))
                .FirstOrDefault(x => x.IsConnectedTo(nx, tol));
            while (tes != null)
            {
                nx = nx.Far(tes.StartPoint, tes.EndPoint);
                skips.Add(tes);
                // The candidate's vertices are projected onto match's extended line; the
                // projection farthest from the other end is the new reach. Example: match from
                // (0,0) to (1000,0) and a piece from (1000,0) to (1500,0) give a reach of
                // (1500,0).
                var pas = tes.Coordinates().ToList().Select(x => match.GetClosestPointTo(x, true)).OrderBy(x => -x.Dist2d(end)).FirstOrDefault();
                // The walk stops as soon as a piece would not lengthen the span, so a branch that
                // turns back ends the search.
                if (pas.Dist2d(end) > (start.Dist2d(end)))
                    start = pas;
                else { tes = null; break; }
                tes = cvs.Where(x => !x.Eq(match, 0.001) && !x.Eq(opposite, 0.001) && !skips.Contains(x)
             && !skips.Any(s => s.Eq(x, tol)))
                    .FirstOrDefault(x => x.IsConnectedTo(nx, tol));
            }
            // The second walk grows the other end, measuring against the already extended start.
            nx = end;
            tes = cvs.Where(x => !x.Eq(match, 0.001) && !x.Eq(opposite, 0.001) && !skips.Contains(x)
             && !skips.Any(s => s.Eq(x, tol)))
                .FirstOrDefault(x => x.IsConnectedTo(nx, tol));
            while (tes != null)
            {
                nx = nx.Far(tes.StartPoint, tes.EndPoint);
                skips.Add(tes);
                var pas = tes.Coordinates().ToList().Select(x => match.GetClosestPointTo(x, true)).OrderBy(x => -x.Dist2d(start)).FirstOrDefault();
                if (pas.Dist2d(start) > (start.Dist2d(end)))
                    end = pas;
                else { tes = null; break; }
                tes = cvs.Where(x => !x.Eq(match, 0.001) && !x.Eq(opposite, 0.001) && !skips.Contains(x)
            && !skips.Any(s => s.Eq(x, tol)))
               .FirstOrDefault(x => x.IsConnectedTo(nx, tol));
            }
            // Rewrites match's endpoints to the extended span.
            match.Set(null, start, end);
        }
        /// <summary>
        /// Returns the id of the named Mline style, creating it in its own committed transaction
        /// when it does not exist yet.
        /// </summary>
        static public ObjectId CreateMlinestyle(this Database db, string name = "AJSBRTBEAM")
        {
            ObjectId mlstyleId = ObjectId.Null;
            using (var trans = db.TransactionManager.StartTransaction())
            {
                DBDictionary mldic = (DBDictionary)trans.GetObject(db.MLStyleDictionaryId, OpenMode.ForRead);
                // The new style has elements at offsets +0.5 and −0.5 with ByLayer colour, square
                // caps and 90° end angles, so its total width is 1.
                if (!mldic.Contains(name))
                {
                    mldic.UpgradeOpen();
                    MlineStyle mlStyle = new MlineStyle();
                    mldic.SetAt(name, mlStyle);
                    trans.AddNewlyCreatedDBObject(mlStyle, true);
                    mlStyle.EndAngle = Math.PI / 2;
                    mlStyle.StartAngle = Math.PI / 2;
                    mlStyle.StartSquareCap = true;
                    mlStyle.EndSquareCap = true;
                    mlStyle.Name = name;
                    mlstyleId = mlStyle.ObjectId;
                    var clr = Color.FromColorIndex(ColorMethod.ByLayer, 256);
                    MlineStyleElement mlElem = new MlineStyleElement(0.5, clr, db.Celtype);
                    mlStyle.Elements.Add(mlElem, true);
                    mlElem = new MlineStyleElement(-0.5, clr, db.Celtype);
                    mlStyle.Elements.Add(mlElem, false);
                }
                else mlstyleId = mldic.GetAt(name);
                trans.Commit();
            }
            return mlstyleId;
        }
        /// <summary>
        /// Prefers a text whose insertion point lies within max text heights of the segment
        /// p01–p02, ranked by a point half a height below it. If none qualifies, it tries points
        /// above the text instead. Example: height 300 and max 1.5 give a limit of 450.
        /// </summary>
        static public DBText NearName(this List<DBText> txts, Point3d p01, Point3d p02, double angle, double max)
        {
            var txtnear = txts.Where(x => x.BottomBase(0).MinDist(p01, p02) < max * x.Height).OrderBy(x => x.BottomBase(.5).MinDist(p01, p02))
                .FirstOrDefault();
            if (txtnear == null)
            {
                // The fallback tests one text height above the insertion and ranks by 1.5 heights
                // above, which catches labels placed under the beam.
                txtnear = txts.Where(x => x.TopBase(0).MinDist(p01, p02) < max * x.Height).OrderBy(x => x.TopBase().MinDist(p01, p02))
                    .FirstOrDefault();
            }
            return txtnear;
        }
        /// <summary>
        /// MText version of the same two-step search, using Location instead of Position.
        /// </summary>
        static public MText NearName(this List<MText> txts, Point3d p01, Point3d p02, double angle, double max)
        {
            var txtnear = txts.Where(x => x.BottomBase(0).MinDist(p01, p02) < max * x.Height).OrderBy(x => x.BottomBase(.5).MinDist(p01, p02))
                .FirstOrDefault();
            if (txtnear == null)
            {
                txtnear = txts.Where(x => x.TopBase(0).MinDist(p01, p02) < max * x.Height).OrderBy(x => x.TopBase().MinDist(p01, p02))
                    .FirstOrDefault();
            }
            return txtnear;
        }
        /// <summary>
        /// Steps perpendicular to the text direction, downward, by dist text heights (or dist units
        /// when relative is false); BottomBase(0) is the insertion point itself.
        /// </summary>
        static public Point3d BottomBase(this DBText x, double dist = 0.5, bool relative = true) => x.Position.Polar(x.Rotation - Math.PI / 2, relative ? dist * x.Height : dist);
        /// <summary>
        /// Steps upward by (dist + 1) heights, so TopBase(0) lies at the top of the text line.
        /// Example: height 250 gives 375 for the default dist.
        /// </summary>
        static public Point3d TopBase(this DBText x, double dist = 0.5, bool relative = true) => x.Position.Polar(x.Rotation + Math.PI / 2, relative ? (dist + 1) * x.Height : dist);
        static public Point3d BottomBase(this MText x, double dist = 0.5, bool relative = true) => x.Location.Polar(x.Rotation - Math.PI / 2, relative ? dist * x.Height : dist);
        static public Point3d TopBase(this MText x, double dist = 0.5, bool relative = true) => x.Location.Polar(x.Rotation + Math.PI / 2, relative ? (dist + 1) * x.Height : dist);
        /// <summary>
        /// Total width is the sum of absolute element offsets; for offsets ±0.5 this gives 1.
        /// </summary>
        static public double GetWidth(this MlineStyle mst)
        {
            double r = 0;
            foreach (MlineStyleElement mse in mst.Elements) r += mse.Offset.Abs();
            return r;
        }


    }
}
