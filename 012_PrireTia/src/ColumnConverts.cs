/*
 * Finds columns in a user selection and names each one from a nearby text. Curves, arcs and
 * circles, plus texts, are picked with filters built from the configured layers. The longest
 * curves that do not lie on one another are kept and turned into closed outlines, which are
 * written to model space. FindNearTxt then measures each outline and takes the nearest unused text
 * as its name, over up to three passes with a widening search radius. The last pass also keeps
 * outlines with no text. The ref lists carry the used texts, the found points and the result ids
 * from one pass to the next.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.ObjectExtents;
using Autodesk.AutoCAD.Colors;


namespace PrireTia
{
    static class ColumnConverts
    {
        /// <summary>
        /// Tự động nhận dạng đối tượng là cột
        /// </summary>
        internal static ObjectIdCollection BRRecognizeColumns(this ItemSegment pp)
        {
            var ret = new ObjectIdCollection();
            var db = Curs.Database;
            var ms = BRConverts.CreateMlinestyle(db, "AJSBRTBEAM");
            var dev = Regs.Get<bool>("MIVELIA\\BR\\Developer", "BRRecognizeColumns", false);

            // The filter uses AutoCAD DXF group codes: -4 opens or closes a logical group, 0 is
            // the entity type and 8 is the layer.
            var sels = new List<object> { -4, "<OR" };

            var nlcol = MyCommands.prc.CLayer.Layer ?? new lhColor(lhColor.InitColor.Auto, "Auto");
            // When the key matches "auto", the layer clause is left out, so entities on any layer
            // are accepted.
            if (nlcol != null && !nlcol.Key.Any("auto"))
                sels.Add(-4, "<AND", 0, "*LINE,ARC,CIRCLE", 8, nlcol.Key, -4, "AND>");
            else
                sels.Add(-4, "<AND", 0, "*LINE,ARC,CIRCLE", -4, "AND>");

            var ntcol = MyCommands.prc.CLayerText.Layer ?? new lhColor(lhColor.InitColor.Auto, "Auto");
            if (ntcol != null && !ntcol.Key.Any("auto"))
                sels.Add(-4, "<AND", 0, "*TEXT", 8, ntcol.Key, -4, "AND>");
            else
                sels.Add(-4, "<AND", 0, "*TEXT", -4, "AND>");
    
            sels.Add(-4, "OR>");

            var ed = Curs.Editor;
            var objs = ed.Select(sels.ToArray());
            // With fewer than two selected objects, nothing is opened and an empty collection is
            // returned.
            if (objs.Count < 2) return ret;
            // Holds outlines saved without a text name; only the pass with finished set to true
            // adds to it.
            var mls = new List<ObjectId>(); //Các đối tượng không xác định
            using (var tr = Curs.StartTransaction(db))
            {
                var ms_tr = tr.GetBlockTableRecord(OpenMode.ForWrite); // Get the model space

                var alls = objs.ToDBS<Entity>(tr, OpenMode.ForWrite);

                // Texts are the selected DBText objects plus the pieces of exploded MText. Strings
                // of one character are dropped.
                var all_txts = alls.Where<DBText>(null).Union(alls.Where<MText>(null).Explode<MText>().Where<DBText>(null)).Where(x => x.Bounds.HasValue && x.Visible && x.TextString.Length > 1)
                    .ToList();

                var all_cycles = alls.Where<Circle>(x => x.Bounds.HasValue).ToList();
                var all_mlines = alls.Where<Mline>(x => x.Bounds.HasValue).ToList();
                // Longest first, so the loop below keeps a long curve and skips shorter ones lying
                // on it within 3. For example, a 200 segment on a 500 one is skipped.
                var all_curves = alls.Except(all_cycles).Except(all_mlines).Where<Curve>(x => x.Bounds.HasValue).OrderBy(x => -x.Length()).ToList();

                var arranged = new List<Curve>();
                foreach (var c in all_curves)
                {
                    if (arranged.Any(x => c.IsLieOn(x, 3))) continue;
                    arranged.Add(c);
                }
                var pm = new lhProgressMeter("Columns Recognizing", all_mlines.Count + 1, true);

                // Walls trace boundaries with tolerance 10. Other types explode and recombine the
                // curves, order them by area from largest down, then add the selected circles.
                var newcvs = (pp.ItemType == ItemType.Wall) ? arranged.TraceBoundary(10) :
                    arranged.Explode<Curve>().TryCombine<Curve>(false).OrderBy(x => -x.Area).Union(all_cycles).ToList(); //Lọc bớt đường

                foreach (var c in newcvs)
                {
                    // Circles already exist in the drawing, so they are not rewritten.
                    if (c is Circle) continue;
                    // Outlines that are open (start and end more than 1 apart), shorter than 100
                    // or smaller than 100 in area are not written.
                    if (c.Length() < 100 || c.StartPoint.Dist2d(c.EndPoint) > 1 || c.Area < 100) continue;
                    var crds = c.Coordinates().RemoveStraight(0.01);
                    Coords.Set(c, crds, null);
                    c.ToDatabase(tr, ms_tr, -1);
                    // Selected segments whose ends and middle all lie within 1 of the new outline
                    // are erased, because the outline replaces them.
                    foreach (var seg in arranged.Where(x => !x.IsErased && x.StartPoint.MinDist(c, false) < 1 && x.EndPoint.MinDist(c, false) < 1 && x.MiddleCenter().MinDist(c, false) < 1))
                        seg.Erase(true);
                }

                // Outlines that were never written, and so have a null ObjectId, are dropped here.
                newcvs = newcvs.Where(x => x.Length() > 100 && x.Area > 100 && x.ObjectId != ObjectId.Null)
                    .ToList();

                EDs.Princ("BRRecognizeColumns: newcvs=" + newcvs.Count);

                pm.StopPeriod("Combine Curves" + newcvs.Count.ToString("(0)"));

                // The search radius is measured in text heights. Pass 1 uses 2, pass 2 uses 5, and
                // pass 3 also uses 5 but with finished set to true.
                var max = 2.0;
                var found_pts = new List<Point3d>();
                var leftcvs = newcvs.FindNearTxt(pp, ref ret, max, ref all_txts, ref mls, ref found_pts, pm);
                pm.StopPeriod("FindNearTxt #1" + (newcvs.Count - leftcvs.Count).ToString("(Found 0)"));
                if (leftcvs.Count > 0)
                {
                    mls = new List<ObjectId>();
                    max = 5.0;
                    leftcvs = leftcvs.FindNearTxt(pp, ref ret, max, ref all_txts, ref mls, ref found_pts, pm);
                    pm.StopPeriod("FindNearTxt #2" + (newcvs.Count - leftcvs.Count).ToString("(Found 0)"));
                    if (leftcvs.Count > 0)
                    {
                        leftcvs = leftcvs.FindNearTxt(pp, ref ret, max, ref all_txts, ref mls, ref found_pts, pm, true);
                        pm.StopPeriod("FindNearTxt #3" + (newcvs.Count - leftcvs.Count).ToString("(Found 0)"));
                    }
                }
                pm.StopPeriod("Preparing Arranged: txts/cvs/mls=" + all_txts.Count.ToString() + "/" + arranged.Count.ToString() + "/" + all_mlines.Count.ToString());

                pm.EndJob("Ending");


                // Committing keeps the written outlines, the erased segments and the xdata.
                tr.Commit();
            }

            // If there are unknown outlines and the user answers Yes, SetImpiled is applied to
            // them. Otherwise it is applied to all recognized ids.
            if (mls.Count > 0 && EDs.Message("Có " + mls.Count.ToString() + " đối tượng không xác định Tên (Text). Bạn có muốn kiểm tra lại hay không?", "BR Tool 2023 | AutoLISP thật là đơn giản", System.Windows.Forms.MessageBoxButtons.YesNoCancel,
                System.Windows.Forms.MessageBoxIcon.Warning) == System.Windows.Forms.DialogResult.Yes)
            {
                mls.SetImpiled(false);
                ed.Regen();
            }
            else
            {
                ret.SetImpiled(false);
                ed.Regen();
            }
            return ret;
        }

        /// <summary>
        /// Returns the outlines left without a text. The method removes the texts it uses from txts
        /// and adds entries to ret, found_pts and UnknownObjs.
        /// </summary>
        public static List<Curve> FindNearTxt(this List<Curve> newcvs, ItemSegment pp, ref ObjectIdCollection ret, double max,
            ref List<DBText> txts, ref List<ObjectId> UnknownObjs, ref List<Point3d> found_pts, lhProgressMeter pm = null, bool finished = false)
        {
            EDs.Princ("FindNearTxt.Start: newcvs/txts/mtxts=" + newcvs.Count.ToString() + "/" + txts.Count.ToString());

            var leftcvs = new List<Curve>();
            // Larger outlines go first, so they claim nearby texts before smaller ones do.
            foreach (var cv in newcvs.OrderBy(x => -x.Area))
            {
                pm?.Step(1);
                var nx = new ItemSegment();
                lorlaVik.AutoCad.Utils.CopyPropertiesTo(pp, nx, false);

                Point3d mid;
                {
                    var posCrnt = cv.Centroid();
                    // An outline is skipped when its centroid is within 100 of a point already
                    // found, which keeps one column from being recorded twice.
                    if (found_pts.Any(posCrnt, 100)) continue;
                    mid = posCrnt;
                    var cycle = cv as Circle;
                    if (cycle != null)
                    {
                        nx.B = cycle.Radius * 2;
                        nx.H = cycle.Radius * 2;
                        mid = cycle.Center;
                    }
                    else
                    {
                        // Duplicate vertices within 1 and straight-through vertices are removed.
                        // Fewer than three corners cannot form a column.
                        var crcs = cv.Coordinates().RemoveDuplicate(1).RemoveStraight().ToList();
                        if (crcs.Count < 3)
                        {
                            continue;
                        }

                        // Corners are picked as the ones nearest to points far to the lower left,
                        // lower right and upper right. Each pick excludes points within 10 of
                        // earlier picks. For example, a 300x500 rectangle centered on the origin
                        // gives (-150,-250), (150,-250) and (150,250), so B=300, H=500 and
                        // Angle=0.
                        var pp0 = posCrnt.Move(-100000, -100000, 0).Near(crcs);
                        var pp1 = posCrnt.Move(100000, -100000, 0).Near(crcs.Where(x => x.Dist2d(pp0) > 10));
                        var pp2 = posCrnt.Move(100000, 100000, 0).Near(crcs.Where(x => x.Dist2d(pp0) > 10 && x.Dist2d(pp1) > 10));
                        nx.B = pp0.Dist2d(pp1);
                        nx.H = pp1.Dist2d(pp2);
                        nx.Angle = pp0.GetAngleTo(pp1);
                    }
                    if (nx.B < 10 || nx.H < 10) continue;
                    if (newcvs.Count < 10) EDs.Princ("FindNearTxt: Width=" + nx.B.ToString() + " Length=" + nx.H.ToString());
                    var txt = "";
                    // A text counts as near when its base point is within max times its height of
                    // the outline's middle. For example, with height 250 and max 2, the limit is
                    // 500. The closest such text wins.
                    var textOnBegin = txts
                        .Where(x => x.BasePoint().Dist2d(cv.MiddleCenter()) < max * x.Height)
                        .OrderBy(x => x.BasePoint().Dist2d(cv.MiddleCenter())).FirstOrDefault();
                    var tid = ObjectId.Null;
                    if (textOnBegin != null)
                    {
                        txt = textOnBegin.TextString;
                        tid = textOnBegin.ObjectId;
                        // Removing the text means each text can name at most one outline.
                        txts.Remove(textOnBegin);
                    }
                    if (txt == "")
                    {
                        leftcvs.Add(cv);
                        // Outside the final pass, an outline with no text is only returned for a
                        // later pass.
                        if (!finished) continue;
                    }
                    nx.Name = txt;
                    nx.Layer = cv.Layer;

                    nx.B = nx.B.Round(3);
                    nx.H = nx.H.Round(3);
                    nx.Dimension = nx.B.ToString() + "x" + nx.H.ToString();
                    nx.Save(cv);
                    // The xdata links the outline to the text id, which stays null when no text
                    // was found.
                    cv.AddXdata(pp.ItemType.XName(), tid, nx.ToString()); //Save this..
                    ret.Add(cv.ObjectId);
                    found_pts.Add(mid);
                    if (tid == ObjectId.Null)
                    {
                        // Outlines without a name get color 30 so they stand out.
                        cv.ColorIndex = 30;
                        UnknownObjs.Add(cv.ObjectId);
                    }
                }
            }
            EDs.Princ("FindNearTxt.End: leftcvs/txts/mtxts=" + leftcvs.Count.ToString() + "/" + txts.Count.ToString());
            return leftcvs;
        }

    }
}
