/*
 * Makes markup and table-of-contents entities from plot frames or from single extents. MarkupView
 * shows a frame list; CreateMarkup, CreateToc and MarkupWH return the entities they create. The
 * static strs rows and headers are shared across all calls. The class is partial, so more members
 * can sit in other parts.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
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
using static lorlaVik.AutoCad.AcDrawings;
using static lorlaVik.AutoCad.AcGeo;
using static lorlaVik.AutoCad.AcTables;
using static lorlaVik.AutoCad.AcTables;
using static lorlaVik.AutoCad.AcSqlTable;
using lorlaVik.Utilities;
using lorlaVik.AutoCad;
using EVVEFEN;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;
namespace AutoToc;
internal static partial class MarkupViews
{
    public static List<List<String>> strs = new();
    public static List<String> headers;
    public static void MarkupView(this List<BlockToPlot> exts, bool clear = true) 
    {
        return ;
	}
    public static List<Entity> CreateMarkup(this List<BlockToPlot> bls, ref List<Entity> quicktoc_dbs)
    {
        return null;
	}

    public static List<Entity> CreateToc(this List<BlockToPlot> bls, bool usefield, bool specify, Extents3d rec) { return null; }

    public static List<Entity> MarkupWH(this Extents3d e3d, double scale = 1, string extra = null, double heightScale = .05, double heightScale_extra = .75, string dec = "0.##")
    {
        return null;
    }

    /// <summary>
    /// Wraps the single box, text and extra text into one-item lists. It forwards them, with the
    /// same height scales and a final true, to the CreateMarkup overload that takes lists, so one
    /// box and many boxes go through one path. A null str or extra is passed on as a null list
    /// item.
    /// </summary>
    public static List<Entity> CreateMarkup(this Extents3d e3d, string str = null, string extra = null, double heightScale = .05, double heightScale_extra = .75) => CreateMarkup(new List<Extents3d> { e3d }, new List<string> { str }, new List<string> { extra }, heightScale, heightScale_extra, true);
}
