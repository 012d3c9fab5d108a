/*
 * Turns panel input into drawing objects. ReadItemSegment copies the fields of a BeamRecognize or
 * BeamQuickProperties panel into a new ItemSegment. DrawItemFromWPF uses that segment to draw a
 * two-point Mline for beams, openings, walls and doors. For floors it instead builds closed
 * outlines from picked boundaries or from typed points. Floor outlines are handed to
 * FloorConvert.BRRecognizeFloors to be tagged. Only the Mline path sets the returned id; every
 * other path returns ObjectId.Null.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Hatch = Autodesk.AutoCAD.DatabaseServices.Hatch;
using Region = Autodesk.AutoCAD.DatabaseServices.Region;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.Debug;

namespace PrireTia
{
    internal static class DrawItemSegment
    {
        public static ObjectId DrawItemFromWPF(this System.Windows.DependencyObject prc, ItemType DVT, bool pick = false)
        {
            Curve cc = default;
            ObjectId id = ObjectId.Null;
            Editor ed = Curs.Editor;
            Database db = Curs.Database;
            ItemSegment pp;
            // These four types are drawn as straight two-point Mlines. Floor has its own branch,
            // and any other type draws nothing.
            if (DVT == ItemType.Beam || DVT == ItemType.Opening || DVT == ItemType.Wall || DVT == ItemType.Door)
            {
                pp = prc.ReadItemSegment(DVT);

                Line? ln = ed.GetLine();
                using (Curs.LockDocument())
                {
                    using (var tr = db.Start())
                    {
                        // A missing line, or one 100 units long or shorter, creates nothing, yet
                        // the empty transaction is still committed and id stays Null.
                        if (ln != null && ln.Length > 100)
                        {
                            // Each type gets its own Mline style, named from its upper-cased type
                            // name.
                            ObjectId sid = BRConverts.CreateMlinestyle(db, "AJSBRT" + DVT.ToString().ToUpper());
                            Mline ml = new Mline();
                            ml.Style = sid;
                            ml.Normal = Vector3d.ZAxis;
                            ml.ColorIndex = 256;
                            ml.AppendSegment(ln.StartPoint);
                            ml.AppendSegment(ln.EndPoint);
                            ml.Scale = Math.Max(10, pp.Dimension.SplitToDouble().FirstOrDefault(x => x > 10));
                            // Beams take the first parsed Dimension value above 10 as scale. For
                            // values 220 and 500 the scale is 220. If no value is above 10,
                            // FirstOrDefault gives 0 and Max raises the scale to 10. The other
                            // types use B, again with a floor of 10.
                            if (DVT == ItemType.Beam)
                                ml.Scale = Math.Max(10, pp.Dimension.SplitToDouble().FirstOrDefault(x => x > 10));   //assuming thickness is greater than 10mm
                            else ml.Scale = Math.Max(10, pp.B);

                            // The Xdata tag under the type's application name is what later
                            // selection filters look for, such as the MLINE beam filter in
                            // BRTExtend.
                            ml.AddXdata(DVT.XName(), ObjectId.Null);
                            id = ml.ToDatabase();

                            pp.Save(ml);
                        }
                        tr.Commit();
                    }
                }
            }
            else if (DVT == ItemType.Floor)
            {
                pp = prc.ReadItemSegment(DVT);
                // A floor whose thickness H is 10 or less is ignored entirely.
                if (pp.H > 10)
                {
                    if (pick)
                    {

                        PromptPointOptions pr = new PromptPointOptions("\nSpecify internal point: ");
                        // AllowNone lets the user press Enter, which returns a non-OK status and
                        // ends the loop below.
                        pr.AllowNone = true;
                        var rs = Curs.Editor.GetPoint(pr);
                        while (rs.Status == PromptStatus.OK)
                        {
                            var cb = Curs.Editor.TraceBoundary(rs.Value.ToWCS(), false);
                            if (cb.Count > 0)
                            {
                                // When the trace yields several curves, the one with the largest
                                // area is kept by ordering on negative area.
                                Curve cv = cb.Where<Curve>().OrderBy(x => -x.Area).FirstOrDefault();

                                if (cv != null)
                                {
                                    cc = cv;
                                    var pl = cc.Coordinates().ToPolyline(false);
                                    pl.Closed = true;

                                    //Hiện Markup:
                                    Point3d ptm = pl.Bounds.Value.MiddleCenter();
                                    // The labels start a quarter of the outline's width left of
                                    // its centre.
                                    var pl2 = ptm.Move(-0.25*pl.Bounds.Value.Width(), 0, 0);
                                    var tt = new DBText();
                                    tt.Height = 1;
                                    tt.TextString = @"ItemType=" + pp.ItemType;
                                    tt.ColorIndex = 1;
                                    tt.Position = pl2;
                                    List<Entity> eid = new List<Entity>() { tt };
                                    // Each label is a clone of the previous one, so it keeps the
                                    // same height. Labels sit 1.2 and 2.4 heights below the first
                                    // one.
                                    tt = tt.Clone() as DBText;
                                    tt.TextString = @"Name="+ pp.Name;
                                    tt.ColorIndex = 2;
                                    tt.Position = pl2.Move(0, -1.2 * tt.Height, 0);
                                    eid.Add(tt);
                                    tt = tt.Clone() as DBText;
                                    // Multiplying by 1E-6 turns square millimetres into square
                                    // metres. An area of 12,500,000 prints as 12.50m2.
                                    tt.TextString = @"H=" + pp.H.ToString("0.##") + " Area=" + (pl.Area * 1E-6).ToString("0.00m2");
                                    tt.ColorIndex = 3;
                                    tt.Position = pl2.Move(0, -2.4 * tt.Height, 0);
                                    eid.Add(tt);
                                    // The markup remains shown until MarkupItem.ClearMarkup runs
                                    // after the loop.
                                    eid.MarkupScaling(pl2, 0.0075, -1, 0.2 * pl.Bounds.Value.Height(), Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.Specify);

                                    using (Curs.LockDocument())
                                    {
                                        using (var tr = db.Start())
                                        {
                                            var ids = new List<ObjectId>() { pl.ToDatabase() };
                                            // BRRecognizeFloors opens its own lock and
                                            // transaction, which nest inside this one. Its tags on
                                            // the new polyline are therefore kept only once this
                                            // outer transaction commits.
                                            var ren = FloorConvert.BRRecognizeFloors(pp, ids);
                                            tr.Commit();
                                        }
                                    }

                                    EDs.Princ("Floor's Area=" + (pl.Area * 1E-6).ToString("0.00m2"));
                                    // After a floor is made, the prompt asks for the next point
                                    // and the loop repeats.
                                    pr.Message = "\nSpecify next point: ";
                                    pr.BasePoint = rs.Value;
                                    rs = Curs.Editor.GetPoint(pr);
                                    continue;
                                }
                            }
                            // A point with no traced boundary, or no usable curve, also ends the
                            // loop.
                            break;
                        }
                        MarkupItem.ClearMarkup();
                    }
                    else
                    {
                        using (Curs.LockDocument())
                        {
                            using (var tr = db.Start())
                            {
                                var ps = Curs.Editor.GetPolylinePTS(true);
                                // At least three points are needed to enclose an area.
                                if (ps.Count > 2)
                                {
                                    var pl = ps.ToPolyline(true);
                                    var ids = new List<ObjectId>() { pl.ToDatabase() };
                                    var ren = FloorConvert.BRRecognizeFloors(pp, ids);
                                }
                                tr.Commit();

                            }
                        }
                    }
                }
            }
            return id;
        }
        /// <summary>
        /// Fills an ItemSegment from whichever panel type is passed in. Any other object yields an
        /// unfilled segment.
        /// </summary>
        public static ItemSegment ReadItemSegment(this System.Windows.DependencyObject db, ItemType DVT = ItemType.Unknown)
        {
            ItemSegment pp = new ItemSegment();


            // On this panel, DVT picks which group of controls is read. Foundation and
            // GenericModel read the same C-prefixed controls as Column.
            if (db is BeamRecognize pc)
            {
                pp.ItemType = DVT;
                pp.FamilyName = "ByMaster";
                switch (pp.ItemType)
                {
                    case ItemType.Beam:
                        pp.Name = pc.BName.TB.Text;
                        pp.BaseLevel = pc.BBaseLevel.Value;
                        pp.BaseLevels = pc.BBaseLevel.Values;
                        pp.Dimension = pc.BDimension.Value;
                        pp.ReadZ12(pc.BZ12.Value);
                        break;
                    case ItemType.Column:
                        pp.Name = pc.CName.TB.Text;
                        pp.BaseLevel = pc.CBaseLevel.Value;
                        pp.BaseLevels = pc.CBaseLevel.Values;
                        pp.Dimension = pc.CDimension.Value;
                        pp.ReadZ12(pc.CZ12.Value);
                        break;
                    case ItemType.Wall:
                        pp.Name = pc.WName.TB.Text;
                        pp.BaseLevel = pc.WBaseLevel.Value;
                        pp.BaseLevels = pc.WBaseLevel.Values;
                        pp.Dimension = pc.WDimension.Value;
                        pp.H = pc.WDimension.Value.CDouble(0);
                        pp.B = pc.WW.Value.CDouble(0);
                        pp.ReadZ12(pc.WZ12.Value);
                        break;
                    case ItemType.Floor:
                        pp.Name = pc.FName.TB.Text;
                        pp.BaseLevel = pc.FBaseLevel.Value;
                        pp.BaseLevels = pc.FBaseLevel.Values;
                        pp.Dimension = pc.FDimension.Value;
                        // B is the Dimension itself when it parses as a positive number, otherwise
                        // its first split value. An empty Dimension gives 300. So "250" gives 250,
                        // and H copies B.
                        pp.B= pp.Dimension.ToDouble(0) > 0 ? pp.Dimension.ToDouble(0) : pp.Dimension != "" ? pp.Dimension.SplitToDouble()[0] : 300;
                        pp.H = pp.B;
                        pp.ReadZ12(pc.FZ12.Value);
                        break;
                    case ItemType.Foundation:
                        pp.Name = pc.CName.TB.Text;
                        pp.BaseLevel = pc.CBaseLevel.Value;
                        pp.BaseLevels = pc.CBaseLevel.Values;
                        pp.Dimension = pc.CDimension.Value;
                        pp.ReadZ12(pc.CZ12.Value);
                        break;
                    case ItemType.GenericModel:
                        pp.Name = pc.CName.TB.Text;
                        pp.BaseLevel = pc.CBaseLevel.Value;
                        pp.BaseLevels = pc.CBaseLevel.Values;
                        pp.Dimension = pc.CDimension.Value;
                        pp.ReadZ12(pc.CZ12.Value);
                        break;
                    default:
                        pp.Name = pc.OName.TB.Text;
                        pp.FamilyName = string.IsNullOrEmpty(pc.OFamilyName.Value) ? "ByMaster" : pc.OFamilyName.Value;
                        pp.BaseLevel = pc.OBaseLevel.Value;
                        pp.BaseLevels = pc.OBaseLevel.Values;
                        pp.Dimension = pc.ODimension.Value;
                        pp.H = pc.ODimension.Value.CDouble(0);
                        pp.B = pc.OW.Value.CDouble(0);
                        pp.ReadZ12(pc.CZ12.Value);
                        break;
                }
            }
            else if (db is BeamQuickProperties pq)
            {
                // Here the type comes from the panel's own text rather than from DVT. Text that
                // does not parse falls back to Unknown.
                pp.ItemType = pq.ItemType.Value.ToEnum<ItemType>(ItemType.Unknown);
                pp.FamilyName = "ByMaster";
                pp.Name = pq.cName.TB.Text;
                pp.BaseLevel = pq.BaseLevel.Value;
                pp.BaseLevels = pq.BaseLevel.Values;
                pp.Dimension = pq.Dimension.Value;
                pp.ReadZ12(pq.Z12.Value);

            }
            return pp;
        }
    }
}
