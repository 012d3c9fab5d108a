/*
 * Holds the shared names, the registry key path and the display labels for the TOC commands. The
 * sort-order labels are chosen once, by the vie flag, when the class is first initialised.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using Microsoft.Win32;
using Newtonsoft.Json;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

using AcAp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using AcDb = Autodesk.AutoCAD.DatabaseServices;
using AcEd = Autodesk.AutoCAD.EditorInput;
using ComboBox = System.Windows.Controls.ComboBox;
using MessageBox = System.Windows.MessageBox;

namespace AutoToc;
internal static class Defs
{
    public const string Layer = "MIVELIA PTPB";
    public const string DicName = "MIVELIA.PTPB";
    public const string XCell = "MIVELIA.ATOC.Cell";

    /// <summary>
    /// Reads the "Language" registry value; a missing value counts as "VNI", which returns true.
    /// </summary>
    public static bool Vie() { return Regs.Get(kpath, "Language", "VNI") == "VNI"; }
    public static string kpath = @"sxCAD\EVVEFEN\TOC";
    public static string AppName = "EVVEFEN";
    public static string Caption = "DANH MỤC BẢN VẼ - sxCAD";

    internal static bool vie = true;
    /// <summary>
    /// vie is declared earlier, so it is already true when these labels are built. Changing vie
    /// later does not rebuild them.
    /// </summary>
    public static Dictionary<SortPlotOrderType, string> SortPlotOrderName = new()
    {
        { SortPlotOrderType.Row, vie ? "Hàng" : "Row" },
        { SortPlotOrderType.Column, vie ? "Cột" : "Column" },
        { SortPlotOrderType.L2R_T2B, vie ? "T => P, T => D" : "L to R, T to B" },
        { SortPlotOrderType.LeftToRight, vie ? "Trái sang Phải" : "Left To Right" },
        { SortPlotOrderType.RightToLeft, vie ? "Phải sang Trái" : "Right To Left" },
        { SortPlotOrderType.TopToBottom, vie ? "Trên xuống Dưới" : "Top To Bottom" },
        { SortPlotOrderType.BottomToTop, vie ? "Dưới lên Trên" : "Bottom To Top" },
        { SortPlotOrderType.Fence, vie ? "Theo tuyến" : "Fence" },
    };

    /// <summary>
    /// Ways of ordering sheets or plot areas when listing them.
    /// </summary>
    public enum SortPlotOrderType
    {
        Fence, LeftToRight, RightToLeft, TopToBottom, BottomToTop, L2R_T2B, Row, Column
    }
}
