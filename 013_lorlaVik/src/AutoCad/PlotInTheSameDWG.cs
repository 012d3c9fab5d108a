/*
 * Plots targets from the active drawing to a single PDF. PublishCurrent first checks the stored
 * plotter and paper against what the system offers. It then gathers targets through
 * CountingPlotIntheSame, keeps at most idsmax of them, previews them, asks for a save path and
 * hands them to BatchPublish. CountingPlotIntheSame also sets plotobject to "View", "Layout",
 * "Block" or "Polyline". SetPlotSettings later matches on that value to pick window, layout or
 * view plotting. SetPlotSettings builds each sheet's settings from its layout and then overrides
 * the device, media, rotation, area and the optional style, scale and centering from values stored
 * under kpath.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.PlottingServices;
using lorlaVik.IO;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace lorlaVik.AutoCad
{
    public static class PlotInTheSameDWG
    {
        /// <summary>
        /// FindAll collects every frame matching one picked object. View and Layout take named
        /// views or paper layouts. None, or any other value, plots only the objects the user
        /// selects.
        /// </summary>
        public enum FindWhat
        {
            FindAll, None, Layout, View
        }
        public static void PublishCurrent(this FindWhat pw, string kpath, int idsmax = 2)
        {
            string prt = Regs.Get(kpath, "PlotConfigName", "DWG to PDF.pc3", RegTFType.YesNo);
            string cn = Regs.Get(kpath, "CanonMediaName", "ISO_full_bleed_A3_(297.00_x_420.00_MM)", RegTFType.YesNo);
            List<string> prts = PlottingExtensions.GetPlotters();
            // The plotter is rejected when it is empty, when Any("None") matches, or when no
            // installed plotter has the same name compared upper-cased.
            if (prt == null || prt == "" || prt.Any("None") || !(prts.Any(x => x.ToUpper() == prt.ToUpper())))
            {
                MessageBox.Show("Cannot plot with that plotter: " + prt, "vallaVan");
                return;
            }
            List<string> cns = PlottingExtensions.GetMedianames(prt);
            // The paper name must also be at least two characters long and must appear among the
            // media names of the chosen plotter.
            if (cn == null || cn == "" || cn.Length < 2 || cn.Any("None") || !(cns.Any(x => x.ToUpper() == cn.ToUpper())))
            {
                MessageBox.Show("Cannot plot with that paper: " + cn, "vallaVan");
                return;
            }

            Document doc = Application.DocumentManager.MdiActiveDocument;
            using (DocumentLock dLock = doc.LockDocument())
            {
                string plotobject = Regs.Get(kpath, "PlotObject", "Block", RegTFType.YesNo);
                // Take caps the ordered targets. With the default idsmax of 2 and five frames
                // found, only the first two are plotted.
                List<BlockToPlot> idsall = HostApplicationServices.WorkingDatabase.CountingPlotIntheSame(pw, ref plotobject).Take(idsmax).ToList();

                if (idsall.Count > 0)
                {
                    // Only a preview that ends with the Plot status goes on to the save prompt;
                    // any other status ends the method quietly.
                    PreviewEndPlotStatus st = idsall.PreviewAndPlot(kpath, "", plotobject, PreviewEndPlotStatus.Next, true);
                    if (st == PreviewEndPlotStatus.Plot)
                    {
                        string tp = "PDF";
                        string savename = Files.GetSavePath(kpath, "SavePath", "", "", tp.ToUpper() + " (*." + tp + ")|*." + tp);
                        // An empty path is treated as a cancelled save dialog.
                        if (savename == "") return;
                        // The old file must go first, because BatchPublish reports success by
                        // File.Exists. A leftover file would otherwise look like a successful
                        // plot. If deletion fails, the user is told and nothing is plotted.
                        if (File.Exists(savename))
                        {
                            try
                            {
                                File.Delete(savename);
                            }
                            catch (System.Exception ex)
                            {
                                MessageBox.Show("Không thể xóa file PDF đã có. Vui lòng kiểm tra lại: " + "\n" + "   + " + savename);
                                EDs.WriteLine("Error: " + ex.Message, "");
                                return;
                            }
                        }
                        // otherfile is false, so every target is plotted from the working database
                        // of the active drawing.
                        if (idsall.BatchPublish(kpath, tp, savename, false, plotobject))
                        {
                            // Process.Start with a file path opens the PDF through its associated
                            // application.
                            Process.Start(savename);
                        }
                    }
                }
            }
        }

        public static List<BlockToPlot> CountingPlotIntheSame(this Database db, FindWhat plw, ref string plotobject)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            List<BlockToPlot> idsDWRange = new List<BlockToPlot>();
            EDs.Princ("PlotObject=" + plw.ToString(), "");
            // View mode makes one target per named view, carrying its layout, and sorts the
            // targets by view name.
            if (plw == FindWhat.View)
            {
                using (Transaction acTrans = db.TransactionManager.StartTransaction())
                {
                    ViewTable acViewTbl = acTrans.GetObject(db.ViewTableId, OpenMode.ForRead) as ViewTable;

                    int i = 0;
                    EDs.Princ("inside=" + (i++).ToString(), "");
                    foreach (ObjectId acObjId in acViewTbl)
                    {
                        EDs.Princ("inside=" + (i++).ToString(), "");
                        // Get a ViewTableRecord object to query its properties.
                        ViewTableRecord acViewTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead) as ViewTableRecord;
                        Layout layout = acTrans.GetObject(acViewTblRec.Layout, OpenMode.ForRead) as Layout;
                        idsDWRange.Add(new BlockToPlot() { View = acObjId, ViewName = acViewTblRec.Name, Layout = acViewTblRec.Layout, LayoutName = layout.LayoutName, FilePath = doc.Name });
                    }
                    idsDWRange = idsDWRange.OrderBy(x => x.ViewName).ToList();
                    acTrans.Commit();
                }
                plotobject = "View";
                return idsDWRange;
            }
            else if (plw == FindWhat.Layout)
            {
                using (Transaction acTrans = db.TransactionManager.StartTransaction())
                {
                    // Open the Layout dictionary
                    DBDictionary layoutDic = acTrans.GetObject(db.LayoutDictionaryId, OpenMode.ForRead) as DBDictionary;
                    foreach (DBDictionaryEntry item in layoutDic)
                    {
                        Layout layout = acTrans.GetObject(item.Value, OpenMode.ForRead) as Layout;
                        idsDWRange.Add(new BlockToPlot() { Layout = item.Value, LayoutName = item.Key, TabOrder = layout.TabOrder, FilePath = doc.Name });
                        EDs.WriteLine("Name/Layout=" + item.Key + "/" + item.Key, "");
                    }
                    // Layouts whose name matches Any("model") are dropped, and the rest are
                    // ordered by tab order.
                    idsDWRange = idsDWRange.Where(x => !x.LayoutName.Any("model")).OrderBy(x => x.TabOrder).ToList();
                    acTrans.Commit();
                }
                plotobject = "Layout";
                return idsDWRange;
            }

            PromptSelectionOptions pso = new PromptSelectionOptions();
            // The filter admits block references and any entity type ending in POLYLINE, which
            // covers both lightweight and old-style polylines.
            var filList = new[] { new TypedValue((int)DxfCode.Start, "INSERT,*POLYLINE")};
            var selFilt = new SelectionFilter(filList);
            // FindAll asks for a single pick that serves as the template. The other modes allow a
            // multi-object selection.
            pso.SingleOnly = plw == FindWhat.FindAll;
            ObjectIdCollection idsd = new ObjectIdCollection();
            PromptSelectionResult r = ed.GetSelection(pso, selFilt);
            // A cancelled or empty selection returns an empty list, so PublishCurrent does
            // nothing.
            if (r.Status != PromptStatus.OK) return new List<BlockToPlot>();
            idsd = r.IDS();
            using (Transaction acTrans = db.TransactionManager.StartTransaction())
            {
                BlockTableRecord acBlkTblRec = acTrans.GetObject(db.CurrentSpaceId, OpenMode.ForRead) as BlockTableRecord;
                // The first selected object is the template: its layer and block name decide what
                // counts as a matching frame.
                Entity br0 = acTrans.GetObject(idsd[0], OpenMode.ForRead) as Entity;
                string L0 = br0.Layer;
                string BLKNAME = (br0 as BlockReference).RealName();
                // A non-empty block name marks block mode. The resulting plotobject string is what
                // SetPlotSettings later matches on.
                bool isBlock = BLKNAME.Length > 0;
                plotobject = isBlock ? "Block" : "Polyline";
                // Scans the whole current space. In block mode it keeps references with the same
                // real name. Otherwise it keeps any curve, not only polylines, on the template's
                // layer. Erased objects and objects without bounds are skipped.
                if (plw == FindWhat.FindAll)
                {
                    foreach (ObjectId acObjId in acBlkTblRec)
                    {
                        if (acObjId.IsErased) continue;
                        Entity ent = acTrans.GetObject(acObjId, OpenMode.ForRead) as Entity;
                        if (ent == null || !ent.Bounds.HasValue) continue;

                        if ((isBlock ? (ent as BlockReference)?.RealName().Eq(BLKNAME) : (ent is Curve && ent.Layer.Eq(L0))) == true)
                        {
                            // Block references use RealBounds, other entities use their plain
                            // Bounds. Every target gets the current space's layout.
                            idsDWRange.Add(new BlockToPlot() { Extents3d = (ent as Entity is BlockReference bblock ? bblock.RealBounds() : ent.Bounds.Value), Layout = acBlkTblRec.LayoutId, FilePath = doc.Name });
                        }
                    }
                    // Rows are ordered by MinPoint.Y rounded relative to 10% of the frame height,
                    // so frames of roughly equal Y group together, top row first. TabOrder is 0
                    // for every entry, so it does not change this order. Within a row, frames
                    // are ordered left to right by MinPoint.X.
                    idsDWRange = idsDWRange.OrderBy(x => x.TabOrder).ThenBy(x => -Maths.RoundPercent(x.Extents3d.MinPoint.Y, 0.1 * x.Extents3d.Height(), 0)).ThenBy(x => x.Extents3d.MinPoint.X).ToList();
                }
                else
                {
                    // Without FindAll, only the selected objects become targets, in selection
                    // order, with the same bounds rule.
                    foreach (ObjectId acObjId in idsd)
                    {
                        Entity ent = acTrans.GetObject(acObjId, OpenMode.ForRead) as Entity;
                        if (ent == null || !ent.Bounds.HasValue) continue;
                        idsDWRange.Add(new BlockToPlot() { Extents3d = (ent as BlockReference) != null ? (ent as BlockReference).RealBounds() : ent.Bounds.Value, Layout = acBlkTblRec.LayoutId, FilePath = doc.Name });
                    }
                }
                acTrans.Commit();
            }
            EDs.WriteLine("Found total: " + idsDWRange.Count.ToString() + " plot windows", "");
            return idsDWRange;
        }


        public static void SetPlotSettings(this PlotSettingsValidator psv, string kpath, BlockToPlot b, Layout layout, PlotSettings ps, string PlotObject, ref PlotRotation pr, bool first)
        {
            // The layout's own settings are the starting point. Everything below only overrides
            // parts of them.
            ps.CopyFrom(layout);
            EDs.Princ("OverrideSettings Preparing at: Type=" + ps.PlotType.ToString() + " LayoutName=" + layout.LayoutName + " OverWrite=" + Regs.Get(kpath, "OverWrite", "Yes", RegTFType.YesNo).IsTrue().ToString(), "");
            string prt = Regs.Get(kpath, "PlotConfigName", "DWG to PDF.pc3", RegTFType.YesNo);
            string cn = Regs.Get(kpath, "CanonMediaName", "ISO_full_bleed_A3_(297.00_x_420.00_MM)", RegTFType.YesNo);
            // The device and media come from the same stored keys that PublishCurrent validated.
            psv.SetPlotConfigurationName(ps, prt, cn);
            // The rotation carried in from earlier sheets is applied first. The block and polyline
            // branch may change it.
            psv.SetPlotRotation(ps, pr);
            if (PlotObject.Any("block") || PlotObject.Any("polyline"))
            {
                // The window is the frame's extents shifted by the TARGET point, after ToWCS, and
                // flattened to 2D. Min and Max order the corners. Example: extents
                // (100,50)-(520,347) with TARGET at the origin give a window 420 wide and 297
                // high.
                Point3d target = (Point3d)Application.GetSystemVariable("TARGET");
                target = target.ToWCS();
                Extents3d ext = b.Extents3d;
                Point3d min = new Point3d(ext.MinPoint.X - target.X, ext.MinPoint.Y - target.Y, 0);
                Point3d max = new Point3d(ext.MaxPoint.X - target.X, ext.MaxPoint.Y - target.Y, 0);
                Point2d Pt2d1 = new Point2d(min.X, min.Y);
                Point2d Pt2d2 = new Point2d(max.X, max.Y);
                Extents2d e2d = new Extents2d(Math.Min(Pt2d1.X, Pt2d2.X), Math.Min(Pt2d1.Y, Pt2d2.Y), Math.Max(Pt2d1.X, Pt2d2.X), Math.Max(Pt2d1.Y, Pt2d2.Y));
                psv.SetPlotWindowArea(ps, e2d);
                if (ps.PlotType != PlotType.Window)
                    psv.SetPlotType(ps, PlotType.Window);
                EDs.Princ("E2d: " + e2d.Width().ToString() + "," + e2d.Height().ToString() + "/" + ps.PlotPaperSize.ToString(), "");
                // A rotation is needed when the frame's orientation differs from the paper's.
                // Example: a frame 297 wide and 420 high on paper whose X of 420 exceeds its Y of
                // 297.
                if ((e2d.Width() < e2d.Height() && ps.PlotPaperSize.X > ps.PlotPaperSize.Y)
                    || (e2d.Width() > e2d.Height() && ps.PlotPaperSize.X < ps.PlotPaperSize.Y))
                {
                    EDs.Princ("try to rotate", "");
                    // Only the first sheet can switch pr to 90 degrees. pr is passed by ref, so
                    // later sheets reuse the rotation chosen for the first one.
                    if (first) pr = PlotRotation.Degrees090;
                    psv.SetPlotRotation(ps, pr);
                }
                EDs.Princ(ps.PlotRotation, "");
            }
            else if (PlotObject.Any("layout"))
            {
                // Layout targets plot the whole layout, so no window or view is set.
                if (ps.PlotType != PlotType.Layout)
                    psv.SetPlotType(ps, PlotType.Layout);
            }
            else if (PlotObject.Any("view"))
            {
                if (ps.PlotType != PlotType.View)
                    psv.SetPlotType(ps, PlotType.View);
                // The view name comes from the target, which CountingPlotIntheSame fills only in
                // View mode.
                psv.SetPlotViewName(ps, b.ViewName);
            }
            EDs.Princ("prt=" + prt + "/" + ps.PlotConfigurationName + " cn=" + cn + "/" + ps.CanonicalMediaName, "");

            // The OverWrite setting gates all of the style, scale and centering overrides below.
            if (Regs.Get(kpath, "OverWrite", "Yes", RegTFType.YesNo).IsTrue())
            {
                prt = Regs.Get(kpath, "PlotStyle", "None", RegTFType.YesNo);
                // The style sheet is changed only when a stored value exists and Any("None") does
                // not match it.
                if (prt != "" && !prt.Any("None"))
                {
                    if (prt != "" && prt != "None")
                        psv.SetCurrentStyleSheet(ps, prt);
                    EDs.Princ("SetCurrentStyleSheet=" + ps.CurrentStyleSheet, "");
                }
                prt = Regs.Get(kpath, "ScaleFactor", "None", RegTFType.YesNo);
                // Scale overrides never apply to layout plots, which keep the scale copied from
                // the layout.
                if (ps.PlotType != PlotType.Layout && !(PlotObject.Any("layout"))
                    && !(prt.Any("None")))
                {
                    EDs.Princ("ScaleFactor prt=" + prt, "");
                    // "Fit" turns off standard scales and scales to fit. A positive number n sets
                    // a custom scale of 1 mm to n drawing units, so "100" gives 1:100.
                    if (prt.Any("Fit"))
                    {
                        psv.SetUseStandardScale(ps, false);//For fit around drawing
                        psv.SetStdScaleType(ps, StdScaleType.ScaleToFit);
                    }
                    else
                    if (prt.ToDouble(0) > 0)
                    {
                        psv.SetPlotPaperUnits(ps, PlotPaperUnit.Millimeters);
                        psv.SetCustomPrintScale(ps, new CustomScale(1, prt.ToDouble(0)));
                    }
                }
                // Centering is applied only to non-layout plots, and only when the stored
                // PlotCentered value passes IsTrue.
                if (ps.PlotType != PlotType.Layout && !(PlotObject.Any("layout"))
                    && Regs.Get(kpath, "PlotCentered", "Auto", RegTFType.YesNo).IsTrue())
                {
                    psv.SetPlotCentered(ps, true);
                }
            }
            EDs.Princ("OverrideSettings Finished", "");
        }


    }
}
