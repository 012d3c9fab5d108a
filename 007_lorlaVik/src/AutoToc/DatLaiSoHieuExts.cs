/*
 * A single extension, SetOrders, acts on one WDRegion with an increase flag that defaults to true.
 * As written it returns without changing the region.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.WinForm.Dialogs;
using static lorlaVik.AutoCad.AcLayer;
using static lorlaVik.AutoCad.AcRegAppTable;
using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.Controls;
using lorlaVik.Utilities;
using static lorlaVik.AutoCad.TypedValues;

namespace AutoToc;
internal static class DatLaiSoHieuExts
{
    public static void SetOrders(this WDRegion rg, bool increase = true)
    {
        return ;
    }
}
