/*
 * Extension methods that each take a list of plot frames and return a list: RemoveRegion, and
 * ConfirmRegion with bool options single (default true) and msg (default false). As written both
 * return null, so a caller that chains them gets null instead of the input list.
 */
using Autodesk.AutoCAD.DatabaseServices;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcDatabase;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.AutoCad.AcEntities;
using static lorlaVik.AutoCad.AcExceptionFilter;
using static lorlaVik.AutoCad.AcLayout;

using static lorlaVik.AutoCad.AcRegAppTable;
using static lorlaVik.AutoCad.AcLayer;
using static lorlaVik.AutoCad.AcDataRecord;
using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.Controls;
using static lorlaVik.WinForm.Dialogs;

using lorlaVik.WinForm;
using Autodesk.AutoCAD.Geometry;
using static lorlaVik.AutoCad.AcMarkupTools;
using lorlaVik.Utilities;
using EVVEFEN;

namespace AutoToc;
internal static class ConfirmRegions
{
	public static List<BlockToPlot> RemoveRegion(this List<BlockToPlot> bls)
	{
		return null;
	}
	public static List<BlockToPlot> ConfirmRegion(this List<BlockToPlot> bls, bool single = true, bool msg = false)
	{
		return null;
	}
}
