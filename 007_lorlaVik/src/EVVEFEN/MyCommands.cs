/*
 * Entry points for the plotting tool. PLA_SXCAD and TTBV_SXCAD use the Session flag, so they run
 * in the application context and not inside one document. sxCadPT and sxCadPB run in the current
 * document, and sxCadPB can also use the pick-first selection. The panel, palette set and plot
 * method are static and shared by all documents.
 */
using System.Windows;
using System.Windows.Controls;
using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.DatabaseServices.Filters;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Internal.PlotServices;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcDatabase;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcPlot;
using static lorlaVik.AutoCad.AcSqlTable;
using static lorlaVik.AutoCad.AcTransform;
using static lorlaVik.AutoCad.AcUI;
using static lorlaVik.AutoCad.AcValues;

using static lorlaVik.WinForm.Dialogs;

using static lorlaVik.Cl;

using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;
using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.WinForm;
using lorlaVik.Utilities;
using lorlaVik.AutoCad.Plotit;
using static lorlaVik.AutoCad.AcEditorSelection;
using AcCoreApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace EVVEFEN;
///<summary>
///Chung cho toàn bộ ứng dụng
///</summary>
public class MyCommands
{
    public static D2PMain _D2PMain;
    public static DPTPaletteSet _DPTPalette;

    public static PlotWhat PlotMethod;

    public static void Show_DPTPalette_PaletteSet()
    {
        return ;
    }

    [CommandMethod("PLA_SXCAD", CommandFlags.Session)]
    public static void cmdINnhanh()
    {
        return ;
    }

    [CommandMethod("TTBV_SXCAD", CommandFlags.Session)]
    public static void cmdDMBV()
    {
        return ;
    }

    /// <summary>
    /// As an instance command, this makes AutoCAD create one MyCommands object per document. The
    /// object has no fields of its own, so all state stays in the statics.
    /// </summary>
    [CommandMethod("sxCadPT", CommandFlags.Redraw)]
    public void cmdPDFPT() { }

    public static void PDFPT()
    {
		return ;
	}
    [CommandMethod("sxCadPB", CommandFlags.UsePickSet | CommandFlags.Redraw)]
    public void cmdPDFPB() { }
    public static void PDFPB()
    { }

    public static void cmd_List_All_Available_Plotstyles() { }

    public static PromptSelectionResult D2PPBids
    {
        get
        {
            return null;
        }
    }

    [CommandMethod("D2PRealBounds", CommandFlags.Redraw)]
    public void cmd_RealBounds() { }
    public void cmd_RealBounds1() { }


	#region
	/// <summary>
	/// The four arguments give the group, the global name, the localized name and the flags. Modal
	/// means the command cannot be started transparently while another command is running.
	/// </summary>
	[CommandMethod("MyGroup", "MyCommand", "MyCommandLocal", CommandFlags.Modal)]
	public void MyCommand()
	{ }


    #endregion
}
