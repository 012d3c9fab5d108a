/*
 * Orders the frames (BlockToPlot items) chosen for plotting before they are printed, using a rule
 * taken from a saved SortMode setting. SortPlotOrder is the entry point. For Fence it asks the
 * user to draw a polyline, keeps only the frames that polyline crosses, and orders them by
 * distance along it. For Row, RowR and Column it first calls CalculatePlotOrder, which writes
 * PlotOrder and RowCenterY or ColumnCenterX onto each frame, then sorts on those fields. Every
 * branch sorts first by FilePath and TabOrder, so frames from different files or tabs never
 * interleave.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO.Compression;
using System.Linq;
using System.Windows;
using System.Windows.Forms;

using Application = System.Windows.Forms.Application;
using MessageBox = System.Windows.Forms.MessageBox;
using Autodesk.AutoCAD.Runtime;
using EVVEFEN;
using System.Runtime.CompilerServices;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.BaseObject;

namespace EVVEFEN
{
    /// <summary>
    /// AutoCAD calls Initialize when it loads this assembly and Terminate when it shuts down; both
    /// bodies are empty, so loading sets up nothing here.
    /// </summary>
    public class MyPlugin : IExtensionApplication
    {

        void IExtensionApplication.Initialize()
        {

        }

        void IExtensionApplication.Terminate()
        {
        }
    }
    internal static class SortPlotOrders
    {
        /// <summary>
        /// Returns a new list and leaves the order of brs unchanged, though the Row, RowR and
        /// Column modes write PlotOrder and row or column fields onto the frames themselves.
        /// LayoutName is read only by Fence, to switch tabs before the pick; skip_fence true sends
        /// a Fence setting to the default order at the end.
        /// </summary>
        public static List<BlockToPlot> SortPlotOrder(this List<BlockToPlot> brs, string LayoutName = "", bool skip_fence = false)
        {
            //brs: bản vẽ định in, LayoutName tên bản vẽ tap (model-ngSpace), skip_fence: (true) không dựa vào fence để sắp thứ tự bản vẽ
            //LayoutName: tên tap cần lấy Pline
            //skip_fence: Nếu = true thì nó sẽ sắp xếp theo chiều ngang từ trái sang phải, trên xuống dưới
            //Thay vì theo khung sap xep
            if (!(brs != null && brs.Any()) || brs.Count == 1) return brs ?? new List<BlockToPlot>();
            // The average frame width and height set the rounding steps below, which are 10% of
            // these; for example, an average width of 420 gives X keys a step of 42.
            double BBWidth = brs.Average(x => x.Extents3d.Width()).RoundInsidePercent(0.1);
            double BBHeight = brs.Average(x => x.Extents3d.Height()).RoundInsidePercent(0.1);
            // The mode text is read from the registry path Defs.kpathIn, value SortMode, and
            // defaults to the first name in Defs.SortPlotOrderName. It is compared as a string
            // with that table's entries, so a stored name that matches none of them falls to the
            // default order.
            string sortmode = lorlaVik.Regs.Get<string>(Defs.kpathIn, "SortMode", Defs.SortPlotOrderName.FirstOrDefault().Value, RegTFType.YesNo);
            lorlaVik.AutoCad.EDs.Princ("\n\nSortPlotOrder: sorttype=" + sortmode);
            Autodesk.AutoCAD.EditorInput.Editor ed = lorlaVik.AutoCad.EDs.ED();
            if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.Fence] && !skip_fence)
            {
                // Makes the named tab current first, so the fence is drawn where the frames are.
                if (!string.IsNullOrEmpty(LayoutName) && LayoutManager.Current.CurrentLayout != LayoutName) LayoutManager.Current.CurrentLayout = LayoutName;
                lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + SortPlotOrderType.Fence.ToString());
                List<Point3d> pts = ed.GetPolylinePTS(false);
                // Fewer than two picked points, or a polyline that cannot be built, leaves the
                // fence unused, and control falls through to the default order.
                if (pts.Count > 1)
                {
                    // If a fence is picked back onto its start point (within 0.1), the repeated
                    // last vertex is dropped before the polyline is built; a two-point fence is
                    // kept as it is.
                    if (pts.Count > 2 && pts[0].Dist2d(pts[pts.Count - 1]).Eq(0, 0.1)) pts.RemoveAt(pts.Count - 1);
                    Polyline pl = pts.FromVertexs(false);
                    if (pl != null)
                    {
                        List<lorlaVik.AutoCad.BaseObject.Ln3d> ln3ds = pl.ToLn3dList();
                        lorlaVik.AutoCad.EDs.Princ("pl: ");
                        lorlaVik.AutoCad.EDs.Princ(pl.Coordinates());

                        // Frames whose extents do not cross the fence are dropped from the result.
                        // Within a file and tab, the rest come in the order the fence reaches
                        // them: each frame's middle center is projected onto the polyline, and the
                        // distance from the polyline's start to that point is the key.
                        return brs.Where(x => new lorlaVik.AutoCad.BaseObject.Ex3d(x.Extents3d).CrossP(ln3ds, Intersect.OnBothOperands))
                                           .OrderBy(x => x.FilePath ?? "")
                                           .ThenBy(x => x.TabOrder)
                                           .ThenBy(x => pl.GetDistAtPoint((x.Extents3d.MiddleCenter()).GetClosestPointTo(pl)))
                                           .ToList();
                    }
                }
            }
            else
            {
                if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.Row])
                {
                    lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + SortPlotOrderType.Row.ToString());
                    // The frames are passed in order of their rounded left edges, so row seeds are
                    // taken from left to right. The returned list is not used; the fields written
                    // onto the frames carry the result.
                    CalculatePlotOrder(brs.OrderBy(x => x.Extents3d.MinPoint.X.RoundPercent(0.1 * BBWidth)).ToList(), true);

                    // Rows come top first (negated RowCenterY), then left to right within each row
                    // by PlotOrder.
                    return brs.OrderBy(x => x.FilePath ?? "")
                                   .ThenBy(x => x.TabOrder)
                                   .ThenBy(x => -x.RowCenterY)
                                   .ThenBy(x => x.PlotOrder)
                                   .ToList();
                }
                else if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.RowR])
                {
                    lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + SortPlotOrderType.RowR.ToString());
                    CalculatePlotOrder(brs.OrderBy(x => x.Extents3d.MinPoint.X.RoundPercent(0.1 * BBWidth)).ToList(), true);
                    // Differs from Row only in the row key: rows are taken bottom first.
                    return brs.OrderBy(x => x.FilePath ?? "")
                                   .ThenBy(x => x.TabOrder)
                                   .ThenBy(x => x.RowCenterY)
                                   .ThenBy(x => x.PlotOrder)
                                   .ToList();
                }
                else if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.Column])
                {
                    lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + SortPlotOrderType.Column.ToString());
                    // Column seeds are taken from the top down, by negated rounded top edge.
                    CalculatePlotOrder(brs.OrderBy(x => -x.Extents3d.MaxPoint.Y.RoundPercent(0.1 * BBHeight)).ToList(), false);
                    // Columns come left to right by ColumnCenterX, each read from top to bottom by
                    // PlotOrder.
                    return brs.OrderBy(x => x.FilePath ?? "")
                                    .ThenBy(x => x.TabOrder)
                                    .ThenBy(x => x.ColumnCenterX)
                                    .ThenBy(x => x.PlotOrder)
                                    .ToList();
                }
                else if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.RightToLeft])
                {
                    lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + SortPlotOrderType.RightToLeft.ToString());
                    // Sorts right to left on the rounded left edge with no further key, so frames
                    // that share a rounded X keep their input order, because OrderBy is stable.
                    return brs.OrderBy(x => x.FilePath ?? "")
                                   .ThenBy(x => x.TabOrder)
                                   .ThenBy(x => -x.Extents3d.MinPoint.X.RoundPercent(0.1 * BBWidth))
                                    .ToList();
                }
                else if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.LeftToRight])
                {
                    lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + SortPlotOrderType.LeftToRight.ToString());
                    // Sorts by rounded left edge from the left, then from the top down by negated
                    // bottom edge.
                    return brs.OrderBy(x => x.FilePath ?? "")
                                   .ThenBy(x => x.TabOrder)
                                   .ThenBy(x => x.Extents3d.MinPoint.X.RoundPercent(0.1 * BBWidth))
                                   .ThenBy(x => -x.Extents3d.MinPoint.Y.RoundPercent(0.1 * BBHeight))
                                   .ToList();
                }

                else if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.TopToBottom])
                {
                    lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + SortPlotOrderType.TopToBottom.ToString());
                    // Sorts top to bottom on the rounded bottom edge only.
                    return brs.OrderBy(x => x.FilePath ?? "")
                                   .ThenBy(x => x.TabOrder)
                                   .ThenBy(x => -x.Extents3d.MinPoint.Y.RoundPercent(0.1 * BBHeight))
                                   .ToList();
                }
                else if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.BottomToTop])
                {
                    lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + SortPlotOrderType.BottomToTop.ToString());
                    // Sorts bottom to top on the rounded bottom edge only.
                    return brs.OrderBy(x => x.FilePath ?? "")
                                   .ThenBy(x => x.TabOrder)
                                   .ThenBy(x => x.Extents3d.MinPoint.Y.RoundPercent(0.1 * BBHeight))
                                   .ToList();
                }
            }
            // This is the default order. It is also reached by an unmatched mode, by a Fence with
            // too few points, and by skip_fence. Rows run from the top by rounded bottom edge,
            // then left to right.
            return brs.OrderBy(x => x.FilePath ?? "")
                            .ThenBy(x => x.TabOrder)
                            .ThenBy(x => -x.Extents3d.MinPoint.Y.RoundPercent(0.1 * BBHeight))
                            .ThenBy(x => x.Extents3d.MinPoint.X.RoundPercent(0.1 * BBWidth))
                            .ToList();
        }
        /// <summary>
        /// Groups the frames by file and tab, then within each group clusters them into rows
        /// (isRow) or columns. Each frame's position in its cluster goes to PlotOrder, and the
        /// cluster's rounded center goes to RowCenterY or ColumnCenterX. Tolerances use the group's
        /// own average sizes, and the input order decides which frame seeds each cluster.
        /// </summary>
        private static List<BlockToPlot> CalculatePlotOrder(this List<BlockToPlot> brs, bool isRow)
        {
            // Holds the frames already placed in a cluster, shared across all groups; a frame
            // found here is skipped as a seed.
            List<BlockToPlot> sortedBr = new List<BlockToPlot>();

            // There is one key per file path and tab order pair, built by string concatenation; a
            // null FilePath adds nothing to the key.
            foreach (IGrouping<string, BlockToPlot> group in brs.GroupBy(x => x.FilePath + x.TabOrder))
            {
                double BBWidth = group.Average(x => x.Extents3d.Width()).RoundInsidePercent(0.1);
                double BBHeight = group.Average(x => x.Extents3d.Height()).RoundInsidePercent(0.1);
                foreach (BlockToPlot br in group)
                {
                    if (sortedBr.Contains(br)) continue;
                    sortedBr.Add(br);
                    // The range starts as the seed's extents. Extents3d is a struct, so widening
                    // this copy leaves the seed's own Extents3d unchanged.
                    Extents3d rangeExt3d = br.Extents3d;
                    // In the first pass, a frame joins if its center Y lies inside the seed's Y
                    // range widened on each side by 10% of the average height, or if the seed's
                    // center lies inside the frame's widened range. For example, an average height
                    // of 100 and a seed spanning Y 0 to 100 accept centers from -10 to 110.
                    if (isRow)
                    {
                        //sắp theo hàng
                        IEnumerable<BlockToPlot> remainBrs = group.Except(sortedBr).Where(x => x.Extents3d.Center().Y.Inside(rangeExt3d.MinPoint.Y - 0.1 * BBHeight, rangeExt3d.MaxPoint.Y + 0.1 * BBHeight)
                        || rangeExt3d.Center().Y.Inside(x.Extents3d.MinPoint.Y - 0.1 * BBHeight, x.Extents3d.MaxPoint.Y + 0.1 * BBHeight)).ToList();
                        List<BlockToPlot> sameRow = new List<BlockToPlot>() { br };

                        // Each pass adds the new members, widens the range over them, and searches
                        // again using only the center test against the grown range, until a pass
                        // finds none. Every pass adds at least one frame, so the loop ends.
                        while (remainBrs.Any())
                        {
                            sameRow.Add(remainBrs);
                            sortedBr.Add(remainBrs);
                            foreach (BlockToPlot br__ in remainBrs) rangeExt3d.AddExtents(br__.Extents3d);
                            remainBrs = group.Except(sortedBr).Where(x => x.Extents3d.Center().Y.Inside(rangeExt3d.MinPoint.Y - 0.1 * BBHeight, rangeExt3d.MaxPoint.Y + 0.1 * BBHeight)).ToList();
                        }
                        // Members are sorted by left edge. PlotOrder is each member's index (0, 1,
                        // 2...), and every member gets the same RowCenterY, taken from the final
                        // range and passed through RoundPercent and then Round(5).
                        sameRow = sameRow.OrderBy(x => x.Extents3d.MinPoint.X).ToList();
                        foreach (BlockToPlot br_ in sameRow)
                        {
                            br_.PlotOrder = sameRow.IndexOf(br_);
                            br_.RowCenterY = rangeExt3d.MiddleCenter().Y.RoundPercent(0.1 * BBHeight).Round(5);
                        }
                    }
                    else
                    {
                        //sắp theo cột
                        IEnumerable<BlockToPlot> remainBrs = group.Except(sortedBr).Where(x => x.Extents3d.Center().X.Inside(rangeExt3d.MinPoint.X - 0.1 * BBWidth, rangeExt3d.MaxPoint.X + 0.1 * BBWidth)
                        || rangeExt3d.Center().X.Inside(x.Extents3d.MinPoint.X - 0.1 * BBWidth, x.Extents3d.MaxPoint.X + 0.1 * BBWidth)).ToList();
                        // Mirrors the row branch on X, using width-based tolerances.
                        List<BlockToPlot> sameColumn = new List<BlockToPlot>() { br };

                        while (remainBrs.Any())
                        {
                            sameColumn.Add(remainBrs);
                            sortedBr.Add(remainBrs);
                            foreach (BlockToPlot br__ in remainBrs) rangeExt3d.AddExtents(br__.Extents3d);
                            remainBrs = group.Except(sortedBr).Where(x => x.Extents3d.Center().X.Inside(rangeExt3d.MinPoint.X - 0.1 * BBWidth, rangeExt3d.MaxPoint.X + 0.1 * BBWidth)).ToList();
                        }
                        // Members are ordered top first by negated bottom edge and all share the
                        // ColumnCenterX of the final range.
                        sameColumn = sameColumn.OrderBy(x => -x.Extents3d.MinPoint.Y).ToList();
                        foreach (BlockToPlot br_ in sameColumn)
                        {
                            br_.PlotOrder = sameColumn.IndexOf(br_);
                            br_.ColumnCenterX = rangeExt3d.MiddleCenter().X.RoundPercent(0.1 * BBWidth).Round(5);
                        }
                    }
                }
            }
            // Returns the same list; callers ignore it and read the fields written onto the
            // frames.
            return brs;
        }
    }
}
