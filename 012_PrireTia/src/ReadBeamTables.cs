using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using PrireTia;
using lorlaVik.AutoCad.Debug;
using System;
using System.Collections.Generic;
using System.Linq;
using lorlaVik;
using lorlaVik.AutoCad;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;

namespace PrireTia
{
    internal static class ReadBeamTables
    {
        /// <summary>
        /// DVT becomes the ItemType of every returned item, and the list stays empty when nothing
        /// matches.
        /// </summary>
        public static List<ItemSegment> ReadBeams(this List<ObjectId> ids, ItemType DVT = ItemType.Beam)
        {
            List<ItemSegment> items = new List<ItemSegment>();
            var txtids = new List<ObjectId>();
            // Circles in the selection mark the name labels; with none, the user is asked to pick
            // texts, filtered by DXF code 0 to types matching "*TEXT", and those become the names.
            var circleIds = ids.Where(x => x.ObjectClass.Name.Any("circle")).ToList();
            if (circleIds.Count == 0)
            {
                txtids = lorlaVik.AutoCad.Selects.Select(lorlaVik.AutoCad.EDs.Editor, new object[] { 0, "*TEXT" });
            }

            using (Transaction tr = lorlaVik.AutoCad.Curs.Start())
            {
                // Separately picked name texts are left out of the table entities so they are not
                // read twice.
                var dbs = ids.Except(txtids).ToDBS<Entity>(tr);

                // Ordered left to right, and top first where X is equal; the fallback branch
                // relies on this to take its first text as the leftmost column.
                var texts0 = dbs.Explode<Entity, DBText>().OrderBy(x => x.MiddleCenter().X).ThenBy(x => -x.MiddleCenter().Y).ToList();

                // Only curves longer than 500 count as grid lines; start and end Y within 0.1
                // makes a horizontal line, and the next query tests X the same way for vertical
                // ones.
                var Lines = dbs.Where<Curve>(x => (x is Circle) is false && x.Length() > 500 && x.StartPoint.Y.Eq(x.EndPoint.Y, 0.1)).ToList();
                var Columns = dbs.Where<Curve>(x => (x is Circle) is false && x.Length() > 500 && x.StartPoint.X.Eq(x.EndPoint.X, 0.1)).ToList();
                //每個TEXT
                var texts1 = new DBObjectCollection();
                texts1.Explode();
                var txtNames = new List<DBText>();
                if(txtids.Count>0) txtNames = txtids.ToDBS<Entity>(tr).Explode<Entity, DBText>();
                else
                {
                    var cs = circleIds.ToDBS<Circle>(tr);
                    // A text is a name when its middle point lies closer to a circle's centre, in
                    // the XY plane, than that circle's radius.
                    txtNames = texts0.Where(x => cs.Any(cc => Point3dExtensions.Dist2d(cc.Center, x.MiddleCenter()) < cc.Radius)).ToList();
                }
                lorlaVik.AutoCad.EDs.Princ("ReadColumns: txts.Count=" + txtNames.Count + " " + string.Join(", ", txtNames.Select(x => x.TextString)), "");

                var txt0 = txtNames.OrderBy(x => x.Position.X).FirstOrDefault();
                       
                // Level labels must contain "階" or "FL" and sit more than 1000 left of and below
                // the leftmost name: with that name at (5000, 20000), a label at (3000, 18000)
                // qualifies but one at (4500, 18000) does not.
                var txts = texts0.Where(x => txt0 != null && x.TextString.Any("階", "FL") && x.Position.X < txt0.Position.X - 1000 && x.Position.Y < txt0.Position.Y - 1000).ToList();

                //找到一層
                if (txtNames.Any() && txts.Any())
                {
                    lorlaVik.AutoCad.Debug.MarkupExtensions.Markup(txtNames.Select(x => x.MiddleCenter()).ToList(), 0.01, -1, -1, 1);
                    lorlaVik.AutoCad.Debug.MarkupExtensions.Markup(txts.Select(x => x.MiddleCenter()).ToList(), 0.01, -1, -1, 1);

                    // Each name gets the nearest vertical line to its left and right whose Y span
                    // covers it; each level gets the nearest horizontal line above it (bLines) and
                    // below it (tLines). Missing entries fall back to label spacing.
                    var lLines = new Dictionary<DBText, Curve>();
                    var rLines = new Dictionary<DBText, Curve>();
                    var bLines = new Dictionary<DBText, Curve>();
                    var tLines = new Dictionary<DBText, Curve>();
                    foreach (var t in txtNames)
                    {
                        var inside = Columns.Where(x => Maths.Inside(t.Position.Y, x.MinPoint().Y, x.MaxPoint().Y) && x.StartPoint.X < t.Position.X).OrderBy(x => (x.StartPoint.X - t.Position.X).Abs()).FirstOrDefault();
                        if (inside != null) lLines.Add(t, inside);
                        var outside = Columns.Where(x => Maths.Inside(t.Position.Y, x.MinPoint().Y, x.MaxPoint().Y) && x.StartPoint.X > t.Position.X).OrderBy(x => (x.StartPoint.X - t.Position.X).Abs()).FirstOrDefault();
                        if (outside != null) rLines.Add(t, outside);
                    }
                    foreach (var t in txts)
                    {
                        var inside = Lines.Where(x => Maths.Inside(t.Position.X, x.MinPoint().X, x.MaxPoint().X) && x.StartPoint.Y > t.Position.Y).OrderBy(x => (x.StartPoint.Y - t.Position.Y).Abs()).FirstOrDefault();
                        if (inside != null) bLines.Add(t, inside);
                        var outside = Lines.Where(x => Maths.Inside(t.Position.X, x.MinPoint().X, x.MaxPoint().X) && x.StartPoint.Y < t.Position.Y).OrderBy(x => (x.StartPoint.Y - t.Position.Y).Abs()).FirstOrDefault();
                        if (outside != null) tLines.Add(t, outside);

                    }
                    // These defaults apply with a single name or level: cells extend ±2000 across
                    // (0.8 × 2500) or ±4000 up and down (0.8 × 5000, sign flipped below).
                    var sAvgs = new List<double>() { 2500 };
                    var vals = new List<double>() { -5000};
                    if (txtNames.Count >1)
                    {
                        txtNames = txtNames.OrderBy(x => x.MiddleCenter().X).ToList();
                        sAvgs = new List<double>();
                        // Each entry is half the gap to the next name, and the last repeats the
                        // one before it: names at X = 0, 6000 and 14000 give 3000, 4000, 4000.
                        // Sorting keeps this list aligned with the IndexOf lookups below.
                        for (var i = 0; i < txtNames.Count; i++)
                            sAvgs.Add(i == txtNames.Count - 1 ? sAvgs.Last() : 0.5 * (txtNames[i + 1].MiddleCenter().X - txtNames[i].MiddleCenter().X));

                    }
                    if (txts.Count > 1)
                    {
                        txts = txts.OrderBy(x => -x.Position.Y).ToList();
                        vals = new List<double>();
                        // Levels run top to bottom, so every half-gap is negative: Y = 10000 and
                        // 6000 give −2000, −2000, which is why the vertical offsets below are
                        // negated.
                        for (var i = 0; i < txts.Count; i++)
                            vals.Add(i == txts.Count - 1 ? vals.Last() : 0.5 * (txts[i + 1].MiddleCenter().Y - txts[i].MiddleCenter().Y));

                    }
                    var dims = dbs.Where<Dimension>(null).ToList();

                    var txtAs1 = new List<Curve>();
                    var dimlist = new List<Dimension>();
                    foreach (var t in txtNames)
                    {
                        foreach(var f in txts)
                        {
                            // A label that is exactly "階" or "FL" carries no level value and
                            // yields no row.
                            if (f.TextString == "階" || f.TextString == "FL") continue;
                            var pt = new Point3d(t.MiddleCenter().X, f.MiddleCenter().Y, 0);
                            var e = new Extents3d();
                            // The cell is the bounding box of four points around pt, where the
                            // name's column meets the level's row; AddPoint only grows the box, so
                            // call order is irrelevant. Each side snaps to a grid line if one was
                            // found, otherwise it lies 0.8 of the half-gap from pt, e.g. 0.8 ×
                            // 3000 = 2400.
                            e.AddPoint(lLines.ContainsKey(t) ? pt.MatchX(lLines[t].StartPoint.X) : pt.Move(-sAvgs[txtNames.IndexOf(t)] * 0.8));
                            e.AddPoint(rLines.ContainsKey(t) ? pt.MatchX(rLines[t].StartPoint.X) : pt.Move(sAvgs[txtNames.IndexOf(t)] * 0.8));
                            e.AddPoint(bLines.ContainsKey(f) ? pt.MatchY(bLines[f].StartPoint.Y) : pt.Move(0, -vals[txts.IndexOf(f)] * 0.8));
                            e.AddPoint(tLines.ContainsKey(f) ? pt.MatchY(tLines[f].StartPoint.Y) : pt.Move(0, vals[txts.IndexOf(f)] * 0.8));
                            var pl = e.ToPolyline(true);
                            pl.ColorIndex = 30;
                            
                            var inside = dims.Where(x => x.MiddleCenter().Inside(e));
                            // Of the dimensions centred in the cell, the longest near 90° or 270°
                            // gives H and the longest near 0°, 180° or 360° gives B, within 0.1
                            // radian.
                            var insideW = inside.Where<RotatedDimension>(x => x.Rotation.Eq(Math.PI / 2, 0.1) || x.Rotation.Eq(3 * Math.PI / 2, 0.1)).OrderBy(x => x.Measurement).LastOrDefault();
                            var insideH = inside.Where<RotatedDimension>(x => x.Rotation.Eq(0, 0.1) || x.Rotation.Eq(Math.PI, 0.1) || x.Rotation.Eq(2*Math.PI, 0.1)).OrderBy(x => x.Measurement).LastOrDefault();

                            ItemSegment s = new ItemSegment()
                            {
                                Position = pt,
                                Name = t.TextString,
                                BaseLevel = f.TextString.Rep("階", "FL"),
                                ItemType= DVT
                            };
                            // Both directions are required; otherwise the cell outline is kept and
                            // drawn at the end to flag cells lacking dimensions.
                            if (insideW != null && insideH != null)
                            {
                                dimlist.Add(insideW, insideH);
                                insideW.Highlight();
                                insideH.Highlight();
                                s.B = insideH.Measurement.Round(2);
                                s.H = insideW.Measurement.Round(2);
                            }
                            else
                            {
                                txtAs1.Add(pl);
                            }
                            // Texts inside the cell can replace the dimension-based sizes.
                            var txtsA1 = texts0.Where(x => x.MiddleCenter().Inside(e)).ToList();
                            if (txtsA1.Any())
                            {
                                DBText t_中央 = txtsA1.FirstOrDefault(x => x.TextString == "中央");
                                if (t_中央 != null)
                                {
                                    // The size text must lie right of "中央", on its row within half
                                    // its height, be longer than three characters and yield more
                                    // than two numbers once "_", "-" and spaces are removed.
                                    var t_bxh = txtsA1.Where(x => x.MiddleCenter().X > t_中央.MiddleCenter().X && x.MiddleCenter().Y.Eq(t_中央.MiddleCenter().Y, 0.5 * t_中央.Height)).FirstOrDefault(x => x.TextString.Length > 3 && x.TextString.Remove("_", "-", " ").SplitToDouble().Count > 2);
                                    if (t_bxh != null)
                                    {
                                        lorlaVik.AutoCad.EDs.Princ("ReadColumns: mid_bxh=" + t_bxh.TextString + " at " + pl.MiddleCenter().ToString(), "");
                                        // Numbers are read as H then B, and tw and tf when four or
                                        // more exist: 600, 300, 12, 20 gives H = 600, B = 300, tw
                                        // = 12, tf = 20.
                                        List<double> sizes = t_bxh.TextString.Remove("_", "-", " ").SplitToDouble();
                                        s.B = sizes[1];
                                        s.H = sizes[0];
                                        if (sizes.Count > 3)
                                        {
                                            s.tw = sizes[2];
                                            s.tf = sizes[3];
                                        }
                                        s.Note = t_bxh.TextString.Remove("_", "-", " ").Replace("×", "x");
                                        lorlaVik.AutoCad.EDs.Princ("ReadColumns: Found t_中央 BxH= " + s.H + "/" + s.B + " " + s.Note + " at " + pl.MiddleCenter().ToString(), "");
                                    }
                                }
                                else
                                {
                                    var t_SameAs = txtsA1.Where(x => x.TextString == "同　上").FirstOrDefault();
                                    if (t_SameAs != null)
                                    {
                                        // The source is the nearest item already collected above,
                                        // in the same column within the wider of the two label
                                        // widths. Names form the outer loop and levels run top to
                                        // bottom, so higher rows of this name are already in
                                        // items.
                                        var s1 = items.Where(x => x.Position.Y > pt.Y).OrderBy(x => x.Position.Y).FirstOrDefault(x => x.Position.X.Eq(pt.X, new double[] { t.Width(), f.Width() }.Max()));
                                        if (s1 != null)
                                        {
                                            s1.CopyDimensionTo(s);
                                            // The source's level is appended only when its note
                                            // lacks "同上", so copying from a copied cell does not
                                            // stack tags.
                                            s.Note = s1.Note.Any("同上") ? s1.Note : s1.Note + "(同上:" + s1.BaseLevel + ")";
                                        }
                                    }
                                }
                            }
                        
                            // Cells without a usable size are dropped; B = 300 and H = 600 give
                            // Dimension "300x600".
                            if (s.B > 1 && s.H > 1)
                            {
                                s.Dimension = s.B.ToString("0") + "x" + s.H.ToString("0");
                                items.Add(s);
                            }
                        }
                    }
                    txtAs1.Markup();
                }
                else
                {
                    // List layout: texts centred within half a width of the first text's X are
                    // names, and each takes the first text to its right, beyond its own width and
                    // on its row within half its height, as its size.
                    if (texts0.Any())
                    {
                        txt0 = texts0.FirstOrDefault();
                        foreach (var t in texts0.Where(x => x.MiddleCenter().X.Eq(txt0.MiddleCenter().X, 0.5 * txt0.Width())))
                        {
                            var txtSize = texts0.FirstOrDefault(x => x.MiddleCenter().X > t.MiddleCenter().X + t.Width() && x.MiddleCenter().Y.Eq(t.MiddleCenter().Y, 0.5 * DBObjectCollectionExtensions.Height(t)));
                            if (txtSize == null) continue;
                            lorlaVik.AutoCad.EDs.Princ("Found: " + t.TextString + " " + txtSize.TextString, "");
                            ItemSegment s = new ItemSegment()
                            {
                                ItemType = DVT,
                                Name = t.TextString,
                                Note = txtSize.TextString
                            };
                            // Near-zero values are discarded; with three or fewer numbers B, H, tw
                            // and tf stay unset, yet the item is still added with its name and
                            // note.
                            List<double> sizes = txtSize.TextString.Rep("-", "x", "×", "x").SplitToDouble();
                            sizes.RemoveAll(x => x.Eq(0, 0.1));
                            if (sizes.Count > 3)
                            {
                                s.B = sizes[1];
                                s.H = sizes[0];
                                s.tw = sizes[2];
                                s.tf = sizes[3];
                            }
                            items.Add(s);
                        }
                    }
                }
                tr.Commit();

            }
            return items;
        }


    }
}
