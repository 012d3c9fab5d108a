/*
 * Shared constants for the table-of-contents tool: the application name and caption carrying the
 * Static_Values version, a layer name, dictionary and cell keys, and the display label for each
 * plot sort order. Vie tells whether the module sits in a folder named Viet.
 */
using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.Controls;
using lorlaVik.Utilities;
using Microsoft.Win32;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using static lorlaVik.AutoCad.AcCore;

using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocCollection;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcExceptionFilter;
using static lorlaVik.AutoCad.AcLayer;

using static lorlaVik.AutoCad.AcLayout;
using static lorlaVik.AutoCad.AcTable;
using static lorlaVik.AutoCad.AcDataRecord;

using static lorlaVik.AutoCad.AcMarkupTools;
using static lorlaVik.WinForm.Dialogs;

using AutoTOC = AutoToc._04.Palette._05.AutoToc.AutoTOC;

using Static_Values.__Static_Class;
namespace AutoToc;

internal static class Defs
{
	public static string kpath, AppName = $"lhAutoToc_R{Static_Values.Static_Values_Core.Version}";
	public static string Caption = $"Orrin's Auto TOC - R{Static_Values.Static_Values_Core.Version}";
	public const string Layer = "MIVELIA PTPB", DicName = "MIVELIA.PTPB", XCell = "MIVELIA.ATOC.Cell";
	public enum SortPlotOrderType
	{
		Fence, LeftToRight, RightToLeft, TopToBottom, BottomToTop, L2R_T2B, Row, Column
	}
	/// <summary>
	/// Row has the same label as L2R_T2B, and Column the same label as TopToBottom. A list filled
	/// from these values therefore shows each of those two labels twice.
	/// </summary>
	public static Dictionary<SortPlotOrderType, string> SortPlotOrderName = new()
	{
		[SortPlotOrderType.Fence] = "By Fence",
		[SortPlotOrderType.LeftToRight] = "L2R",
		[SortPlotOrderType.RightToLeft] = "R2L",
		[SortPlotOrderType.TopToBottom] = "By Column, T2B",
		[SortPlotOrderType.BottomToTop] = "By Column, B2T",
		[SortPlotOrderType.L2R_T2B] = "By Row, L2R, T2B",
		[SortPlotOrderType.Row] = "By Row, L2R, T2B",
		[SortPlotOrderType.Column] = "By Column, T2B",
	};
	/// <summary>
	/// Splits ModuleFilename on backslashes and compares the second-to-last part, which is the
	/// containing folder, case-sensitively with "Viet". For example, "...\Viet\x.dll" gives true. A
	/// name with no backslash leaves one part, so [^2] throws IndexOutOfRangeException.
	/// </summary>
	public static bool Vie() => mf.ModuleFilename.Split(@"\")[^2] == "Viet";
}
