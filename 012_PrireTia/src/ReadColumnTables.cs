/*
 * Reads a column schedule drawn as a grid, with column-name texts across the top, floor-level
 * texts down the left and dimensions inside each cell. Each cell that holds both a horizontal and
 * a vertical rotated dimension becomes an ItemSegment. Name texts come from the circles that
 * enclose them or, if the selection has no circles, from a second text selection. Cell bounds come
 * from the nearest border lines around each label, or from the spacing between labels when no line
 * is found. All entity reads share one transaction, which is committed at the end.
 */
using System.Collections.Generic;
using System.Linq;
using PrireTia;
using lorlaVik;
using lorlaVik.AutoCad;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad.Debug;
using Autodesk.AutoCAD.EditorInput;

namespace PrireTia
{
    static class ReadColumnTables
    {
        /// <summary>
        /// Returns one ItemSegment per dimensioned cell. The list is empty when no name text is
        /// selected or when name or floor labels are missing. DVT is copied onto each item's
        /// ItemType.
        /// </summary>
        public static List<ItemSegment> ReadCoumns(this List<ObjectId> ids, ItemType DVT = ItemType.Column)
        {
            var items = new List<ItemSegment>();

            var tns = new List<ObjectId>();

            // The class names are logged only for small selections, which keeps the editor output
            // short.
            if (ids.Count < 100) EDs.Princ("Objects: " + string.Join(", ", ids.Select(x => x.ObjectClass.Name)));

            // The presence of circles decides how the name texts are gathered below.
            var cds = ids.Where(x => x.ObjectClass.Name.Any("circle")).ToList();

            if (cds.Count == 0)
            {
                EDs.Princ("idscc=" + cds.Count + "/ids=" + ids.Count);
                var ed = EDs.Editor;
                EDs.WriteLine("Lựa chọn Text tên cọc...");

                tns = ed.Select(0, "*TEXT");
                // This return comes before the transaction starts, so there is nothing to commit.
                if (tns.Count == 0) return items;
            }
            using var tr = Curs.Start();

            // Selected name texts are left out so they do not also appear among the exploded texts
            // in et.
            var es = ids.Except(tns).ToDBS<Entity>(tr);

            var et = es.Explode<Entity, DBText>();

            // Only curves longer than 500 count as borders. esXs holds horizontal ones (end Ys
            // within 0.1) and esYs holds vertical ones (end Xs within 0.1).
            var esXs = es.Where<Curve>(x => x is not Circle && x.Length() > 500 && x.StartPoint.Y.Eq(x.EndPoint.Y, 0.1)).ToList();
            var esYs = es.Where<Curve>(x => x is not Circle && x.Length() > 500 && x.StartPoint.X.Eq(x.EndPoint.X, 0.1)).ToList();

            var esAll = new DBObjectCollection();
            esAll.Explode();

            var txts = new List<DBText>();

            if (tns.Count > 0)
                txts = tns.ToDBS<Entity>(tr).Explode<Entity, DBText>();
            else
            {
                var ccs = cds.ToDBS<Circle>(tr);
                // A text is a column name when its middle centre lies closer to a circle's centre
                // than that circle's radius.
                txts = et.Where(x => ccs.Any(cc => cc.Center.Dist2d(x.MiddleCenter()) < cc.Radius)).ToList();
            }
            EDs.Princ($"ReadColumns: txts.Count={txts.Count} " + string.Join(", ", txts.Select(x => x.TextString)));

            var txt0 = txts.OrderBy(x => x.Position.X).FirstOrDefault();

            // Floor labels contain either level marker and sit more than 1000 left of and 1000
            // below the leftmost name. With a name at (5000, 0), a label at (3000, -2000)
            // qualifies and one at (4500, -2000) does not.
            var txtCounts = et.Where(x => txt0 != null && x.TextString.Any("階", "FL") && x.Position.X < txt0.Position.X - 1000 && x.Position.Y < txt0.Position.Y - 1000).ToList();

            if (txts.Any() && txtCounts.Any())
            {
                txts.Select(x => x.MiddleCenter()).ToList().Markup(0.01);
                txtCounts.Select(x => x.MiddleCenter()).ToList().Markup(0.01);

                var txtsXs = new Dictionary<DBText, Curve>();
                var txtsXe = new Dictionary<DBText, Curve>();

                var txtsYs = new Dictionary<DBText, Curve>();
                var txtsYe = new Dictionary<DBText, Curve>();

                foreach (var txt in txts)
                {
                    // This finds the nearest vertical border to the left whose Y span covers the
                    // name, and the next query finds the one to its right.
                    var esX = esYs.Where(x => txt.Position.Y.Inside(x.MinPoint().Y, x.MaxPoint().Y) && x.StartPoint.X < txt.Position.X).OrderBy(x => (x.StartPoint.X - txt.Position.X).Abs()).FirstOrDefault();
                    if (esX != null) txtsXs.Add(txt, esX);

                    var esX1 = esYs.Where(x => txt.Position.Y.Inside(x.MinPoint().Y, x.MaxPoint().Y) && x.StartPoint.X > txt.Position.X).OrderBy(x => (x.StartPoint.X - txt.Position.X).Abs()).FirstOrDefault();
                    if (esX1 != null) txtsXe.Add(txt, esX1);
                }
                foreach (var txt in txtCounts)
                {
                    // Floor labels get the nearest horizontal border above and below whose X span
                    // covers them.
                    var esY = esXs.Where(x => txt.Position.X.Inside(x.MinPoint().X, x.MaxPoint().X) && x.StartPoint.Y > txt.Position.Y).OrderBy(x => (x.StartPoint.Y - txt.Position.Y).Abs()).FirstOrDefault();
                    if (esY != null) txtsYs.Add(txt, esY);

                    var esY1 = esXs.Where(x => txt.Position.X.Inside(x.MinPoint().X, x.MaxPoint().X) && x.StartPoint.Y < txt.Position.Y).OrderBy(x => (x.StartPoint.Y - txt.Position.Y).Abs()).FirstOrDefault();
                    if (esY1 != null) txtsYe.Add(txt, esY1);
                }
                // These fallback half-spacings apply when an axis has a single label. The vertical
                // one is negative because floors run downward.
                var us0s = new List<double> { 2500 };
                var vs0s = new List<double> { -5000 };

                if (txts.Count > 1)
                {
                    txts = txts.OrderBy(x => x.MiddleCenter().X).ToList();

                    us0s = new List<double>();
                    // Each entry is half the gap to the next label, and the last repeats the
                    // previous entry. For example, centres at X 0, 3000 and 7000 give 1500, 2000,
                    // 2000. Later IndexOf lookups rely on this sorted order.
                    for (int i = 0; i < txts.Count; i++)
                        us0s.Add(i == txts.Count - 1 ? us0s.Last() : 0.5 * (txts[i + 1].MiddleCenter().X - txts[i].MiddleCenter().X));
                }
                if (txtCounts.Count > 1)
                {
                    txtCounts = txtCounts.OrderBy(x => -x.Position.Y).ToList();

                    vs0s = new List<double>();
                    // Labels are sorted top to bottom, so the gaps are negative: Y 0 and -4000
                    // give -2000, -2000.
                    for (int i = 0; i < txtCounts.Count; i++)
                        vs0s.Add(i == txtCounts.Count - 1 ? vs0s.Last() : 0.5 * (txtCounts[i + 1].MiddleCenter().Y - txtCounts[i].MiddleCenter().Y));
                }

                var dms = es.Where<Dimension>();

                var esDvt = new List<Curve>();

                var foundDims = new List<Dimension>();

                foreach (var txtX in txts)
                {
                    foreach (var txtC in txtCounts)
                    {
                        var ptX = txtX.MiddleCenter();
                        var ptC = txtC.MiddleCenter();

                        // The cell centre is where the column's X meets the floor's Y.
                        var ptDvt = new Point3d(ptX.X, ptC.Y, 0);

                        var exDvt = new Extents3d();
                        // Each side uses a found border line, or else 0.8 of the half-spacing. A
                        // half-spacing of 1500 gives 1200 on either side.
                        exDvt.AddPoint(txtsXs.ContainsKey(txtX) ? ptDvt.MatchX(txtsXs[txtX].StartPoint.X) : ptDvt.Move(-us0s[txts.IndexOf(txtX)] * 0.8, 0, 0));
                        exDvt.AddPoint(txtsXe.ContainsKey(txtX) ? ptDvt.MatchX(txtsXe[txtX].StartPoint.X) : ptDvt.Move(us0s[txts.IndexOf(txtX)] * 0.8, 0, 0));
                        // A vertical spacing of -2000 moves this point up 1600 and the next one
                        // down 1600.
                        exDvt.AddPoint(txtsYs.ContainsKey(txtC) ? ptDvt.MatchY(txtsYs[txtC].StartPoint.Y) : ptDvt.Move(0, -vs0s[txtCounts.IndexOf(txtC)] * 0.8, 0));
                        exDvt.AddPoint(txtsYe.ContainsKey(txtC) ? ptDvt.MatchY(txtsYe[txtC].StartPoint.Y) : ptDvt.Move(0, vs0s[txtCounts.IndexOf(txtC)] * 0.8, 0));

                        var plDvt = exDvt.ToPolyline(true);

                        plDvt.ColorIndex = 30;

                        // A dimension belongs to the cell when its middle, max or min point lies
                        // inside the cell's extents.
                        var dms1 = dms.Where(x => x.MiddleCenter().Inside(exDvt) || x.MaxPoint().Inside(exDvt) || x.MinPoint().Inside(exDvt));

                        // The largest vertical rotated dimension (near 90 or 270 degrees, within
                        // 0.1 rad) gives H, and the largest horizontal one gives B.
                        var rd1 = dms1.Where<RotatedDimension>(x => x.Rotation.Eq(System.Math.PI / 2, 0.1) || x.Rotation.Eq(3 * System.Math.PI / 2, 0.1)).OrderBy(x => x.Measurement).LastOrDefault();
                        var rd0 = dms1.Where<RotatedDimension>(x => x.Rotation.Eq(0, 0.1) || x.Rotation.Eq(System.Math.PI, 0.1) || x.Rotation.Eq(System.Math.PI * 2, 0.1)).OrderBy(x => x.Measurement).LastOrDefault();

                        // An item is made only when both directions are dimensioned. Otherwise the
                        // cell outline is kept for markup.
                        if (rd1 != null && rd0 != null)
                        {
                            foundDims.Add(new Dimension[] { rd1, rd0 });
                            rd1.Highlight();
                            rd0.Highlight();

                            EDs.WriteLine($"Found: " + txtC.TextString.Rep("階", "FL") + txtX.TextString + " " + rd0.Measurement.ToString("0") + "x" + rd1.Measurement.ToString("0"));
                            // B and H are rounded to two places, but Dimension prints them with no
                            // decimals, so 600.4 and 800 give "600x800".
                            items.Add(new ItemSegment
                            {
                                Name = txtX.TextString,
                                BaseLevel = txtC.TextString.Rep("階", "FL"),
                                B = rd0.Measurement.Round(2),
                                H = rd1.Measurement.Round(2),
                                Dimension = rd0.Measurement.Round(2).ToString("0") + "x" + rd1.Measurement.Round(2).ToString("0"),
                                ItemType = DVT,
                            });
                        }
                        else
                        {
                            esDvt.Add(plDvt);
                            EDs.Princ($"Not found at: " + plDvt.Coordinates().ToXY());
                        }
                    }
                }
                // Outlines of cells that lack a dimension are marked in the drawing for checking.
                esDvt.Markup();
            }
            tr.Commit();
            return items;
        }

    }
}
