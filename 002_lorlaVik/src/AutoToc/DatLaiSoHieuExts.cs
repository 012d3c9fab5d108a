/*
 * Writes a drawing number into one title-block region on each matching sheet, optionally stepping
 * it from sheet to sheet. SetOrders makes sure a sheet list exists, takes the region from the
 * caller or from a two-corner pick, and lets CalculateTOC find that region on each confirmed
 * sheet. It then edits the text found there inside one transaction and refreshes through
 * MyCommands.UpdateIfYouCan.
 */
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik.AutoCad;
using System.Linq;
using lorlaVik;
using System.Collections.Generic;
using System.Windows;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace AutoToc
{
    internal static class DatLaiSoHieuExts
    {
        public static void SetOrders(this WDRegion rg, bool increase = true)
        {
            // Shared state in MyCommands is created on demand, and a new save takes its name from
            // the last chosen block.
            if (MyCommands.CurrentWDS == null) MyCommands.CurrentWDS = new WDSave { Name = MyCommands._AutoTOC.LastBlock.Value };
            if (MyCommands.CurrentWDS.WDS == null) MyCommands.CurrentWDS.WDS = new List<WDRegion>();
            // With no chosen block or no counted sheets, the user may agree to count every block
            // in the layout; any answer but Yes stops here.
            if (MyCommands._AutoTOC.LastBlock.Value == "" || MyCommands.CurrentBLS == null || MyCommands.CurrentBLS.Count == 0)
            {
                if (MSG.Show("Vui lòng chọn [Tên Block] trước khi thực hiện!", Defs.Caption, System.Windows.MessageBoxButton.YesNo) != System.Windows.MessageBoxResult.Yes) return;

                MyCommands.CurrentBLS = CountingThePlotExtents.CountAllTheBlock(FindWhat.BlockInLayout, SelectObject.All);
            }
            // Checked again because the count can still come back empty, or the block name can
            // still be blank.
            if (MyCommands._AutoTOC.LastBlock.Value == "" || MyCommands.CurrentBLS == null || MyCommands.CurrentBLS.Count == 0) return;
            MarkupViews.MarkupView(MyCommands.CurrentBLS, true);
            WDRegion rgnew = rg;
            // A region that has an Id is used as given; otherwise the user must pick one.
            if (rg == null || string.IsNullOrEmpty(rg.Id))
            {
                Editor ed = Curs.Editor;
                rgnew = new WDRegion();
                string ss = ""; string sname = ""; string pname = "";
                string registerkey = "Region";
                bool needpick = true;
                if (needpick) if (MSG.Show(Defs.Vie()?"Vui lòng chọn Số hiệu":"Please select the region of The Number" , Defs.Caption, System.Windows.MessageBoxButton.YesNo) != System.Windows.MessageBoxResult.Yes) return;
                Extents3d rge = cmdAssignRegions.GetRegion(ed, "Số hiệu", ref ss, ref sname, ref pname,
                    registerkey, "\nSpecify first corner", "\nSecond corner");
                // Stops only when the pick gives neither extents nor a value in ss.
                if (!rge.HasValue()&&ss == "") return;
                if (rge.HasValue())
                {
                    // Picks the sheet whose extents contain the pick's centre, or else the sheet
                    // with a corner point nearest that centre in 2D.
                    BlockToPlot btp = MyCommands.CurrentBLS.FirstOrDefault(x => rge.MiddleCenter().Inside(x.Extents3d));
                    if (btp == null) btp = MyCommands.CurrentBLS.OrderBy(x => x.Extents3d.Coordinates().Select(p => p.Dist2d(rge.MiddleCenter())).Min()).FirstOrDefault();
                    // The picked box is mapped into the block's own coordinates through the
                    // inverse block transform.
                    if (btp.BlockReference!=null)
                        rge = rge.Trans(btp.BlockReference.BlockTransform.Inverse());
                }
                rgnew.Extents3d = rge;

            }
            List<BlockToPlot> data = ConfirmRegions.ConfirmRegion(MyCommands.CurrentBLS, true, true);
            if (data == null || data.Count == 0) return;
            // CalculateTOC gets a save that holds only this region; the loop below reads each
            // sheet's match from its WDSave by the region Id.
            WDSave wd = new WDSave { WDS = new List<WDRegion> { rgnew } };
            CalculateTOCs.CalculateTOC(data, wd);
            using (Curs.Document.LockDocument())
                using (Transaction tr = Curs.Start())
                {
                string sohieubanve = "";
                    // Only sheets in model space (no layout name) or on the current layout tab are
                    // numbered, in SortPlotOrder's order.
                    foreach (BlockToPlot btp in SortPlotOrders.SortPlotOrder(data, "", true).Where(x => string.IsNullOrEmpty(x.LayoutName) || x.LayoutName.Eq(Sysvar.String("CTAB"))))
                    {
                        WDRegion btprg = btp.WDSave.WDS.FirstOrDefault(x => x.Id.Eq(rgnew.Id));
                        if (btprg == null) continue;
                        // The prompt shows only on the first matched sheet; its current text, or
                        // MIVELIA-01 when empty, is stored as the default, and cancelling numbers
                        // nothing.
                        if (sohieubanve == "")
                        {
                            string shdefault = string.IsNullOrEmpty(btprg.Value)?"MIVELIA-01":btprg.Value;
                            if (!string.IsNullOrEmpty(shdefault))
                                Regs.Set(Defs.kpath, "SoHieuBanVe", shdefault);
                            if (Vars.GetString(Defs.kpath, "SoHieuBanVe", "Nhập số hiệu bản vẽ", shdefault) != PromptStatus.OK) break;
                            sohieubanve = Regs.Get(Defs.kpath, "SoHieuBanVe", shdefault);
                        }
                        ObjectId id = btprg.ObjectId;
                        // Falls back to the first referenced object when the region has no
                        // ObjectId.
                        if (id.IsNull) if (btprg.References.Any()) id = btprg.References.FirstOrDefault();
                        if (id != ObjectId.Null)
                        {
                            // Opens the entity for write even on a locked layer; only DBText and
                            // MText receive the number.
                            Entity ent = tr.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
                            DBText dt = ent as DBText; if (dt != null) dt.TextString = sohieubanve;
                            MText mt = ent as MText; if (mt != null) mt.Contents = sohieubanve;
                            // The number advances only when an object was found, so the sort order
                            // decides which sheet gets which number.
                            if (increase) sohieubanve = sohieubanve.Increase();
                        }
                    }
                    tr.Commit();
                }
            MyCommands.UpdateIfYouCan();
        }
    }
}
