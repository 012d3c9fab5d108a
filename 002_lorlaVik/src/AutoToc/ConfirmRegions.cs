/*
 * Lets the user narrow a list of plot blocks interactively in the AutoCAD editor by picking
 * rectangular windows, judging each block by the centre of its extents. One method repeatedly
 * drops blocks inside picked windows; the other keeps only blocks inside a single window. Both
 * work on a copy of the input, redraw markup for the survivors after each pick, and return an
 * empty list when the user cancels or answers no.
 */
using System.Windows;
using lorlaVik.AutoCad;
using static lorlaVik.StringExtensions;
using static AutoToc.Defs;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;

namespace AutoToc;

internal static class ConfirmRegions
{
    /// <summary>
    /// Loops so that several windows can be removed one after another; pressing Enter or choosing
    /// Continue returns whatever is left.
    /// </summary>
    public static List<BlockToPlot> RemoveRegion(this List<BlockToPlot> bls)
    {
        var lstVp = new List<BlockToPlot>(bls);
        var ed = EDs.ED();
        // When this registry flag is off, the prompt only asks whether to continue, and any picked
        // point is treated as Continue.
        var isRB = Regs.Get(Defs.kpath, "RemoveRegion", false, RegTFType.YesNo);
        var pr = isRB ? new PromptPointOptions(Vie() ? "\nChọn khu vực loại bỏ" : "\nSpecify region to remove") : new PromptPointOptions(Vie() ? "\nBạn có muốn tiếp tục không " : "\nDo you want to ");
        pr.Keywords.Add("Continue");
        pr.Keywords.Default = "Continue";
        pr.AllowNone = true;
        var rs1 = ed.GetPoint(pr);
        // Cancel or any status other than None, Keyword or OK ends the command with an empty list
        // rather than the unfiltered one.
        if (rs1.Status != PromptStatus.None && rs1.Status != PromptStatus.Keyword && rs1.Status != PromptStatus.OK)
            return [];
        while (rs1.Status == PromptStatus.None || rs1.Status == PromptStatus.Keyword || rs1.Status == PromptStatus.OK)
        {
            if (rs1.Status == PromptStatus.None)
                return lstVp;
            if (rs1.Status == PromptStatus.Keyword)
            {
                if (rs1.StringResult.Any("continue", "ok"))
                    return lstVp;
                // A keyword that matches none of these falls through to the prompt again.
                if (rs1.StringResult.Any("no"))
                    return [];
            }
            else if (rs1.Status == PromptStatus.OK)
            {
                if (!isRB)
                    return lstVp;
                var pt = rs1.Value.ToWCS();
                var pt2opt = new PromptCornerOptions(Vie() ? "\nChọn điểm thứ hai" : "\nSpecify second point", rs1.Value);
                var rs2 = ed.GetCorner(pt2opt);
                // A cancelled second corner aborts the whole selection with an empty list.
                if (rs2.Status != PromptStatus.OK)
                    return [];
                var pt2 = rs2.Value.ToWCS();
                // Starting from a zero-size box at the first corner and adding the second gives
                // correct minimum and maximum whichever way the window was dragged.
                var ex3 = new Extents3d(pt, pt);
                ex3.AddPoint(pt2);
                // A block whose extents centre lies in the window is dropped even if the block
                // sticks out of it.
                lstVp = lstVp.Where(x => !x.Extents3d.MiddleCenter().Inside(ex3)).ToList(); // Loại bỏ vieport nằm trong vùng chọn
                MarkupItem.ClearMarkup();
                // The markup is redrawn from the filtered list, so the user sees what remains
                // before the next prompt.
                MarkupViews.MarkupView(lstVp, true);
            }

            rs1 = ed.GetPoint(pr);
            if (rs1.Status != PromptStatus.None && rs1.Status != PromptStatus.Keyword && rs1.Status != PromptStatus.OK)
                return [];
        }

        return lstVp;
    }

    /// <summary>
    /// Keeps only the blocks whose extents centre falls inside one picked window; Enter or Continue
    /// before any pick returns the full list.
    /// </summary>
    public static List<BlockToPlot> ConfirmRegion(this List<BlockToPlot> bls, bool single = true, bool msg = false)
    {
        var lstVp = new List<BlockToPlot>(bls); // Lấy danh sách viewport
        var ed = EDs.ED();
        // With msg set, any answer but Yes in the message box returns an empty list before
        // prompting.
        if (msg)
            if (MSG.Show(Vie() ? "Vui lòng chọn khu vực cần áp dụng" : "Please select the region", Caption, MessageBoxButton.YesNoCancel, MessageBoxImage.None) != MessageBoxResult.Yes)
                return [];
        var pr = new PromptPointOptions(Vie() ? "\nChọn khu vực" : "\nSpecify plot region");
        pr.Keywords.Add("Continue");
        pr.Keywords.Default = "Continue";
        pr.AllowNone = true;
        var rs1 = ed.GetPoint(pr);
        if (rs1.Status != PromptStatus.None && rs1.Status != PromptStatus.Keyword && rs1.Status != PromptStatus.OK)
            return [];
        while (rs1.Status == PromptStatus.None || rs1.Status == PromptStatus.Keyword || rs1.Status == PromptStatus.OK)
        {
            if (rs1.Status == PromptStatus.None)
                return lstVp;
            if (rs1.Status == PromptStatus.Keyword)
            {
                if (rs1.StringResult.Any("continue", "ok"))
                    return lstVp;
                if (rs1.StringResult.Any("no"))
                    return [];
            }
            else if (rs1.Status == PromptStatus.OK)
            {
                var pt1 = rs1.Value.ToWCS();
                var pt2opt = new PromptCornerOptions(Vie() ? "\nChọn điểm thứ hai" : "\nSpecify second point", rs1.Value);
                var rs2 = ed.GetCorner(pt2opt);
                // Unlike RemoveRegion, a failed second corner just loops back to the first-point
                // prompt.
                if (rs2.Status == PromptStatus.OK)
                {
                    var pt2 = rs2.Value.ToWCS();
                    var ex3 = new Extents3d(pt1, pt1);
                    ex3.AddPoint(pt2);
                    lstVp = lstVp.Where(x => x.Extents3d.MiddleCenter().Inside(ex3)).ToList();
                    MarkupItem.ClearMarkup();
                    MarkupViews.MarkupView(lstVp, true);
                    // Only one window is applied, so the loop ends here and the filtered list is
                    // returned.
                    break;
                }
            }

            rs1 = ed.GetPoint(pr);
            if (rs1.Status != PromptStatus.None && rs1.Status != PromptStatus.Keyword && rs1.Status != PromptStatus.OK)
                return [];
        }

        return lstVp;
    }
}
