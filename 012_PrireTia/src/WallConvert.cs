/*
 * Recognises walls from the selected lines and texts. Pairs of similar, near-parallel curves
 * become Mlines in the AJSBRTWALL style. Each new or existing Mline is then named from nearby
 * text, tagged with xdata and saved as an ItemSegment copied from pp. Text matching runs in up to
 * three passes: the first uses radius 1.5, and later ones use 5 on whatever stayed unnamed. All
 * changes are committed in one transaction before the user chooses whether to select the unnamed
 * walls or every recognised one.
 */
using System.Windows.Forms;

namespace PrireTia;

public static class WallConvert
{
    public static ObjectIdCollection BRRecognizeWalls(this ItemSegment pp)
    {
        ObjectIdCollection ret = [];
        var acDoc = Curs.Database;
        var mlsId = BRConverts.CreateMlinestyle(acDoc, "AJSBRTWALL");

        // The filter accepts any entity whose type matches *LINE or *TEXT.
        List<object> objs =
        [
            -4, "<OR",
            -4, "<AND",
            0, "*LINE",
            -4, "AND>",
            -4, "<AND",
            0, "*TEXT",
            -4, "AND>",
            -4, "OR>"
        ];
        var ed = Curs.Editor;
        var ids = Selects.Select(ed, objs.ToArray());
        if (ids.Count < 1) return ret;

        var UnknownObjs = new List<ObjectId>();
        // Both registry limits default to 1000 and are never allowed below 500.
        double MaxBeamB = Maths.Max(500, Regs.Get("MIVELIA\\BR", "MaxBeamB", 1000d));
        double MinBeamLength = Maths.Max(500, Regs.Get("MIVELIA\\BR", "MinBeamLength", 1000d));
        using var tr = Curs.StartTransaction(acDoc);
        var moveSpace = tr.GetBlockTableRecord(OpenMode.ForWrite);
        var objs2 = ids.ToDBS<Entity>(tr, OpenMode.ForWrite);
        // Texts come from DBText plus the DBText pieces of exploded MText, keeping only visible
        // ones with bounds and at least two characters.
        var txts = objs2
            .Where<DBText>()
            .Union(objs2.Where<MText>()
                   .Explode().Where<DBText>())
            .Where(x => x.Bounds.HasValue && x.Visible && x.TextString.Length > 1).ToList();
        var curs = objs2.Where<Curve>(x => x.Bounds.HasValue);
        var brs = objs2.Where<Mline>(x => x.Bounds.HasValue);
        var pm = new lhProgressMeter("Beams Recognizing", brs.Count + 1, true);
        var all = curs.Explode();
        var skips = new List<Curve>(); //All Line die, fittler
        foreach (var ci in all)
        {
            if (skips.Contains(ci) || ci.IsErased || ci.Length() < MinBeamLength) continue;
            // A partner must have length within 25% of ci's (ci 4000 accepts 3000 to 5000), equal
            // midpoint-to-curve distances both ways within 0.1, and a gap passing Inside(10,
            // MaxBeamB). The closest length wins.
            var db = all.Where(x => !skips.Contains(x)
                                && (x != ci)
                                && !x.IsErased
                                && x.Length().Eq(ci.Length(), 0.25 * ci.Length())
                                && x.MidPoint(0.5).MinDist(ci, true).Eq(ci.MidPoint(0.5).MinDist(x, true), 0.1)
                                && x.MinDist(ci.MidPoint(0.5), true).Inside(10, MaxBeamB))
                                .OrderBy(x => (x.Length() - ci.Length()).Abs()).FirstOrDefault();
            if (db == null) continue;
            // The gap from ci's start to the nearer end of db becomes the Mline scale, so the wall
            // thickness follows the drawn edges.
            var dist = Math.Min(db.StartPoint.Dist2d(ci.StartPoint), db.EndPoint.Dist2d(ci.StartPoint));
            if (!dist.Inside(10, MaxBeamB)) continue;
            BRConverts.FindConnected(skips, curs, ci, db);
            BRConverts.FindConnected(skips, curs, db, ci);
            var mls = new Mline() { Style = mlsId };
            mls.Normal = Vector3d.ZAxis;
            mls.Layer = ci.Layer;
            mls.ColorIndex = ci.ColorIndex;
            // Each vertex lies halfway from one of ci's endpoints toward the db endpoint that Near
            // picks, putting the Mline between the two edges.
            mls.AppendSegment(ci.StartPoint.MidPointTo(ci.StartPoint.Near(db.StartPoint, db.EndPoint), 0.5));
            mls.AppendSegment(ci.EndPoint.MidPointTo(ci.EndPoint.Near(db.StartPoint, db.EndPoint), 0.5));
            mls.Scale = dist;
            mls.ToDatabase(tr, moveSpace);
            brs.Add(mls);
            // Both edges are marked, so no later line pairs with either of them again.
            skips.Add(ci);
            skips.Add(db);
        }
        // Source curves are recoloured to index 251 once pairing is done.
        foreach (var cu in curs)
            cu.ColorIndex = 251;
        pm.StopPeriod("Combine Curves", 5);
        var max = 1.5d;
        var dics = new Dictionary<ObjectId, double>();
        // FindNearTxt returns the Mlines it could not name, so each later pass only retries those.
        brs = brs.FindNearTxt(tr, ref dics, pp, ref ret, max, ref txts, ref UnknownObjs, pm);
        if (brs.Any())
        {
            UnknownObjs = [];
            max = 5d; //5xchieu rong lon hon 5
            brs = brs.FindNearTxt(tr, ref dics, pp, ref ret, max, ref txts, ref UnknownObjs, pm);
            if (brs.Any())
                brs = brs.FindNearTxt(tr, ref dics, pp, ref ret, max, ref txts, ref UnknownObjs, pm, true);
        }
        pm.StopPeriod($"Preparing Arranged: txts/cvs/mls={txts.Count}/{curs.Count}/{brs.Count}", 5);
        pm.EndJob("Ending");
        tr.Commit();
        // Answering No or Cancel, or having no unnamed walls, selects every recognised wall
        // instead.
        if (UnknownObjs.Count > 0 && EDs.Message("Có " + UnknownObjs.Count + " đối tượng không Xác định Tên (Text). Bạn có muốn kiểm tra lại hay không?", "BR Tool 2023 | " + "AutoLISP thật là đơn giản", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning) == DialogResult.Yes)
        {
            UnknownObjs.SetImpiled(false);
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
    /// Width is the style width, cached per style in MLS, times the Mline scale. Mlines with fewer
    /// than two vertices or width under 5 are skipped and neither saved nor returned. A matched
    /// text is removed from txts so no other wall can reuse it. The returned list holds the Mlines
    /// that found no text.
    /// </summary>
    static List<Mline> FindNearTxt(this List<Mline> mls, Transaction tr, ref Dictionary<ObjectId, double> MLS, ItemSegment pp, ref ObjectIdCollection ret, double max, ref List<DBText> txts, ref List<ObjectId> UnknownObjs, lhProgressMeter? pm = null, bool finished = false)
    {
        var ads = pp.Dimension.SplitToDouble();
        List<Mline> remove = [];
        foreach (var brs in mls)
        {
            pm.Step(1);
            if (!MLS.ContainsKey(brs.Style))
            {
                var mlsx = tr.GetObject(brs.Style, OpenMode.ForRead) as MlineStyle;
                MLS.Add(brs.Style, mlsx.GetWidth());
            }
            var width = (MLS[brs.Style] * brs.Scale).Abs();
            var brsndc = brs.Coordinates();
            if (brsndc.Count < 2) continue;
            var brsn1 = brsndc.First();
            var brsn2 = brsndc.Last(1);
            var angle = brsn1.GetAngleTo(brsn2);
            if (width < 5) continue;
            // Widths are printed only for small batches of fewer than 10 Mlines.
            if (mls.Count < 10) EDs.Princ("Width=" + width);
            var text = "";
            var obj = BRConverts.NearName(txts, brsn1, brsn2, angle, max);
            ObjectId txtId = ObjectId.Null;
            if (obj != null)
            {
                text = obj.TextString;
                txtId = obj.ObjectId;
                txts.Remove(obj);
            }
            if (text == "")
            {
                remove.Add(brs);
                // In the finished pass an unnamed Mline falls through, so it is saved with an
                // empty name and also stays in the returned list.
                if (!finished) continue;
            }
            brs.AddXdata(ItemType.Wall.XName(), txtId);
            var pe = new ItemSegment();
            pp.CopyPropertiesTo(pe);
            pe.ItemType = ItemType.Wall;
            pe.Name = text;
            pe.Layer = brs.Layer;
            // Two or more numbers in pp.Dimension are rejoined with "x"; otherwise the measured
            // width is prefixed. For example, Dimension "3000" with width 200 gives the width's
            // ToString(3) text followed by "x3000".
            pe.Dimension = ads.Count > 1 ? string.Join("x", ads.Select(x => x.ToString(3))) : width.ToString(3) + "x" + pp.Dimension;
            pe.Save(brs);
            ret.Add(brs.ObjectId);
            if (txtId == ObjectId.Null)
            {
                // Colour 30 marks walls saved without a matching text, and they are collected in
                // UnknownObjs.
                brs.ColorIndex = 30;
                UnknownObjs.Add(brs.ObjectId);
            }
        }
        return remove;
    }
}
