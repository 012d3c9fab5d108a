/*
 * Two builders for a drawing table. CreateRealTable returns a Table, and CreateTable returns a
 * DBObjectCollection. Both take parallel row lists of plain text, field text and object ids, plus
 * a header row, a title, a key path and a flag for using fields. As written both return null.
 */
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using AcColors = Autodesk.AutoCAD.Colors;
using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.AutoCad.AcDbEntities;
using static lorlaVik.AutoCad.AcLayer;
using static lorlaVik.AutoCad.AcEntities;
using static lorlaVik.AutoCad.AcDataRecord;
using static lorlaVik.AutoCad.AcValues;
using static lorlaVik.AutoCad.AcRegAppTable;

using static lorlaVik.AutoCad.AcMarkup;
using static lorlaVik.AutoCad.AcColors;
using lorlaVik.AutoCad;

namespace AutoToc;

internal static class CreateTableExts
{
    

    public static Table CreateRealTable(Point3d pt, bool usefield, List<List<string>> contents, List<List<string>> fcontents, List<List<ObjectId>> idss, List<string> header, string title, string kpath)
    {
        return null;
    }

    /// <summary>
    /// rheight is passed by ref, so the caller's variable must be assigned before the call. As
    /// written it comes back unchanged.
    /// </summary>
    public static DBObjectCollection CreateTable(Point3d pt, bool usefield, List<List<string>> _contents, List<List<string>> _fcontents, List<List<ObjectId>> idss, List<string> header, string title, string keypath, ref double rheight, bool stt = true)
    {
        return null;
    }
}
