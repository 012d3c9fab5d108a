/*
 * Registers the AutoCAD commands GKMARKUP, ATRS, ATSV, ATCN and ATDR, each with the Redraw flag,
 * next to static helpers. The palette, the current WDSave and the current frame list are static
 * fields. One copy of them therefore serves every open drawing and lasts from one command to the
 * next.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using AutoCAD_Tools.TAB06_AutoToc;
using EVVEFEN;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using lorlaVik.WinForm;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcCustomEntities;
using static lorlaVik.AutoCad.AcDataRecord;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;

namespace AutoToc;
///<summary>
///Chung cho toàn bộ ứng dụng
///</summary>
public class MyCommands
{
    public static AutoTOC _AutoTOC;
    public static WDSave CurrentWDS;
    public static List<BlockToPlot> CurrentBLS;

    [CommandMethod("GKMARKUP", CommandFlags.Redraw)]
    public static void cmd_AT_Markup() { }
    public static void UpdateIfYouCan() { }

    /// <summary>
    /// Because this command method is an instance method, AutoCAD creates one MyCommands object per
    /// document. The state it reaches is still the shared statics above.
    /// </summary>
    [CommandMethod("ATRS", CommandFlags.Redraw)]
    public void cmd_AT_Reset() { }
    public static void GKAT_Reset() { }

    [CommandMethod("ATSV", CommandFlags.Redraw)]
    public void cmd_AT_Save() { }
    public static void GKAT_Save(bool mess = false) { }


    [CommandMethod("ATCN", CommandFlags.Redraw)]
    public static void cmd_ATCN() { }

	public static bool InitCurrentBLSthenMarkup(bool forceNewBlock = true)
	{
		return false ;
	}
	public static void ReDefine(WDRegion rg, string type = "")
	{
		return ;
	}

	public static void SetMainKey(WDRegion rg, bool ismain)
	{
		return ;
	}

	[CommandMethod("ATDR", CommandFlags.Redraw)]
	public static void GKATDR() { }
	public void WD_Insert_Region() { }
}
