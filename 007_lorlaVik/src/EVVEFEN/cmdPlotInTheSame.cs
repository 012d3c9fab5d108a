/*
 * Plot-side versions of two lookups. GetLayouts takes a FindWhat, a database and an option to add
 * the model entry. GetFrame, unlike the AutoToc one, also takes a freezelayers list. As written,
 * GetLayouts returns null and GetFrame returns default(Extents3d). That default box has zero width
 * and height, so HasValue rejects it.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcDatabase;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.AutoCad.AcEntities;
using static lorlaVik.AutoCad.AcExceptionFilter;
using static lorlaVik.AutoCad.AcLayout;
using static lorlaVik.AutoCad.AcTransform;
using static lorlaVik.AutoCad.AcValues;
using static lorlaVik.AutoCad.AcTransaction;
using static lorlaVik.WinForm.Dialogs;
using static lorlaVik.Cl;
using static lorlaVik.AutoCad.AcRegAppTable;
using static lorlaVik.AutoCad.AcLayer;
using static lorlaVik.AutoCad.AcDataRecord;
using lorlaVik.AutoCad;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;


namespace EVVEFEN;
internal static class cmdPlotInTheSame
{
    public static List<BlockToPlot> GetLayouts(this FindWhat fw, Database db, bool addmodel = false)
    {
        return null;
    }

    public static Extents3d GetFrame(this Dictionary<string, Extents3d> frame_ext, Entity d, List<string> freezelayers)
    {
        return default;
    }
}
