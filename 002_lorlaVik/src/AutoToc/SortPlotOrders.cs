/*
 * Orders a list of blocks for plotting according to a sort mode read from the registry. Every mode
 * first orders by FilePath, with null treated as empty, and then by TabOrder, so sheets from one
 * file and tab stay together before any geometric key is applied. Position keys are coarsened with
 * tolerances of one tenth of the average block width or height. Row and Column modes first run
 * CalculatePlotOrder, which writes PlotOrder and RowCenterY or ColumnCenterX onto the items, and
 * the final sort then reads those fields. Fence mode keeps only blocks crossed by a polyline taken
 * from the editor.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.BaseObject;

using System.Collections.Generic;
using System.Linq;

namespace AutoToc;

internal static class SortPlotOrders
{

    public static List<BlockToPlot> SortPlotOrder(this List<BlockToPlot> brs, string LayoutName = "", bool skip_fence = false)
    {
        // A null list yields a new empty list, while zero or one item returns the same list
        // unchanged.
        if (brs == null || !brs.Any() || brs.Count == 1) return brs ?? [];
        // The averages scale every tolerance below; with an average width of 400, X keys are
        // passed through RoundPercent with 40, and band windows are widened by 40.
        double xExtents3dWidth = brs.Average(x => x.Extents3d.Width()).RoundInsidePercent(0.1);
        double xExtents3dHeight = brs.Average(x => x.Extents3d.Height()).RoundInsidePercent(0.1);
        // Reads the "SortMode" value under Defs.kpath, defaulting to the value of the first entry
        // in Defs.SortPlotOrderName; an unrecognised value ends at the default sort at the bottom.
        string sortType = lorlaVik.Regs.Get(Defs.kpath, "SortMode", Defs.SortPlotOrderName.FirstOrDefault().Value);
        
        lorlaVik.AutoCad.EDs.Princ("\n\nSortPlotOrder: sorttype=" + sortType);

        Editor ed = lorlaVik.AutoCad.EDs.ED()!;

        if (sortType == Defs.SortPlotOrderName[Defs.SortPlotOrderType.Fence] && !skip_fence)
        {
            LayoutManager layoutManager = LayoutManager.Current;

            // Switches to the named layout before picking points, and only when a name is given
            // that differs from the current layout.
            if (LayoutName != null && LayoutName != "" && LayoutManager.Current.CurrentLayout != LayoutName) LayoutManager.Current.CurrentLayout = LayoutName;

            lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + Defs.SortPlotOrderType.Fence.ToString());

            var pts = ed.GetPolylinePTS(false);
            if (pts.Count > 1)
            {
                double distA = pts[0].Dist2d(pts[pts.Count - 1]);
                bool isClosed = distA.Eq(0, 0.1);
                // With more than two points, a last point within 0.1 of the first is dropped so
                // the closing vertex is not doubled.
                if (pts.Count > 2 && pts[0].Dist2d(pts[pts.Count - 1]).Eq(0, 0.1)) pts.RemoveAt(pts.Count - 1);
                var pl = pts.FromVertexs(false);
                if (pl != null)
                {
                    var _3ds = pl.ToLn3dList();
                    lorlaVik.AutoCad.EDs.Princ("pl: ");
                    lorlaVik.AutoCad.EDs.Princ(pl.Coordinates());
                    // Blocks whose extents do not cross any polyline segment are left out of the
                    // result; the rest are ordered by distance along the polyline to the point
                    // nearest each block's middle centre. With fewer than two points or no
                    // polyline, control falls to the default sort.
                    return [.. brs.Where(x => new lorlaVik.AutoCad.BaseObject.Ex3d(x.Extents3d).CrossP(_3ds, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands))
                          .OrderBy(x => x.FilePath ?? "")
                          .ThenBy(x => x.TabOrder)
                          .ThenBy(x => pl.GetDistAtPoint(x.Extents3d.MiddleCenter().GetClosestPointTo(pl, true)))];
                }
            }
        }
        else if (sortType == Defs.SortPlotOrderName[Defs.SortPlotOrderType.Row])
        {
            lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + Defs.SortPlotOrderType.Row.ToString());

            // The returned list is discarded because CalculatePlotOrder sets fields on the block
            // objects themselves; sorting by X first makes each band start from its leftmost
            // block.
            brs.OrderBy(x => x.Extents3d.MinPoint.X.RoundPercent(0.1 * xExtents3dWidth)).ToList().CalculatePlotOrder(true, xExtents3dWidth, xExtents3dHeight);

            return [.. brs.OrderBy(x => x.FilePath ?? "")
                           .ThenBy(x => x.TabOrder)
                           .ThenBy(x => -x.RowCenterY)
                           .ThenBy(x => x.PlotOrder)];
        }
        else if (sortType == Defs.SortPlotOrderName[Defs.SortPlotOrderType.Column])
        {
            lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + Defs.SortPlotOrderType.Column.ToString());

            // Pre-sorted by descending top Y so each column's seed is its highest block.
            brs.OrderBy(x => -x.Extents3d.MaxPoint.Y.RoundPercent(0.1 * xExtents3dHeight)).ToList().CalculatePlotOrder(false, xExtents3dWidth, xExtents3dHeight);

            return
                [
                .. brs
                .OrderBy(x => x.FilePath ?? "")
                .ThenBy(x => x.TabOrder)
                .ThenBy(x => x.ColumnCenterX)
                .ThenBy(x => x.PlotOrder)
                ];
        }
        else if (sortType == Defs.SortPlotOrderName[Defs.SortPlotOrderType.RightToLeft])
        {
            lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + Defs.SortPlotOrderType.RightToLeft.ToString());
            return
                [
                .. brs
                .OrderBy(x => x.FilePath ?? "")
                .ThenBy(x => x.TabOrder)
                .ThenBy(x => -x.Extents3d.MinPoint.X.RoundPercent(0.1 * xExtents3dWidth))
                ];
        }
        else if (sortType == Defs.SortPlotOrderName[Defs.SortPlotOrderType.LeftToRight])
        {
            lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + Defs.SortPlotOrderType.LeftToRight.ToString());
            return
                [
                .. brs
                .OrderBy(x => x.FilePath ?? "")
                .ThenBy(x => x.TabOrder)
                .ThenBy(x => x.Extents3d.MinPoint.X.RoundPercent(0.1 * xExtents3dWidth))
                .ThenBy(x => -x.Extents3d.MinPoint.Y.RoundPercent(0.1 * xExtents3dHeight))
                ];
        }
        else if (sortType == Defs.SortPlotOrderName[Defs.SortPlotOrderType.TopToBottom])
        {
            lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + Defs.SortPlotOrderType.TopToBottom.ToString());
            return
                [
                .. brs
               .OrderBy(x => x.FilePath ?? "")
               .ThenBy(x => x.TabOrder)
               .ThenBy(x => -x.Extents3d.MinPoint.Y.RoundPercent(0.1 * xExtents3dHeight))
                ];
        }
        else if (sortType == Defs.SortPlotOrderName[Defs.SortPlotOrderType.BottomToTop])
        {
            lorlaVik.AutoCad.EDs.Princ("SortPlotOrder: Type=" + Defs.SortPlotOrderType.BottomToTop.ToString());
            return
                [
                .. brs
                .OrderBy(x => x.FilePath ?? "")
                .ThenBy(x => x.TabOrder)
                .ThenBy(x => x.Extents3d.MinPoint.Y.RoundPercent(0.1 * xExtents3dHeight))
                ];

        }
        // Default order, top to bottom and then left to right; also used when skip_fence is set in
        // Fence mode or when the fence yields no polyline.
        return [.. brs
                .OrderBy(x => x.FilePath ?? "")
                .ThenBy(x => x.TabOrder)
                .ThenBy(x => -x.Extents3d.MinPoint.Y.RoundPercent(0.1 * xExtents3dHeight))
                .ThenBy(x => x.Extents3d.MinPoint.X.RoundPercent(0.1 * xExtents3dWidth))];
    }

    /// <summary>
    /// Splits each FilePath and TabOrder group into bands. The first unplaced block seeds a band,
    /// and any remaining block whose centre lies inside the band's range widened by 10% of the
    /// average size joins it. The range then grows to cover the new members, and the search repeats
    /// until no block joins. Members get their sorted index as PlotOrder and the band's middle as
    /// RowCenterY or ColumnCenterX. The list is returned in its input order.
    /// </summary>
    private static List<BlockToPlot> CalculatePlotOrder(this List<BlockToPlot> brs, bool isRow, double xExtents3dWidth, double xExtents3dHeight)
    {
        List<BlockToPlot> brs_newOrder = [];
        // A null FilePath concatenates as empty, so the key is just the TabOrder text.
        foreach (var group in brs.GroupBy(x => x.FilePath + x.TabOrder))
            foreach (var b1 in group)
            {
                // Blocks already pulled into an earlier band are not used as new seeds.
                if (brs_newOrder.Contains(b1)) continue;
                brs_newOrder.Add(b1);
                var extents = b1.Extents3d;

                if (isRow)
                {
                    // Example with an average height of 100 and a seed spanning Y 0 to 50: the
                    // window is -10 to 60, so a block centred at 55 joins; if its top is at 80,
                    // the next pass searches -10 to 90.
                    var ns = group.Except(brs_newOrder).Where(x => x.Extents3d.Center().Y.Inside(extents.MinPoint.Y - 0.1 * xExtents3dHeight, extents.MaxPoint.Y + 0.1 * xExtents3dHeight)).ToList();

                    var nb = b1.ConvertToList();

                    while (ns.Any())
                    {
                        nb.Add(ns);
                        brs_newOrder.Add(ns);
                        foreach (var b2 in ns) extents.AddExtents(b2.Extents3d);
                        ns = group.Except(brs_newOrder).Where(x => x.Extents3d.Center().Y.Inside(extents.MinPoint.Y - 0.1 * xExtents3dHeight, extents.MaxPoint.Y + 0.1 * xExtents3dHeight)).ToList();
                    }
                    // A finer 5% width tolerance orders the band left to right, and blocks at the
                    // same X go top first.
                    nb = [.. nb.OrderBy(x => x.Extents3d.MinPoint.X.RoundPercent(0.05 * xExtents3dWidth).Round(5))
                               .ThenBy(x => -x.Extents3d.MinPoint.Y.Round(5))]; // ROZDIL HORIZONTAL
                    foreach (var b2 in nb)
                    {
                        b2.PlotOrder = nb.IndexOf(b2);
                        b2.RowCenterY = extents.MiddleCenter().Y.RoundPercent(0.1 * xExtents3dHeight).Round(5);
                    }
                }
                else
                {
                    // Mirrors the row case on X, growing vertical bands.
                    var ns = group.Except(brs_newOrder).Where(x => x.Extents3d.Center().X.Inside(extents.MinPoint.X - 0.1 * xExtents3dWidth, extents.MaxPoint.X + 0.1 * xExtents3dWidth)).ToList();

                    var nb = b1.ConvertToList();

                    while (ns.Any())
                    {
                        nb.Add(ns);
                        brs_newOrder.Add(ns);
                        foreach (var b2 in ns) extents.AddExtents(b2.Extents3d);
                        ns = group.Except(brs_newOrder).Where(x => x.Extents3d.Center().X.Inside(extents.MinPoint.X - 0.1 * xExtents3dWidth, extents.MaxPoint.X + 0.1 * xExtents3dWidth)).ToList();
                    }
                    // Orders the column top to bottom with a 5% height tolerance, then by left
                    // edge.
                    nb = [.. nb.OrderBy(x => -x.Extents3d.MinPoint.Y.RoundPercent(0.05 * xExtents3dHeight).Round(5))
                               .ThenBy(x => x.Extents3d.MinPoint.X.Round(5))]; // ROZDIL VERTICAL
                    foreach (var b2 in nb)
                    {
                        b2.PlotOrder = nb.IndexOf(b2);
                        b2.ColumnCenterX = extents.MiddleCenter().X.RoundPercent(0.1 * xExtents3dWidth).Round(5);
                    }
                }
            }
        return brs;
    }
}
