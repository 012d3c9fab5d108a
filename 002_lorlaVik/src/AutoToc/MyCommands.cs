using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using lorlaVik;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Resources;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;

namespace AutoToc
{
    /// <summary>
    /// Command entry points; state is held in statics shared across documents because commands run
    /// in session context.
    /// </summary>
    public partial class MyCommands
    {
        public static WDSave CurrentWDS = null;
        public static List<BlockToPlot> CurrentBLS = [];

        public static AutoTOC _AutoTOC;

        [Autodesk.AutoCAD.Runtime.CommandMethod("GKMARKUP", Autodesk.AutoCAD.Runtime.CommandFlags.Session)]
        public static void cmd_AT_Markup()
        {
            if (CurrentWDS == null) CurrentWDS = new() { Name = _AutoTOC.LastBlock.Value };
            if (CurrentWDS.WDS == null) CurrentWDS.WDS = [];

            if (CurrentBLS == null) CurrentBLS = [];
            // Blocks are counted only when the list is empty, so a cached list is reused across
            // calls.
            if (CurrentBLS.Count == 0) CurrentBLS = CountingThePlotExtents.CountAllTheBlock(FindWhat.BlockInLayout, SelectObject.All);

            if (CurrentBLS.Count == 0) return;

            if (CurrentWDS.WDS.Count == 0)
            {
                if (
                    MSG.Show("Bạn có muốn Khởi tạo [New] Danh mục bản vẽ mới hay không?", Defs.Caption, MessageBoxButton.YesNoCancel,
                    MessageBoxImage.None) == MessageBoxResult.Yes)
                {
                    _AutoTOC.RefreshNew_MouseLeftButtonUp(null, null);
                }
            }

            UpdateIfYouCan();
        }

        public static void UpdateIfYouCan()
        {
            // Preview is refreshed only when there are defined regions and counted blocks, and the
            // Cinemode setting is on.
            if (CurrentWDS != null && CurrentWDS.WDS != null && CurrentWDS.WDS.Count > 0)
            {
                if (CurrentBLS == null || CurrentBLS.Count == 0) return;

                if (Regs.Get<bool>(Defs.kpath, "Cinemode", true, RegTFType.YesNo))
                {
                    CalculateTOCs.CalculateTOC(CurrentBLS);
                    MarkupViews.MarkupView(CurrentBLS, true);
                }
            }
        }
        [Autodesk.AutoCAD.Runtime.CommandMethod("ATRS", Autodesk.AutoCAD.Runtime.CommandFlags.Session)]
        public void cmd_AT_Reset()
        {
            GKAT_Reset();
        }

        public static void GKAT_Reset()
        {
            if (MSG.Show("Bạn có muốn [Reset] lại thông tin hay không?", Defs.Caption, MessageBoxButton.YesNoCancel,
                MessageBoxImage.None) == MessageBoxResult.Yes)
            {
                // Reset saves an empty profile under the current name and then clears the name, so
                // the stored profile is wiped too.
                CurrentWDS = new() { Name = _AutoTOC.LastBlock.Value };
                CurrentWDS.WDS = [];

                if (_AutoTOC.LastBlock.Value != "")
                {
                    CurrentWDS.SaveRegistry(_AutoTOC.LastBlock.Value);
                    _AutoTOC.LastBlock.Value = "";
                }
                _AutoTOC.LoadDefines();
            }
        }

