/*
 * Public static selection state, including the BlockAll frame list and LayoutArranged, sits beside
 * extension methods that turn a FindWhat or SelectObject into frame lists and publish the current
 * selection. Every caller shares one copy of the fields, and they keep their values after a
 * command ends until some code resets them. As written, the methods return null, false or nothing.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using AcCoreApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcDatabase;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcDocEditorMd;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.AutoCad.AcExceptionFilter;
using static lorlaVik.AutoCad.AcLayout;
using static lorlaVik.AutoCad.AcLayer;
using static lorlaVik.AutoCad.AcEntities;
using static lorlaVik.AutoCad.AcRegAppTable;
using static lorlaVik.AutoCad.AcTransform;
using static lorlaVik.AutoCad.AcValues;
using static lorlaVik.AutoCad.AcTransaction;
using static lorlaVik.WinForm.Dialogs;
using static lorlaVik.Cl;
using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.Controls;
using lorlaVik.WinForm;
using lorlaVik.Utilities;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;

namespace EVVEFEN;
public static class CountingThePlotExtents
{
    public static string SelectedNames;
    public static string SelectedLayers;
    public static bool ContinueSelect;
    public static bool FistSelect;
    public static List<BlockToPlot> BlockAll;
    public static List<string> LayoutArranged;
    public static string GetToFile()
    {
        return null;
    }
    public static bool Eq(this BlockToPlot x, BlockToPlot B)
    {
        return default;
    }
    public static void PublishCurrent(this FindWhat fw, SelectObject sel = SelectObject.All)
    {
        return ;
    }

    public static List<string> GetLayoutArranged() { return null; }
    public static List<BlockToPlot> CountingPlotIntheSame(this FindWhat findWhat, SelectObject sel = SelectObject.All, bool skipfrence = false)
    {
        return null;
    }
    /// <summary>
    /// params ctabs must come last, so tab names given by position need btr, usinglast and
    /// skipfrence first, as in GetAllBlockOrPolyline(sel, true, false, false, "A1"). With only sel
    /// and btr, ctabs is an empty array.
    /// </summary>
    public static List<BlockToPlot> GetAllBlockOrPolyline(this SelectObject sel, bool btr, bool usinglast = false, bool skipfrence = false, params string[] ctabs)
    {
        return null;
    }
}
