/*
 * WPF panel for plot settings. D2PMain keeps the combobox and text-box controls for plot device,
 * canonical media, plot style, scale, centring, count, sort mode, and last block and layer. IO
 * adds save and open handlers as extensions on the panel. D2PSave stores the same settings next to
 * the frame list, so they can be written out and read back.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using lorlaVik.WinForm;
using Microsoft.Win32;
using System.Collections.Generic;
using System.Windows.Controls;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcDatabase;
using static lorlaVik.AutoCad.AcDataRecord;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.AutoCad.AcEntities;
using static lorlaVik.AutoCad.AcExceptionFilter;
using static lorlaVik.AutoCad.AcLayer;
using static lorlaVik.AutoCad.Markups;
using static lorlaVik.AutoCad.TypedValues;
using static lorlaVik.WinForm.Dialogs;
using static lorlaVik.WinForm.TxtWithColor;
using LH = lorlaVik.Controls.Converters;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;
using static lorlaVik.LHDebug;
namespace EVVEFEN;

/// <summary>
/// Interaction logic for D2PMain.xaml
/// </summary>
public partial class D2PMain : UserControl
{
    public static string kpath;

    public Dictionary<string, Control> OutputPros;
    public DarkCombobox OverWrite;
    public DarkCombobox PlotConfigName;
    public DarkCombobox CanonMediaName;
    public DarkCombobox PlotSytle;
    public DarkCombobox ScaleFactor;
    public DarkCombobox PlotCentered;
    public TextBoxWithGetDist NumberPlot;
    public DarkCombobox SortMode;
    public TextBoxWithGetDist LastBlock;
    public TextBoxWithGetDist LastLayer;
    public bool Freeze;
    public bool vie;
    public List<string> PlotCenteredList;
    #region Methods
    public static string GetBlock(bool vie = false)
    {
        return null;
    }
    public static string GetRealName(ObjectId id) { return ""; }
    public void LoadPlotTypes(bool layout = true, bool file = true)
    {
        return ;
    }

    public void Load_Save_Files(StackPanel goals)
    {
		return ;
	}
    #endregion
}
public static class IO
{
    public static void bSaveFile_Click(this D2PMain d2p, bool full) { }
    public static void bOpenFile_Click(this D2PMain d2p, bool full) { }
}
/// <summary>
/// Property names match the D2PMain controls. OverWrite is stored as a bool although its control is
/// a combobox, and NumberPlot, LastBlock and LastLayer are strings taken from distance text boxes.
/// </summary>
public class D2PSave
{
    public List<BlockToPlot> FileList { get; set; }
    public bool PlotModel { get; set; }
    public bool PlotLayout { get; set; }
    public string FilePath { get; set; }
    public bool OverWrite { get; set; }
    public string PlotConfigName { get; set; }
    public string CanonMediaName { get; set; }
    public string PlotSytle { get; set; }
    public string ScaleFactor { get; set; }
    public string PlotCentered { get; set; }
    public string NumberPlot { get; set; }
    public string SortMode { get; set; }
    public string LastBlock { get; set; }
    public string LastLayer { get; set; }
}
