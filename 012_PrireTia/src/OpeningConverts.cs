/*
 * Finds beams in a user selection of lines and texts, builds them as multilines and names each one
 * from a nearby text. BRRecognizeOpenings pairs parallel curves of similar length that lie between
 * 10 and MaxBeamB apart into two-vertex Mlines drawn along their centre line. It then passes all
 * Mlines, selected and newly built, through up to three FindNearTxt passes with a growing search
 * radius. Each pass returns the Mlines it could not name, and only those go on to the next pass.
 * All passes share the width cache, the shrinking text list, the result collection and the
 * unnamed-object list, inside one transaction that is committed before the user is asked about
 * unnamed objects.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.ObjectExtents;

namespace PrireTia
{
    public static class OpeningConverts
    {
        public static ObjectIdCollection BRRecognizeOpenings(this ItemSegment pp)
        {
            ObjectIdCollection result = new ObjectIdCollection();
            // Step count passed to each pm.StopPeriod call.
            int NumP = 5;
            var db = Curs.Database;
            ObjectId MsId = BRConverts.CreateMlinestyle(db, "AJSBRT" + pp.ItemType.ToString().ToUpper());
            List<object> filter = new List<object>() { -4, "<OR" };
            filter.Add(-4, "<AND", 0 , "*LINE", -4, "AND>");
            filter.Add(-4, "<AND", 0, "*TEXT", -4, "AND>");
            filter.Add(-4, "OR>");
            Editor ed = Curs.Editor;

            var selected = Selects.Select(ed, filter.ToArray());

            if (selected.Count < 1) return result;

            var UnknownObjs = new List<ObjectId>();
            // Registry values are floored at 500: a stored 300 gives 500, and a stored 1200 gives
            // 1200. A missing value gives the default of 1000.
            double MaxBeamB = new double[] { 500, Regs.Get<double>("MIVELIA\\BR", "MaxBeamB", 1000) }.Max();
            double minl = new double[] { 500, Regs.Get<double>("MIVELIA\\BR", "MinBeamLength", 1000) }.Max();
            using (var tr = Curs.StartTransaction(db))
            {
                BlockTableRecord ms = tr.GetBlockTableRecord(OpenMode.ForWrite);
                List<Entity> sets = selected.ToDBS<Entity>(tr, OpenMode.ForWrite);
                // Texts come from DBText entities and from exploded MText, keeping only visible
                // texts with bounds and at least two characters. The Union drops duplicates.
                var txts = sets.Where<DBText>(x => x.Bounds.HasValue && x.Visible && x.TextString.Length > 1).Union(
                                                sets.Where<MText>().Explode().Where<DBText>(x => x.Bounds.HasValue && x.Visible && x.TextString.Length > 1)).ToList();
                var lines4L = sets.Where<Curve>(x => x.Bounds.HasValue);
                var mls = sets.Where<Mline>(x => x.Bounds.HasValue);
                var pm = new lhProgressMeter("Beams Recognizing", mls.Count + 1, true);
                var lines4 = lines4L.Explode();
                List<Curve> skips = new List<Curve>();
                foreach (Curve x in lines4)
                {
                    // Skips curves already paired, erased curves and curves shorter than minl.
                    if (skips.Contains(x) || x.IsErased || x.Length() < minl) continue;
                    // A partner must be within 25% of x's length (for a 4000 long x, between 3000
                    // and 5000) and roughly parallel, since the two midpoint-to-curve distances
                    // must agree within 0.1. Its distance from x's midpoint must lie between 10
                    // and MaxBeamB. Among matches, the closest in length wins.
                    Curve y = lines4.Where(c => !skips.Contains(c) && c != x && !c.IsErased
                                               && c.Length().Eq(x.Length(), 0.25 * x.Length())
                                               && c.MidPoint(0.5).MinDist(x, true).Eq(x.MidPoint(0.5).MinDist(c, true), 0.1)
                                               && c.MinDist(x.MidPoint(0.5), true).Inside(10, MaxBeamB)).
                    OrderBy(c => (c.Length() - x.Length()).Abs()).FirstOrDefault();
                    if (y == null) continue;
                    // Gap from x's start to the nearer end of y. This works whichever way y was
                    // drawn, and it becomes the Mline scale.
                    double MinDist = new double[] { y.StartPoint.Dist2d(x.StartPoint), y.EndPoint.Dist2d(x.StartPoint) }.Min();
                    if (MinDist.Inside(10, MaxBeamB))
                    {
                        BRConverts.FindConnected(skips, lines4L, x, y);
                        BRConverts.FindConnected(skips, lines4L, y, x);
                        Mline seg = new Mline();
                        seg.Style = MsId;
                        seg.Normal = Vector3d.ZAxis;
                        seg.Layer = x.Layer;
                        seg.ColorIndex = x.ColorIndex;
                        // Each vertex is halfway between an end of x and the nearer end of y, so
                        // the Mline runs along the centre line of the pair.
                        seg.AppendSegment(x.StartPoint.MidPointTo(x.StartPoint.Near(y.StartPoint, y.EndPoint), 0.5));
                        seg.AppendSegment(x.EndPoint.MidPointTo(x.EndPoint.Near(y.StartPoint, y.EndPoint), 0.5));
                        seg.Scale = MinDist;
                        seg.ToDatabase(tr, ms);
                        // Adding the new Mline to mls makes it a candidate for naming below.
                        mls.Add(seg);
                        // Both curves of a pair are marked so that neither is paired again.
                        skips.Add(x);
                        skips.Add(y);
                    }
                }

                foreach (Curve curve in lines4L)
                {
                    curve.ColorIndex = 251;
                }
                pm.StopPeriod("Combine Curves", NumP);
                Dictionary<ObjectId, double> MLS = new Dictionary<ObjectId, double>();
                
                // First pass uses a search radius of 1.5. If Mlines are left unnamed, a second
                // pass uses 5. A final pass at 5 with finished set saves whatever still has no
                // name.
                double Max = 1.5;
                mls = mls.FindNearTxt(tr, ref MLS, pp, ref result, Max, ref txts, ref UnknownObjs, pm);
                if (mls.Any())
                {
                    UnknownObjs = new List<ObjectId>();
                    Max = 5;
                    mls = mls.FindNearTxt(tr, ref MLS, pp, ref result, Max, ref txts, ref UnknownObjs, pm);
                    if (mls.Any())
                    {
                        mls = mls.FindNearTxt(tr, ref MLS, pp, ref result, Max, ref txts, ref UnknownObjs, pm, true);
                    }
                }
                pm.StopPeriod("Preparing Arranged: txts/cvs/mls=" + txts.Count.ToString() + "/" + lines4L.Count.ToString() + "/" + mls.Count().ToString(), NumP);
                pm.EndJob("Ending");

                tr.Commit();
            }
            // Any answer other than Yes, or no unnamed objects at all, passes the full result to
            // SetImpiled instead of only the unnamed objects.
            if (UnknownObjs.Count > 0
                && EDs.Message("Có " + UnknownObjs.Count.ToString() + " đối tượng không Xác định Tên (Text). Bạn có muốn kiểm tra lại hay không?", "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning) == DialogResult.Yes)
            {
                UnknownObjs.SetImpiled(false);
                ed.Regen();
            }
            else
            {
                result.SetImpiled(false);
                ed.Regen();
            }
            return result;
        }

        /// <summary>
        /// Labels each Mline with the nearest text from txts within max and saves it as a Wall
        /// ItemSegment copied from pp. Returns the Mlines left without a name. When finished is
        /// false, those are not saved; when true, they are saved with an empty name, tinted and
        /// added to UnknownObjs.
        /// </summary>
        private static List<Mline> FindNearTxt(this List<Mline> mls, Transaction tr, ref Dictionary<ObjectId, double> MLS, ItemSegment pp, ref ObjectIdCollection ret, double max, ref List<DBText> txts, ref List<ObjectId> UnknownObjs, lhProgressMeter pm = null, bool finished = false)
        {
            var dims = pp.Dimension.SplitToDouble();
            List<Mline> skip = new List<Mline>();
            foreach (Mline x in mls)
            {
                pm.Step(1);
                // Width per style is read once and cached in MLS across passes.
                if (!MLS.ContainsKey(x.Style))
                {
                    MlineStyle m = tr.GetObject(x.Style, OpenMode.ForRead) as MlineStyle;
                    MLS.Add(x.Style, BRConverts.GetWidth(m));
                }
                // Actual width is style width times scale, e.g. a style width of 1 and a scale of
                // 220 gives 220.
                double Wallw = Math.Abs(MLS[x.Style] * x.Scale);

                var b = x.Coordinates();
                if (b.Count < 2) continue;
                Point3d p1 = b.First(), p2 = b.Last(1);
                double ang = p1.GetAngleTo(p2);
                // Mlines under 5 wide are neither saved nor returned, so later passes never see
                // them.
                if (Wallw < 5) continue;
                if (mls.Count < 10) ("Width=" + Wallw.ToString()).Princ();

                string name = "";
                var txt = BRConverts.NearName(txts, p1, p2, ang, max);
                ObjectId TxtId = ObjectId.Null;
                if (txt != null)
                {
                    name = txt.TextString;
                    TxtId = txt.ObjectId;
                    // A text that has been used is removed so that it cannot name a second Mline.
                    txts.Remove(txt);
                }
                
                if (name == "")
                {
                    skip.Add(x);
                    if (!finished) continue; // nếu tên đang rỗng, và không phải là lần cuối thì chuyển sang đối tượng tiếp theo
                }
                x.AddXdata(ItemBaseExtensions.XName(ItemType.Wall), TxtId);
                ItemSegment model = new ItemSegment();
                pp.CopyPropertiesTo(model);
                model.ItemType = ItemType.Wall;
                model.Name = name;
                model.Layer = x.Layer;
                // If pp.Dimension already holds two or more numbers, they are rejoined with "x".
                // Otherwise the measured width is put first, e.g. width 220 with Dimension "500"
                // gives the formatted 220 followed by "x500".
                model.Dimension = dims.Count > 1 ? string.Join("x", dims.Select(d => d.ToString(3))) : Wallw.ToString(3) + "x" + pp.Dimension;
                model.Save(x);
                ret.Add(x.ObjectId);
                // Only Mlines saved without a matched text reach this branch, which happens in the
                // finished pass.
                if (TxtId == ObjectId.Null)
                {
                    x.ColorIndex = 30;
                    UnknownObjs.Add(x.ObjectId);
                }
            }
            return skip;
        }
    }
}
