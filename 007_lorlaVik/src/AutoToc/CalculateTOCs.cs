/*
 * Extension methods that build a table of contents from a list of plot frames (BlockToPlot) and
 * read block attributes. The two CalculateTOC overloads take the frames together with a WDSave of
 * region settings. As written, SortByMainkeyFirst and Attribute both hand back null, so callers
 * need a null check.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using EVVEFEN;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using lorlaVik.Utilities;
using lorlaVik.WinForm;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcCustomEntities;
using static lorlaVik.AutoCad.AcDataRecord;
using static lorlaVik.AutoCad.AcDatabase;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.AutoCad.AcEntities;
using static lorlaVik.AutoCad.AcExceptionFilter;
using static lorlaVik.AutoCad.AcLayer;
using static lorlaVik.AutoCad.AcLayout;
using static lorlaVik.WinForm.Dialogs;
using static lorlaVik.Cl;
namespace AutoToc;
internal static class CalculateTOCs
{
	/// <summary>
	/// A call on a List with one or two arguments binds here. A call that also passes the entity
	/// and id pairs binds to the IEnumerable overload below.
	/// </summary>
	public static void CalculateTOC(this List<BlockToPlot> bls, WDSave CurrentWDS = null)
    {
        return ;
	}

    public static List<BlockToPlot> SortByMainkeyFirst(this List<BlockToPlot> _CurrentBLS) { return null; }
    public static void CalculateTOC(this IEnumerable<BlockToPlot> bls, List<(Entity, ObjectId)> txtalls, WDSave CurrentWDS)
    {
        return ;
	}
    public static string Attribute(this BlockReference br, string tag, ref ObjectId atrid)
    {
        return null;
    }
}
