using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.Debug;

namespace AutoToc;

/// <summary>
/// The drawing list on screen: the transient preview of the found sheets (frame, order and main
/// value) and the table of contents (a real Table or lines and MText) that ATDR places.
/// headers and strs keep the last table's columns and rows (ATDR's Copy puts them on the clipboard).
/// </summary>
internal static partial class MarkupViews
{
    public static List<List<string>> strs = new();
    public static List<string> headers = new();

    /// <summary>
    /// Marks every sheet: its frame and, at its top-left, its number in the list followed by the
    /// value of its main region (as CalculateTOC filled it). clear removes earlier markup first.
    /// </summary>
    public static void MarkupView(this List<BlockToPlot> exts, bool clear = true)
    {
        List<string> labels = exts.Select((b, i) =>
        {
            string v = b.WDSave?.WDS?.FirstOrDefault(x => x.IsMain)?.Value ?? "";
            return (i + 1).ToString("00") + (v != "" ? " " + v : "");
        }).ToList();
        exts.Select(x => x.RealExtents3d).ToList().CreateMarkup(labels, null, .05, .75, clear);
    }
    /// <summary>The plotting palette's sheets: each frame with its number in the list.</summary>
    public static void MarkupView(this List<EVVEFEN.BlockToPlot> exts, bool clear = true)
        => exts.Select(x => x.Extents3d).ToList().CreateMarkup(exts.Select((b, i) => (i + 1).ToString("00")).ToList(), null, .05, .75, clear);

    /// <summary>
    /// Draws each box as a transient outline with its text (heightScale of the box height) and an
    /// extra line below it (heightScale_extra of the text height); returns the drawn entities.
    /// </summary>
    public static List<Entity> CreateMarkup(this List<Extents3d> e3ds, List<string> strs, List<string> extras, double heightScale = .05, double heightScale_extra = .75, bool clear = true)
    {
        if (clear) MarkupItem.ClearMarkup();
        var ents = new List<Entity>();
        for (int i = 0; i < e3ds.Count; i++)
        {
            var e = e3ds[i];
            if (!cmdAssignRegions.HasValue(e)) continue;
            Polyline frame = e.ToPolyline();
            frame.ColorIndex = 1;
            ents.Add(frame);
            double h = heightScale * e.Height();
            string s = strs != null && i < strs.Count ? strs[i] : null;
            if (!string.IsNullOrEmpty(s)) ents.Add(new DBText { TextString = s, Height = h, Position = e.TopLeft().Move(h * .5, -1.5 * h), ColorIndex = 1 });
            string x = extras != null && i < extras.Count ? extras[i] : null;
            if (!string.IsNullOrEmpty(x)) ents.Add(new DBText { TextString = x, Height = h * heightScale_extra, Position = e.TopLeft().Move(h * .5, -3 * h), ColorIndex = 2 });
        }
        if (ents.Any())
        {
            var mki = new MarkupItem(ents, MarkupHow.Highlight, Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.DirectTopmost);
            mki.Draw();
            MarkupItem.Markups.Add(mki);
        }
        return ents;
    }
    /// <summary>One box, its text and extra line (see the list overload).</summary>
    public static List<Entity> CreateMarkup(this Extents3d e3d, string str = null, string extra = null, double heightScale = .05, double heightScale_extra = .75) => CreateMarkup(new List<Extents3d> { e3d }, new List<string> { str }, new List<string> { extra }, heightScale, heightScale_extra, true);

    /// <summary>
    /// The drawing list of the sheets: a header of the regions' names and one row per
    /// sheet with their values (field codes when usefield), built at the origin as a Table
    /// (setting RealTable) or lines and MText. A frame rec, when given, takes the table's width:
    /// the table is scaled to it and moved to its top-left corner.
    /// </summary>
    public static List<Entity> CreateToc(this List<BlockToPlot> bls, bool usefield, bool specify, Extents3d rec)
    {
        var regions = (MyCommands.CurrentWDS?.WDS ?? new List<WDRegion>()).ToList();
        headers = regions.Select(x => x.Name ?? "").ToList();
        strs = new List<List<string>>();
        var fstrs = new List<List<string>>();
        var idss = new List<List<ObjectId>>();
        foreach (var b in bls)
        {
            var wds = b.WDSave?.WDS ?? new List<WDRegion>();
            var cells = regions.Select(r => wds.FirstOrDefault(x => x.Id == r.Id)).ToList();
            strs.Add(cells.Select(x => x?.Value ?? "").ToList());
            fstrs.Add(cells.Select(x => x == null ? "" : usefield ? x.Field ?? x.Value ?? "" : x.Value ?? "").ToList());
            idss.Add(cells.Select(x => x == null ? ObjectId.Null : x.ObjectId.IsNull ? x.References.FirstOrDefault() : x.ObjectId).ToList());
        }
        var ents = new List<Entity>();
        if (strs.Count == 0 || headers.Count == 0) return ents;
        string title = Regs.Get(Defs.kpath, "Title", "DANH MỤC BẢN VẼ");
        if (Regs.Get(Defs.kpath, "RealTable", false))
        {
            // The table's first column numbers the sheets.
            var rows = strs.Select((r, i) => new List<string> { (i + 1).ToString("00") }.Concat(r).ToList()).ToList();
            var frows = fstrs.Select((r, i) => new List<string> { (i + 1).ToString("00") }.Concat(r).ToList()).ToList();
            var fids = idss.Select(r => new List<ObjectId> { ObjectId.Null }.Concat(r).ToList()).ToList();
            ents.Add(CreateTableExts.CreateRealTable(Point3d.Origin, usefield, rows, frows, fids, new List<string> { "STT" }.Concat(headers).ToList(), title, Defs.kpath));
        }
        else
        {
            double rheight = 0;
            var copy = strs.Select(r => r.ToList()).ToList();
            var fcopy = fstrs.Select(r => r.ToList()).ToList();
            ents.AddRange(CreateTableExts.CreateTable(Point3d.Origin, usefield, copy, fcopy, idss.Select(r => r.ToList()).ToList(), headers.ToList(), title, Defs.kpath, ref rheight).OfType<Entity>());
        }
        if (cmdAssignRegions.HasValue(rec))
        {
            var size = ents.Select(x => x.GeometricExtents).Aggregate((a, b) => { a.AddExtents(b); return a; });
            double k = rec.Width() / System.Math.Max(size.Width(), 1e-9);
            var m = Matrix3d.Displacement(size.TopLeft().GetVectorTo(rec.TopLeft())) * Matrix3d.Scaling(k, size.TopLeft());
            foreach (var e in ents) e.TransformBy(m);
        }
        return ents;
    }
}