        [Autodesk.AutoCAD.Runtime.CommandMethod("ATSV", Autodesk.AutoCAD.Runtime.CommandFlags.Session)]
        public void cmd_AT_Save()
        {
            GKAT_Save(true);
        }
        public static void GKAT_Save(bool mess = false)
        {
            if (CurrentWDS == null) CurrentWDS = new() { Name = _AutoTOC.LastBlock.Value };
            if (CurrentWDS.WDS == null) CurrentWDS.WDS = [];

            // No profile name means nothing is saved, even after confirmation.
            if (_AutoTOC.LastBlock.Value != "" && _AutoTOC.LastBlock.Value != null)
            {
                if (!mess || MSG.Show("Bạn có muốn [Lưu] lại thông tin hay không?\n + Profile=" + _AutoTOC.LastBlock.Value, Defs.Caption, MessageBoxButton.YesNoCancel,
                    MessageBoxImage.None) == MessageBoxResult.Yes)
                {
                    CurrentWDS.SaveRegistry(_AutoTOC.LastBlock.Value);
                }
            }
        }
        [Autodesk.AutoCAD.Runtime.CommandMethod("ATCN", Autodesk.AutoCAD.Runtime.CommandFlags.Session)]
        public static void cmd_ATCN()//main process
        {
            if (!InitCurrentBLSthenMarkup(false)) return;

            Editor ed = Curs.Editor;

            // Numbers continue after existing regions, for example 3 defined gives "Mục 4" as the
            // next default name.
            var index = CurrentWDS.WDS.Count + 1;

            var ppr = Vars.GetString(Defs.kpath, "ATCN" + index, "\nTên danh mục", "Mục " + index, true);

            if (ppr != PromptStatus.OK) return;
            string variable = Regs.Get<string>(Defs.kpath, "ATCN" + index, "Mục " + index);

            if (variable == null || variable == "") return;

            while (variable != null && variable != "")
            {
                string kw = "";
                string value = "";
                string tag = "";
                #region Select A Region
                Extents3d e3d = ed.GetRegion(variable, ref kw, ref value, ref tag, "");

                // Empty extents with no keyword means the prompt was cancelled, so the loop stops;
                // keyword picks still add a region.
                if (!e3d.HasValue() && kw == "") return;

                if (e3d.HasValue())
                {
                    #region Xử lý Extents3d

                    // The region goes to the block containing its centre, otherwise to the block
                    // with the nearest corner.
                    BlockToPlot bp = CurrentBLS.FirstOrDefault(x => e3d.MiddleCenter().Inside(x.Extents3d));
                    if (bp == null) bp = CurrentBLS.OrderBy(x => x.Extents3d.Coordinates().Min(p => p.Dist2d(e3d.MiddleCenter()))).FirstOrDefault();
                    // Stored in block-local coordinates so the same region applies to every insert
                    // of the title block.
                    if (bp.BlockReference != null) e3d = e3d.Trans(bp.BlockReference.BlockTransform.Inverse());
                    #endregion
                }

                // The region is added before recalculation, so each new entry shows in the preview
                // at once.
                CurrentWDS.WDS.Add(new() { Extents3d = e3d, Name = variable, Value = value, Tag = tag });

                CalculateTOCs.CalculateTOC(CurrentBLS);
                MarkupViews.MarkupView(CurrentBLS, true);
                _AutoTOC.LoadDefines();
                #endregion
                index += 1;
                ppr = Vars.GetString(Defs.kpath, "ATCN" + index, "\nTên danh mục", "Mục " + index, true);
                if (ppr != PromptStatus.OK) return;
                variable = Regs.Get<string>(Defs.kpath, "ATCN" + index, "Mục " + index);
            }
        }
        public static bool InitCurrentBLSthenMarkup(bool forceNewBlock = true)
        {
            if (CurrentBLS == null) CurrentBLS = [];
            if (CurrentWDS == null) CurrentWDS = new() { Name = _AutoTOC.LastBlock.Value };
            if (CurrentWDS.WDS == null) CurrentWDS.WDS = [];

            // forceNewBlock recounts blocks even when a cached list exists.
            if ((forceNewBlock || _AutoTOC.LastBlock.Value == "" || CurrentBLS == null || CurrentBLS.Count == 0))
                CurrentBLS = CountingThePlotExtents.CountAllTheBlock(FindWhat.BlockInLayout, SelectObject.All);

            if (_AutoTOC.LastBlock.Value == "" || CurrentBLS == null || CurrentBLS.Count == 0) return false;

            UpdateIfYouCan();
            return true;
        }

