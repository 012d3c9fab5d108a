/*
 * A single extension, SortPlotOrder, takes a list of frames, a layout name that defaults to empty
 * and a skip_fence flag, and returns a list. As written it returns null, so a caller must check
 * the result before using it.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.AutoCad.AcEntities;
using static lorlaVik.AutoCad.AcExceptionFilter;
using static lorlaVik.AutoCad.AcLayout;
using static lorlaVik.AutoCad.AcTransform;
using static lorlaVik.WinForm.Dialogs;
using static lorlaVik.Cl;

using static lorlaVik.AutoCad.AcRegAppTable;
using static lorlaVik.AutoCad.AcLayer;
using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.Controls;
using lorlaVik.WinForm;
using lorlaVik.Utilities;
using EVVEFEN;

namespace AutoToc;
internal static class SortPlotOrders
{
    public static List<BlockToPlot> SortPlotOrder(this List<BlockToPlot> brs, string LayoutName = "", bool skip_fence = false)
    {
        return null;
    }
}
