/*
 * Extensions over frame lists for publishing. BatchPublish takes an output name, a save file and
 * an other-file flag and reports a bool. GroupByRotate splits the frames into a list of lists. As
 * written they return false and null.
 */
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Geometry;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcPlot;
using static lorlaVik.AutoCad.AcTransform;
using static lorlaVik.WinForm.Dialogs;

using static lorlaVik.Cl;
using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.WinForm;
using lorlaVik.Utilities;
using lorlaVik.AutoCad.Plotit;

using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;
using Path = System.IO.Path;
using Autodesk.AutoCAD.ApplicationServices;

namespace EVVEFEN;
public static class PUBEXCUTE
{
    public static bool BatchPublish(this List<BlockToPlot> blocks, string tofile, string filesave, bool otherfile)
    {
        return default;
    }

    public static List<List<BlockToPlot>> GroupByRotate(this List<BlockToPlot> blocks)
    {
		return null ;
	}
}