        public static void ReDefine(WDRegion rg, string type = "")
        {
            if (CurrentWDS == null) CurrentWDS = new() { Name = _AutoTOC.LastBlock.Value };
            if (CurrentWDS.WDS == null) CurrentWDS.WDS = [];
            if (_AutoTOC.LastBlock.Value == "" || CurrentBLS == null || CurrentBLS.Count == 0)
            {
                if (MSG.Show("Vui lòng chọn [Tên Block] trước khi thực hiện!", Defs.Caption, MessageBoxButton.YesNoCancel, MessageBoxImage.None) != MessageBoxResult.Yes) return;
                CurrentBLS = CountingThePlotExtents.CountAllTheBlock(FindWhat.BlockInLayout, SelectObject.All);
            }

            if (_AutoTOC.LastBlock.Value == "" || CurrentBLS == null || CurrentBLS.Count == 0) return;

            Editor ed = Curs.Editor;

            string kw = "";
            string value = "";
            string tag = "";
            #region Select A Region
            Extents3d e3d = ed.GetRegion(rg.Name, ref kw, ref value, ref tag, type);

            if (!e3d.HasValue() && kw == "") return;

            if (e3d.HasValue())
            {
                #region Xử lý Extents3d

                BlockToPlot bp = CurrentBLS.FirstOrDefault(x => e3d.MiddleCenter().Inside(x.Extents3d));
                if (bp == null) bp = CurrentBLS.OrderBy(x => x.Extents3d.Coordinates().Min(p => p.Dist2d(e3d.MiddleCenter()))).FirstOrDefault();
                if (bp.BlockReference != null) e3d = e3d.Trans(bp.BlockReference.BlockTransform.Inverse());
                #endregion
            }

            rg.Extents3d = e3d;

            // Extents are set on the passed object, but value and tag are written only to the
            // matching stored region by Id.
            var x = CurrentWDS.WDS.FirstOrDefault(x => x.Id == rg.Id);
            if (x != null)
            {
                x.Value = value;
                x.Tag = tag;
            }

            _AutoTOC.LoadDefines();
            UpdateIfYouCan();
            #endregion

        }

        public static void SetMainKey(WDRegion rg, bool ismain)
        {
            if (CurrentWDS == null) CurrentWDS = new() { Name = _AutoTOC.LastBlock.Value };
            if (CurrentWDS.WDS == null) CurrentWDS.WDS = [];

            // At most one region is main: all flags are cleared before the chosen one is set.
            foreach (var wdregion in CurrentWDS.WDS)
                wdregion.IsMain = false;

            if (ismain)
            {
                var x = CurrentWDS.WDS.FirstOrDefault(x => x.Id == rg.Id);
                if (x != null)
                {
                    x.IsMain = ismain;
                }
            }
            // Clearing the main key resorts blocks by plot order, since no main value is left to
            // sort by.
            if (CurrentBLS != null && CurrentBLS.Any() && ismain == false)
            {
                CurrentBLS = SortPlotOrders.SortPlotOrder(CurrentBLS, "", false);
            }

            _AutoTOC.LoadDefines();
            UpdateIfYouCan();
        }

        [Autodesk.AutoCAD.Runtime.CommandMethod("ATDR", Autodesk.AutoCAD.Runtime.CommandFlags.Session)]
        public static void GKATDR()
        {
            if (CurrentWDS == null) CurrentWDS = new() { Name = _AutoTOC.LastBlock.Value };
            if (CurrentWDS.WDS == null) CurrentWDS.WDS = [];
            if (_AutoTOC.LastBlock.Value == "" || CurrentBLS == null || CurrentBLS.Count == 0)
            {
                if (MSG.Show("Vui lòng chọn [Tên Block] trước khi thực hiện!", Defs.Caption, MessageBoxButton.YesNoCancel, MessageBoxImage.None) != MessageBoxResult.Yes) return;
                CurrentBLS = CountingThePlotExtents.CountAllTheBlock(FindWhat.BlockInLayout, SelectObject.All);
            }

            if (_AutoTOC.LastBlock.Value == "" || CurrentBLS == null || CurrentBLS.Count == 0) return;

            try
            {
                // Recalculates before drawing so the table reflects the current regions and
                // values.
                CalculateTOCs.CalculateTOC(CurrentBLS);

                CurrentBLS.DrawToc();
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                $"ee={ex}".WriteLine();
            }
        }
        public void WD_Insert_Region()
        {

        }

    }
}
