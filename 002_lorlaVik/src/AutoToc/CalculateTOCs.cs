/*
 * Fills the region values of a table of contents for plotted blocks. The list overload groups the
 * blocks by layout. For each layout it gathers the visible text in that tab plus each block's Atts
 * pair, orders them by row and column, and passes them to the per-block overload inside a
 * transaction. That overload gives each block a copy of the current WDSave. It fills every region
 * either from a tagged attribute, through Attribute, or from up to five texts that fall inside the
 * region's extents moved into block space. Afterwards the shared MyCommands.CurrentBLS is
 * re-sorted by file path and main-region value.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using DataTable = System.Data.DataTable;

namespace AutoToc
{
    static class CalculateTOCs
    {
        public static void CalculateTOC(this List<BlockToPlot> bls, WDSave CurrentWDS = null)
        {
            Editor ed = AutoCad.Curs.Editor;
            Database db = AutoCad.Curs.Database;
            foreach (var _bls in bls.GroupBy(x => x.LayoutName))
            {
                var lTxtAll = new List<(Entity, ObjectId)>();
                foreach (var x in _bls) lTxtAll.Add(x.Atts);
                var txtone = cmdAssignRegions.GetContentsInTab(ed, _bls.Key);
                using (Transaction tr = AutoCad.Curs.StartTransaction(db))
                {
                    // Text found in the tab is opened read-only and kept only if it has bounds, is
                    // visible and has non-empty text; an empty tab gives an empty list.
                    List<(Entity, ObjectId)> lTxt = txtone.Count > 0 ?
                    txtone.ToDBS<Entity>(tr, OpenMode.ForRead, x => x.Bounds.HasValue && x.Visible && x.GetText() != "").
                    Select(x => (x, x.ObjectId)).ToList() : new List<(Entity, ObjectId)>();
                    lTxt.Add(lTxtAll);
                    // Sorting needs at least two items. The Y key goes through RoundPercent with
                    // half the average height and the X key with the full average, and ascending Y
                    // puts the lowest rows first.
                    if (lTxt.Count > 1)
                    {
                        double htb = lTxt.Average(x => x.Item1.Height());
                        lTxt = lTxt.OrderBy(x => x.Item1.BasePoint().Y.RoundPercent(0.5 * htb)).ThenBy(x => x.Item1.BasePoint().X.RoundPercent(htb)).ToList();
                    }
                    // A WDSave passed by the caller is used; MyCommands.CurrentWDS is used only
                    // when none was passed.
                    CalculateTOC(_bls, lTxt, CurrentWDS ?? MyCommands.CurrentWDS);
                    tr.Commit();
                }
            }
            var active = new vallavan.Active_main();
            // If Active_main's check returns false, the shared block list is left unsorted.
            if (!active.Kiem_Tra_Ban_Quyen99()) return;
            MyCommands.CurrentBLS = MyCommands.CurrentBLS.SortByMainkeyFirst();
        }
        public static List<BlockToPlot> SortByMainkeyFirst(this List<BlockToPlot> _CurrentBLS)
        {
            var _bls = _CurrentBLS;
            // With no current regions the list comes back unchanged.
            if (MyCommands.CurrentWDS == null || MyCommands.CurrentWDS.WDS == null || MyCommands.CurrentWDS.WDS.Count == 0) return _bls;
            var mainkey = MyCommands.CurrentWDS.WDS.FirstOrDefault(x => x.IsMain);
            if (mainkey != null)
            {
                // Null file paths sort as empty. Blocks whose WDSave lacks the main region id, or
                // whose value is null, get an empty key and sort first within their file.
                _bls = MyCommands.CurrentBLS.OrderBy(x => x.FilePath ?? "").
                    ThenBy(x => !x.WDSave.WDS.Any(x1 => x1.Id == mainkey.Id) ? "" : x.WDSave.WDS.FirstOrDefault(x1 => x1.Id == mainkey.Id).Value ?? "").ToList();
            }
            return _bls;
        }
        public static void CalculateTOC(this IEnumerable<BlockToPlot> bls, List<(Entity, ObjectId)> txtalls, WDSave CurrentWDS)
        {
            var doc = AutoCad.EDs.DOC();
            var ed = AutoCad.EDs.ED();
            Database db = HostApplicationServices.WorkingDatabase;
            if (bls == null || bls.Count() == 0) return;
            if (CurrentWDS == null) CurrentWDS = new WDSave();
            if (CurrentWDS.WDS == null) CurrentWDS.WDS = new List<WDRegion>();
            var active = new vallavan.Active_main();
            if (!active.Kiem_Tra_Ban_Quyen99()) return;
            foreach (var bl in bls)
            {
                if (bl.BlockReference == null) continue;
                // Each block gets its own clone, so its Value, Ents and Field don't overwrite the
                // shared template or other blocks.
                bl.WDSave = CurrentWDS.CloneJS();
                if (bl.WDSave.WDS == null) bl.WDSave.WDS = new List<WDRegion>();
                foreach (var x in bl.WDSave.WDS)
                {
                    x.Ents = new List<Entity>();
                    if (x.Tag != "" && x.Tag != null)
                    {
                        ObjectId atrid = ObjectId.Null;
                        x.Value = bl.BlockReference.Attribute(x.Tag, ref atrid); x.ObjectId = atrid;
                        // The AutoCAD field expression points at the attribute's id, so the text
                        // stays linked. When no tag matches, the plain value, which is empty, is
                        // stored instead.
                        x.Field = atrid != ObjectId.Null ?
                            @"%<\AcObjProp Object(%<\_ObjId " + atrid.OldIdPtr.ToString() + ">%).TextString>%" : x.Value;
                        if (atrid != ObjectId.Null) x.Ents.Add(atrid.Clone() as Entity);
                    }
                    else
                    {
                        // Regions without a tag are filled by area, and only when their extents
                        // pass HasValue with these limits.
                        if (cmdAssignRegions.HasValue(x.Extents3d, 0.001, 1e15))
                        {
                            var Extents3d = cmdAssignRegions.Trans(x.Extents3d, bl.BlockReference.BlockTransform);
                            // A text matches if its base point is inside, or if its middle center
                            // is inside and it is narrower than 1.5 times the region. Texts with a
                            // null id or from another database are skipped, and only the first
                            // five matches are kept.
                            var ents = txtalls.Where(x => !x.Item2.IsNull && x.Item2.Database == db &&
                            (x.Item1.BasePoint().Inside(Extents3d) || 
                            x.Item1.MiddleCenter().Inside(Extents3d) && x.Item1.Width() < 1.5 * Extents3d.Width())).Take(5).ToList();
                            if (ents != null && ents.Any())
                            {
                                if (ents.Count > 1)
                                {
                                    double htb = ents.Average(x => x.Item1.Height());
                                    // Negating Y puts higher lines first, using a finer step of a
                                    // tenth of the average height, so stacked lines read top to
                                    // bottom.
                                    ents = ents.OrderBy(x => -x.Item1.BasePoint().Y.RoundPercent(0.1 * htb)).
                                        ThenBy(x => x.Item1.BasePoint().X.RoundPercent(0.1 * htb)).ToList();
                                }
                                x.Ents = ents.Select(x => x.Item1).ToList().Clone();
                                // Value joins the texts with newlines, and Field holds one field
                                // expression per text in the same order.
                                x.Value = string.Join("\n", ents.Select(x => x.Item1.GetText().RemoveWildcard()));
                                x.References = ents.Select(x => x.Item2).ToList();
                                x.Field = string.Join("\n", ents.Select(x =>
                                @"%<\AcObjProp Object(%<\_ObjId " + x.Item2.OldIdPtr.ToString() + ">%).TextString>%"));
                            }
                        }
                    }
                    // Any region still without a field falls back to its plain value.
                    if (x.Field == null || x.Field == "") x.Field = x.Value;
                }
            }
        }

        /// <summary>
        /// Returns the text of the block's attribute whose tag matches without regard to case, and
        /// sets atrid to its id. If several match, the last one wins; if none match, it returns an
        /// empty string and leaves atrid untouched.
        /// </summary>
        public static string Attribute(this BlockReference br, string tag, ref ObjectId atrid)
        {
            string Result = "";
            var db = HostApplicationServices.WorkingDatabase;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId attID in br.AttributeCollection)
                {
                    // Attribute ids from another database are skipped, since they can't be opened
                    // in this transaction.
                    if (attID.Database != db) continue;
                    AttributeReference attr = tr.GetObject(attID, OpenMode.ForRead) as AttributeReference;
                    if (attr != null && attr.Tag.ToUpper() == tag.ToUpper())
                    {
                        Result = attr.TextString; atrid = attID;
                    }
                }
                tr.Commit();
            }
            return Result;
        }
    }
}
