/*
 * Option sets for the plotting code. SortPlotOrderType names index Defs.SortPlotOrderName, which
 * SortPlotOrder matches against the saved SortMode string; L2R_T2B has no branch of its own there
 * and gets the default order. FindWhat and SelectObject are separate types from the AutoToc enums
 * of the same names.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Buffers;
using System.Windows;
using System.Windows.Controls;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using System.Windows.Forms;
using Autodesk.AutoCAD.Runtime;

namespace EVVEFEN
{
    internal enum D2PSavType
    {
        All,
        FileList,
        LayoutList
    }
    public enum FindWhat
    {
        FindAll,
        None,
        Layout,
        View,
        BlockInLayout,
        Files
    }
    public enum PlotWhat
    {
        Origin,
        New,
        Both,
        BothWithCompare
    }
    public enum SelectObject
    {
        Block,
        Polyline,
        All,
        Unknown,
        Layout,
        View,
        Extents
    }
    public enum SortPlotOrderType
    {
        Fence,
        LeftToRight,
        RightToLeft,
        TopToBottom,
        BottomToTop,
        L2R_T2B,
        Row,
        RowR,
        Column
    }
}
