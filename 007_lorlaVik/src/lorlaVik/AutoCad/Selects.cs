/*
 * Wraps AutoCAD selection prompts for commands. Select asks for a selection style built from the
 * string entries of its params array and dispatches to crossing window, polygon, all, single or
 * window selection. Every style passes the same params on to EXFILT.X to build the filter. Window
 * and polygon input both end in SelectCrossingWindow over the bounding box of the picked points.
 * Around the prompts the SKIPOFFLAYER process environment variable is set, then cleared to an
 * empty string.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.Basic;
using static lorlaVik.Basic.PromptExtensions;

namespace lorlaVik.AutoCad;

public static class Selects
{
    /// <summary>
    /// The string entries of pairs are both the offered choices and the markers that enable each
    /// style.
    /// </summary>
    public static List<ObjectId> Select(this Editor ed, params object[] pairs)
    {
        var opt = GetOption("Select Type", pairs.OfType<string>().ToList());

        bool isCrossWindow = pairs.Any(p => p.ToString() == TextString.CrossWindow);
        bool isCrossPolygon = pairs.Any(p => p.ToString() == TextString.CrossPolygon);
        bool isAll = pairs.Any(p => p.ToString() == TextString.All);
        bool isSinlge = pairs.Any(p => p.ToString() == TextString.Sinlge);
        bool iswindow = pairs.Any(p => p.ToString() == TextString.Window);
        bool ispolygon = pairs.Any(p => p.ToString() == TextString.Polygon);

        // An empty answer falls back in order CrossWindow, CrossPolygon, All, Sinlge, with later
        // matches overriding. Sinlge therefore wins when several are offered.
        if (opt == "")
        {
            if (isCrossWindow) opt = TextString.CrossWindow;
            if (isCrossPolygon) opt = TextString.CrossPolygon;
            if (isAll) opt = TextString.All;
            if (isSinlge) opt = TextString.Sinlge;
        }

        // A style that was chosen but not offered in pairs is cleared, so the window and polygon
        // checks below can take over.
        if (opt == TextString.CrossWindow && !isCrossWindow)
            opt = "";
        if (opt == TextString.CrossPolygon && !isCrossPolygon)
            opt = "";
        if (opt == TextString.All && !isAll)
            opt = "";
        if (opt == TextString.Sinlge && !isSinlge)
            opt = "";

        // If opt is still empty, Window is taken when offered. Polygon is considered only if opt
        // is still empty afterwards, so Window wins when both are offered.
        if (opt == "" || opt == TextString.Window)
            if (iswindow) opt = TextString.Window;

        if (opt == "" || opt == TextString.Polygon)
            if (ispolygon) opt = TextString.Polygon;

        if (opt == TextString.CrossWindow)
        {
            var p1 = ed.GetPoint("Select first corner").Value;
            var p2 = ed.GetCorner("Select next corner", p1).Value;
            return ed.SelectCrossingWindow(p1, p2, pairs);
        }
        if (opt == TextString.CrossPolygon)
            return ed.SelectCrossingPolygon(ed.GetPoints("click then press enter"),pairs);
        if (opt == TextString.All)
            return ed.SelectAll<Entity>(predicate: null, pairs);
        if (opt == TextString.Sinlge)
            return SelectSingle(new SelectionFilter(EXFILT.X(TextString.Sinlge, pairs))).Cast<ObjectId>().ToList();

        // Window goes down the same crossing path as CrossWindow.
        if (opt == TextString.Window)
        {
            var p1 = ed.GetPoint("Select first corner").Value;
            var p2 = ed.GetCorner("Select next corner", p1).Value;
            return ed.SelectCrossingWindow(p1, p2, pairs);
        }
        if (opt == TextString.Polygon)
            return ed.SelectCrossingPolygon(ed.GetPoints("Click points then press enter"), pairs);

        return [];
    }

    /// <summary>
    /// Sinlge returns the first id of a filtered selection, or ObjectId.Null when nothing is
    /// chosen. Pick hands the string entries to GetId. Any other answer gives ObjectId.Null.
    /// </summary>
    public static ObjectId SelectSingle(this Editor ed, params object[] pairs)
    {
        var opt = GetOption("Select Type", [TextString.Sinlge,TextString.Pick]);

        if (opt == TextString.Sinlge)
        {
            var ids = SelectSingle(new SelectionFilter(EXFILT.X(TextString.Sinlge, pairs)));
            return ids.Count > 0 ? ids[0] : ObjectId.Null;
        }
        
        if (opt == TextString.Pick)  
            return ed.GetId(pairs.OfType<string>().ToArray());
        return ObjectId.Null;
    }

    public static List<ObjectId> SelectAll(this Editor ed,params object[] pairs)
        => ed.SelectAll<Entity>(predicate:null ,pairs);
    /// <summary>
    /// The two corners become a two-point collection whose extents define the window.
    /// </summary>
    public static List<ObjectId> SelectCrossingWindow(this Editor ed, Point3d p1, Point3d p2, params object[] pairs)
        => ed.SelectCrossingPolygon(new Point3dCollection { p1, p2 }, pairs);
    /// <summary>
    /// A polygon is reduced to the bounding box of its points, so anything crossing that rectangle
    /// is selected.
    /// </summary>
    public static List<ObjectId> SelectCrossingPolygon(this Editor ed, Point3dCollection pts, params object[] pairs)
        => ed.SelectCrossingPolygon(pts.ToList().GetExtents(), pairs);
    public static List<ObjectId> SelectCrossingPolygon(this Editor ed, Extents3d eds, params object[] pairs)
    {
        var newpairs = pairs.ToList();
        newpairs.Insert(0, TextString.CrossWindow);

        var sf = new SelectionFilter(EXFILT.X(TextString.CrossWindow, newpairs));
        // This is a process environment variable, not an AutoCAD system variable, and it is reset
        // right after the prompt.
        Environment.SetEnvironmentVariable("SKIPOFFLAYER", "+,+| Selected/From CrossingPolygon");
        PromptSelectionResult res = ed.SelectCrossingWindow(eds.MinPoint, eds.MaxPoint, sf);
        Environment.SetEnvironmentVariable("SKIPOFFLAYER", "");
        if (res.Status != PromptStatus.OK) return [];

        if (res.Value.Count == 1) return [res.Value.GetObjectIds()[0]];

        return res.Value.GetObjectIds().ToList();
    }

    /// <summary>
    /// The ids from the filtered selection are opened with GetObject, which needs an active
    /// transaction, and are then kept only if they are a T that passes the predicate.
    /// </summary>
    public static List<ObjectId> SelectAll<T>(this Editor ed, Func<T, bool>? predicate, params object[] pairs)
        where T : Entity
    {
        var _ss = ed.SSGet(EXFILT.X(TextString.All, pairs));
        if(_ss!= null && _ss.Count > 0)
            return _ss.GetObjectIds().Where(id=>{ 
                var o = id.GetObject(OpenMode.ForRead);
                return o is T t && (predicate == null || predicate(t));
            }).ToList();
        return [];
    }

    public static List<ObjectId> Select<T>(this Editor ed, Func<T, bool>? predicate, params object[] pairs)
        where T : Entity
    {
        var _ss = ed.SSGet(EXFILT.X(TextString.All, pairs));
        if (_ss == null || _ss.Count == 0) return [];
        ObjectId[] idArray = _ss.GetObjectIds();

        var noLayerNameID = new List<ObjectId>();
        for (int i = 0; i < idArray.Length; i++)
            if (idArray[i].getobject().ObjectId.ObjectClass.DxfName == "LINE")
                noLayerNameID.Add(idArray[i]);

        if (noLayerNameID.Count > 0)
        {
            string KeepOut = "Keep Selected Out";
            string KeepIn = "Keep Selected In";
            PromptKeywordOptions pko;

            pko = new PromptKeywordOptions("   " + KeepIn + "[I]/" + KeepOut + "[O]:");
            pko.Keywords.Add("I");
            pko.Keywords.Add("O");
            pko.Keywords.Default = "O";
            PromptResult pkr = ed.GetKeywords(pko);
            if (pkr.Status == PromptStatus.OK)
            {
                if (pkr.StringResult == "O")
                    idArray = idArray.Except(noLayerNameID).ToArray();
            }
            else
                return [];
        }

        return idArray.Where(id =>
        {
            var o = id.GetObject(OpenMode.ForRead);
            return o is T t && (predicate == null || predicate(t));
        }).ToList();
    }
        
    public static ObjectIdCollection SelectSkipOfflayer(this Editor ed, params object[] pairs) 
        => SelectSingle(new SelectionFilter(EXFILT.X(TextString.CrossWindow, pairs)));
    /// <summary>
    /// A null selection result gives no ids. With ejectOffLayer false, the id array is returned as
    /// soon as the loop sees its first item; otherwise the ids are copied one by one. Either way
    /// the result holds every selected id.
    /// </summary>
    public static ObjectIdCollection SelectSingle(SelectionFilter sf, bool ejectOffLayer = true)
    {
        Environment.SetEnvironmentVariable("SKIPOFFLAYER", "+,+| Selected/From EditorExtensions");
        PromptSelectionResult res = SSGet(sf);
        ObjectId[] idArray = res.Value?.GetObjectIds() ?? [];
        var ids = new ObjectIdCollection();
        foreach (ObjectId item in idArray)
        {
            if (!ejectOffLayer)
                return new ObjectIdCollection(idArray);

            ids.Add(item);
        }
        Environment.SetEnvironmentVariable("SKIPOFFLAYER", "");
        return ids;
    }
    /// <summary>
    /// Same flow as SelectSingle but with no filter, so SSGet runs unfiltered.
    /// </summary>
    public static ObjectIdCollection Select(bool ejectOffLayer = true)
    {
        Environment.SetEnvironmentVariable("SKIPOFFLAYER", "+,+| Selected/From EditorExtensions");
        PromptSelectionResult res = SSGet();
        ObjectId[] idArray = res.Value?.GetObjectIds() ?? [];
        var ids = new ObjectIdCollection();
        foreach (ObjectId item in idArray)
        {
            if (!ejectOffLayer)
                return new ObjectIdCollection(idArray);

            ids.Add(item);
        }
        Environment.SetEnvironmentVariable("SKIPOFFLAYER", "");
        return ids;
    }
}
