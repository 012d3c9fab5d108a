/*
 * Gathers the rectangular regions to plot from block references and polylines in the drawing, then
 * previews them and exports them. PublishCurrent checks the plotter settings held in Regs and
 * calls CountingPlotIntheSame to build a list of BlockToPlot items. When multiple selection is on,
 * it repeats that call, merges only regions that Eq does not match and re-sorts after each round.
 * CountingPlotIntheSame either frames a direct selection or hands off to GetAllBlockOrPolyline,
 * which takes one sample block name or polyline layer and collects every match on each listed
 * layout tab. The static fields ContinueSelect, FistSelect, SelectedNames and SelectedLayers carry
 * state between these calls, so PublishCurrent resets them before each round.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Windows;
using lorlaVik;
using lorlaVik.AutoCad;
using Active_main = vallavan.Active_main;
using System;
using System.Collections.Generic;
using System.Linq;
using AcRx = Autodesk.AutoCAD.Runtime;

namespace EVVEFEN
{
    public static class CountingThePlotExtents
    {
        /// <summary>
        /// Regions gathered so far across selection rounds; each sort, confirm or remove step
        /// replaces the list.
        /// </summary>
        public static List<BlockToPlot> BlockAll;
        /// <summary>
        /// Block names picked in the latest round, joined with "|" by GetAllBlockOrPolyline;
        /// PublishCurrent copies or appends them into LastBlock.
        /// </summary>
        public static string SelectedNames = "";
        /// <summary>
        /// Polyline layers picked in the latest round, joined with "|", and merged into LastLayer
        /// the same way as SelectedNames.
        /// </summary>
        public static string SelectedLayers = "";

        /// <summary>
        /// With PlotToFile set to "auto" (matched with Any), the result is DefaultExtension of the
        /// plotter name called with "". With a true value, it is the FileExtension setting, or
        /// DefaultExtension called with "plt" when that setting is "auto". Any other value gives an
        /// empty string.
        /// </summary>
        public static string GetToFile()
        {
            string toFile = "";
            string PlotConfigName = Regs.Get(Defs.kpathIn, "PlotConfigName", "", RegTFType.YesNo);
            string PlotToFile = Regs.Get(Defs.kpathIn, "PlotToFile", "auto", RegTFType.YesNo);
            string FileExtension = Regs.Get(Defs.kpathIn, "FileExtension", "auto", RegTFType.YesNo);
            if (PlotToFile.Any("auto"))
            {
                toFile = PlotConfigName.DefaultExtension("");
            }
            else if (PlotToFile.IsTrue())
            {
                if (FileExtension.Any("auto"))
                    toFile = PlotConfigName.DefaultExtension("plt");
                else
                    toFile = FileExtension;
            }
            else
            {
                toFile = "";
            }
            return toFile;
        }

        /// <summary>
        /// The check is one-sided: an empty FilePath or a null LayoutName on x matches anything,
        /// and only x's centre must lie inside B. So a small frame centred inside a large one
        /// equals the large one, but not the other way round.
        /// </summary>
        public static bool Eq(this BlockToPlot x, BlockToPlot B)
        {
            return ((x.FilePath == "" || x.FilePath.Eq(B.FilePath)) && (x.LayoutName == null || x.LayoutName.Eq(B.LayoutName)) && x.Layout == B.Layout && x.Extents3d.MiddleCenter().Inside(B.Extents3d));
        }

        /// <summary>
        /// Keeps the extra selection rounds in PublishCurrent going; GetAllBlockOrPolyline clears
        /// it when the user takes "Last" or gives an empty pick.
        /// </summary>
        public static bool ContinueSelect = false;
        /// <summary>
        /// True only until the first prompt of a run, so the "Last" keyword is offered once per
        /// PublishCurrent call.
        /// </summary>
        public static bool FistSelect = false;
        public static List<string> LayoutArranged = new List<string>();
        /// <summary>
        /// Runs one publish from start to end: settings check, first selection, optional extra
        /// rounds, optional region confirmation, preview, then export only if the preview ends with
        /// Plot. Any early return after the lock still leaves through the using block.
        /// </summary>
        public static void PublishCurrent(this FindWhat fw, SelectObject sel = SelectObject.All)
        {
            if (MyCommands._D2PMain == null) MyCommands.Show_DPTPalette_PaletteSet();
            string pcn = Regs.Get(Defs.kpathIn, "PlotConfigName", "", RegTFType.YesNo);
            string md = Regs.Get(Defs.kpathIn, "CanonMediaName", "", RegTFType.YesNo);
            Active_main sw = new Active_main();
            // When Kiem_Tra_Ban_Quyen99 returns false, a code is written to the command line, the
            // dialog is shown modally and nothing is plotted.
            if (!sw.Kiem_Tra_Ban_Quyen99())
            {
                EDs.WriteLine("1368");
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(sw);
                return;
            }
            var plts = PlottingExtensions.GetPlotters();
            // The plotter and media names must both be set, the plotter must be among those found,
            // and the media name must be one of its values; otherwise the palette is shown again
            // so the user can change them.
            if (md == "" || pcn == "" || !plts.Contains(pcn) || !pcn.GetMedianames().ContainsValue(md))
            {
                MSG.Show("Cannot set Printer/Plotter: " + pcn + " and Paper Size: " + md + "\nPlease select other Plotter or PaperSize!", Defs.Caption);
                MyCommands.Show_DPTPalette_PaletteSet();
                return;
            }
            string toFile = GetToFile();
            try
            {
                MarkupItem.ClearMarkup();
                // The document lock is held across selection, preview and export, because all of
                // them read or mark up the drawing.
                using (EDs.DOC().LockDocument())
                {
                    bool mutiSelect = Regs.Get(Defs.kpathIn, "MultipleSelect", true, RegTFType.YesNo);
                    ContinueSelect = mutiSelect;
                    FistSelect = true;
                    SelectedNames = "";
                    SelectedLayers = "";
                    // skipfrence is passed as true only when multiple selection is on and a search
                    // mode other than None is used.
                    BlockAll = fw.CountingPlotIntheSame(sel, mutiSelect && fw != FindWhat.None);
                    if (BlockAll.Count == 0) return;
                    // The first round seeds LastBlock and LastLayer; later rounds only append to
                    // them.
                    MyCommands._D2PMain.LastBlock.Value = SelectedNames;
                    MyCommands._D2PMain.LastLayer.Value = SelectedLayers;
                    MarkupViews.MarkupView(BlockAll, true);
                    PreviewEndPlotStatus status;
                    if (mutiSelect && fw != FindWhat.None)
                    {
                        // Each round returns an empty list on cancel, which ends the loop. "Last"
                        // or an empty pick clears ContinueSelect, so that round is merged and the
                        // loop then stops.
                        while (ContinueSelect)
                        {
                            SelectedNames = "";
                            SelectedLayers = "";
                            List<BlockToPlot> AddList = fw.CountingPlotIntheSame(sel, true);
                            if (AddList.Count > 0)
                            {
                                // Only new regions are added, that is, those whose centre does not
                                // fall inside a region already kept.
                                BlockAll.Add(AddList.Where(x => BlockAll.Any(B => x.Eq(B)) == false));
                                // Sorts with true while the rounds are still running; once the
                                // loop ends, the list is sorted again with false.
                                BlockAll = SortPlotOrders.SortPlotOrder(BlockAll, "", true);
                                MarkupViews.MarkupView(BlockAll, true);
                                // Appends with a "|" separator unless the text is already
                                // contained. For example, LastBlock "A4" with SelectedNames "A3"
                                // becomes "A4|A3", while "A4" leaves it unchanged.
                                if (SelectedNames != "" && !MyCommands._D2PMain.LastBlock.Value.Contains(SelectedNames))
                                    MyCommands._D2PMain.LastBlock.Value = MyCommands._D2PMain.LastBlock.Value == "" ? SelectedNames : MyCommands._D2PMain.LastBlock.Value + "|" + SelectedNames;
                                if (SelectedLayers != "" && !MyCommands._D2PMain.LastLayer.Value.Contains(SelectedLayers))
                                    MyCommands._D2PMain.LastLayer.Value = MyCommands._D2PMain.LastLayer.Value == "" ? SelectedLayers : MyCommands._D2PMain.LastLayer.Value + "|" + SelectedLayers;
                            }
                            else
                            {
                                break;
                            }
                        }
                        BlockAll = SortPlotOrders.SortPlotOrder(BlockAll, "", false);
                        MarkupViews.MarkupView(BlockAll, true);
                    }
                    if (BlockAll.Count == 0) return;
                    // Region confirmation and page review apply only to the None and FindAll
                    // modes, and only when more than one region remains.
                    if (BlockAll.Count > 0 && (fw == FindWhat.None || fw == FindWhat.FindAll))
                    {
                        bool requestPageReview = Regs.Get(Defs.kpathIn, "PageReview", false);
                        // With the PlotRegion setting on, the user confirms regions first, and
                        // page review is then forced on.
                        if (BlockAll.Count > 1 && Regs.Get(Defs.kpathIn, "PlotRegion", false) && fw != FindWhat.None)
                        {
                            BlockAll = ConfirmRegions.ConfirmRegion(BlockAll);
                            MarkupItem.ClearMarkup();
                            if (BlockAll.Count == 0) return;
                            requestPageReview = true;
                        }
                        // Shows the markup again and passes the list through RemoveRegion,
                        // stopping if nothing is left.
                        if (BlockAll.Count > 1 & requestPageReview)
                        {
                            MarkupViews.MarkupView(BlockAll, true);
                            BlockAll = ConfirmRegions.RemoveRegion(BlockAll);
                            MarkupItem.ClearMarkup();
                            if (BlockAll.Count == 0) return;
                        }
                    }
                    // Only a Plot result leads to export, using the extension worked out by
                    // GetToFile.
                    status = Previewers.PreviewAndPlot(BlockAll, "", PreviewEndPlotStatus.Next, true);
                    if (status == PreviewEndPlotStatus.Plot)
                    {
                        PDFManipulates.Export(BlockAll, toFile, fw);
                    }
                }
                MarkupItem.ClearMarkup();
            }
            catch (Exception ee)
            {
                // When the AutoCAD error message is eMustPlotToFile, the user is asked to switch
                // the plot-to-file setting.
                if (ee is Autodesk.AutoCAD.Runtime.Exception ex)
                {
                    if (ee.Message.Eq("eMustPlotToFile"))
                        if (MSG.Show(Defs.vie ? "Vui lòng chọn lại Cài đặt => In thành tệp tin = Yes/Auto!" : "Go to Settings => switch Plot to file = Yes/Auto!"
                            , Defs.Caption, System.Windows.MessageBoxButton.YesNoCancel) == System.Windows.MessageBoxResult.Yes)
                        {
                        }
                }
                // Every exception ends up on the command line with its full details.
                EDs.WriteLine($"PublishCurrent2:\nee={ee}");
            }
        }

        public static List<string> GetLayoutArranged()
        {
            List<BlockToPlot> blocklist = [];
            return blocklist.OrderBy(x => x.TabOrder).Select(x => x.LayoutName).ToList();
        }
        /// <summary>
        /// With None, the stored pre-selection in D2PPBids is used when its status is OK and it
        /// holds ids; otherwise the user is prompted with a type filter built from sel.
        /// BlockInLayout and FindAll hand off to GetAllBlockOrPolyline, with FindAll limited to the
        /// current tab. Any other value returns an empty list.
        /// </summary>
        public static List<BlockToPlot> CountingPlotIntheSame(this FindWhat findWhat, SelectObject sel = SelectObject.All, bool skipfrence = false)
        {
            var doc = EDs.DOC();
            Editor ed = doc.Editor;
            Database dBase = doc.Database;
            List<BlockToPlot> blockList = new List<BlockToPlot>();
            EDs.Princ("CountingPlotIntheSame: PlotWhat=" + findWhat.ToString());
            string toFile = GetToFile();
            if (findWhat == FindWhat.None)
            {
                // DXF group code 0 filters by entity type; "*POLYLINE" is a wildcard, so it
                // matches LWPOLYLINE as well as POLYLINE.
                List<object> selection = [0, "INSERT,*POLYLINE"];
                if (sel == SelectObject.Block) selection = [0, "INSERT"];
                if (sel == SelectObject.Polyline) selection = [0, "*POLYLINE"];
                var oids = findWhat == FindWhat.None && MyCommands.D2PPBids != null && MyCommands.D2PPBids.Status == PromptStatus.OK
                    && MyCommands.D2PPBids.Value.Count > 0 ? MyCommands.D2PPBids.Value.GetObjectIds().ToList()
                    : ed.Select(selection.ToArray());
                if (oids.Count > 0)
                {
                    List<string> freezeLayers = dBase.GetFreezeLayers();
                    using (Transaction tr = dBase.TransactionManager.StartTransaction())
                    {
                        BlockTableRecord curSpace = tr.GetObject(dBase.CurrentSpaceId, OpenMode.ForRead) as BlockTableRecord;
                        // One dictionary is shared by every GetFrame call in this transaction.
                        Dictionary<string, Extents3d> keyValuePairs = new Dictionary<string, Extents3d>();
                        foreach (var oid in oids)
                        {
                            Entity en = tr.GetObject(oid, OpenMode.ForRead) as Entity;
                            if (en == null || !en.Visible) continue;
                            Extents3d extents3d = cmdPlotInTheSame.GetFrame(keyValuePairs, en, freezeLayers);
                            // Frames less than 0.001 wide or high are dropped as degenerate.
                            if (extents3d.Height() < 0.001 || extents3d.Width() < 0.001)
                            {
                                continue;
                            }
                            var bt = new BlockToPlot
                            {
                                Extents3d = extents3d,
                                Layout = curSpace.LayoutId,
                                FilePath = doc.Name
                            };
                            // A frame is kept only if Eq matches none already kept, so nested or
                            // repeated frames count once.
                            if (!blockList.Any(x => x.Eq(bt))) blockList.Add(bt);
                        }

                        tr.Commit();
                    }
                    // The SortManualSelect setting defaults to true, so manual picks are sorted
                    // unless it is turned off.
                    if (Regs.Get(Defs.kpathIn, "SortManualSelect", true)) blockList = SortPlotOrders.SortPlotOrder(blockList, "", false);
                    EDs.WriteLine("Found total: " + blockList.Count.ToString() + " plot windows");
                }
            }
            else if (findWhat == FindWhat.BlockInLayout)
            {
                blockList = sel.GetAllBlockOrPolyline(false, false, skipfrence, GetLayoutArranged().ToArray());
            }
            else if (findWhat == FindWhat.FindAll)
            {
                blockList = sel.GetAllBlockOrPolyline(false, false, skipfrence, [Sysvar.String("CTAB")]);
            }

            return blockList;
        }

        /// <summary>
        /// Works in two stages. First it gets the sample: saved lists when usinglast is set, the
        /// "Last" keyword, an empty pick during multiple selection, or a picked entity. Then, for
        /// each tab in ctabs, it collects matching blocks (by name) and polylines (by layer).
        /// TabOrder is the index of the tab within ctabs, so results stay grouped in the order the
        /// tabs were passed.
        /// </summary>
        public static List<BlockToPlot> GetAllBlockOrPolyline(this SelectObject sel, bool btr, bool usinglast = false, bool skipfrence = false, params string[] ctabs)
        {
            List<BlockToPlot> blockList = new List<BlockToPlot>();
            PromptEntityOptions peo = new PromptEntityOptions("\nSelect " + (sel == SelectObject.All ? "Block and Polyline" : sel.ToString()) + " for plotting ");
            peo.SetRejectMessage("\nUsing '" + (sel == SelectObject.All ? "Block and Polyline" : sel.ToString()) + "' only!");
            peo.AddAllowedClass(typeof(BlockReference), true);
            peo.AddAllowedClass(typeof(Polyline), true);
            peo.AddAllowedClass(typeof(Polyline2d), true);
            peo.AddAllowedClass(typeof(Polyline3d), true);
            // Only the first prompt of a run offers "Last" as the default keyword and accepts an
            // empty response.
            if (FistSelect)
            {
                peo.Keywords.Add("Last");
                peo.Keywords.Default = "Last";
                peo.AllowNone = true;
            }
            FistSelect = false;
            List<string> selectedNames = new List<string>();
            List<string> selectedLayers = new List<string>();
            if (usinglast && (MyCommands._D2PMain.LastBlock.Value != "" || MyCommands._D2PMain.LastLayer.Value != ""))
            {
                selectedNames = MyCommands._D2PMain.LastBlock.Value.Split("|", StringSplitOptions.RemoveEmptyEntries).ToList();
                selectedLayers = MyCommands._D2PMain.LastLayer.Value.Split("|", StringSplitOptions.RemoveEmptyEntries).ToList();
            }
            else
            {
                var doc = EDs.DOC();
                Editor ed = doc.Editor;
                PromptEntityResult ent = ed.GetEntity(peo);
                // Cancel or any other failed status returns an empty list, which PublishCurrent
                // reads as the end of selection.
                if (ent.Status != PromptStatus.OK && ent.Status != PromptStatus.Keyword)
                    return new List<BlockToPlot>();

                if (ent.Status == PromptStatus.Keyword)
                {
                    if (ent.StringResult.Any("last"))
                    {
                        selectedNames = MyCommands._D2PMain.LastBlock.Value.Split("|", StringSplitOptions.RemoveEmptyEntries).ToList();
                        selectedLayers = MyCommands._D2PMain.LastLayer.Value.Split("|", StringSplitOptions.RemoveEmptyEntries).ToList();
                        // Choosing "Last" reuses the saved names and layers and ends the
                        // multiple-selection loop after this round.
                        ContinueSelect = false;
                    }
                }
                else
                {
                    ObjectId oid = ent.Status != PromptStatus.OK ? ObjectId.Null : ent.ObjectId;
                    if (oid == ObjectId.Null)
                    {
                        // An empty pick reuses the saved lists only while rounds are still
                        // running; either way, no further round follows.
                        if (ContinueSelect)
                        {
                            selectedNames = MyCommands._D2PMain.LastBlock.Value.Split("|", StringSplitOptions.RemoveEmptyEntries).ToList();
                            selectedLayers = MyCommands._D2PMain.LastLayer.Value.Split("|", StringSplitOptions.RemoveEmptyEntries).ToList();
                        }
                        ContinueSelect = false;
                    }
                    else
                    {
                        // Ids whose class name contains "block" give a block name. Anything else
                        // gives the layer of the entity returned by oid.Clone().
                        if (oid.ObjectClass.Name.Any("block"))
                            selectedNames.Add(oid.RealName());
                        else
                            selectedLayers.Add((oid.Clone() as Entity).Layer);
                    }
                }
            }
            if (selectedNames.Any() || selectedLayers.Any())
            {
                // Records this round's picks so that PublishCurrent can merge them into LastBlock
                // and LastLayer.
                SelectedNames = selectedNames.Any() ? string.Join("|", selectedNames) : "";
                SelectedLayers = selectedLayers.Any() ? string.Join("|", selectedLayers) : "";
                var doc = EDs.DOC();
                Editor ed = doc.Editor;
                Database dBase = HostApplicationServices.WorkingDatabase;
                List<string> freezeLayers = dBase.GetFreezeLayers();
                using (Transaction tr = dBase.TransactionManager.StartTransaction())
                {
                    Dictionary<string, Extents3d> regions = new Dictionary<string, Extents3d>();
                    int order = 0;
                    foreach (var ctab in ctabs)
                    {
                        // Group code 410 limits the search to layout tab ctab. With layers picked,
                        // the filter ORs block inserts on that tab with polylines on the chosen
                        // layers (code 8, comma-separated) on that tab. Block names are not in the
                        // filter; they are checked below.
                        List<object> selection = [0, "INSERT", 410, ctab];
                        if (selectedLayers.Any())
                        {
                            selection = [-4, "<OR", -4, "<AND", 0, "INSERT", 410, ctab, -4, "AND>", -4, "<AND", 0, "*POLYLINE", 8, selectedLayers.Join(","), 410, ctab, -4, "AND>", -4, "OR>"];
                        }
                        // With btr set, the tab's block table record is walked instead, keeping
                        // ids whose class name contains "block" or "polyline".
                        var oids = !btr ? ed.SelectAll(selection.ToArray()) : new List<ObjectId>();
                        if (btr)
                        {
                            var layoutmag = LayoutManager.Current;
                            ObjectId layoutid = layoutmag.GetLayoutId(ctab);
                            Layout layout = tr.GetObject(layoutid, OpenMode.ForRead) as Layout;
                            if (layoutid != ObjectId.Null)
                            {
                                BlockTableRecord btr2 = tr.GetObject(layout.BlockTableRecordId, OpenMode.ForRead) as BlockTableRecord;
                                foreach (ObjectId oid in btr2)
                                    if (oid.ObjectClass.Name.Any("block", "polyline")) oids.Add(oid);
                            }
                        }
                        List<BlockToPlot> list = new List<BlockToPlot>();
                        foreach (var oid in oids)
                        {
                            if (oid.IsErased) continue;
                            Entity en = tr.GetObject(oid, OpenMode.ForRead) as Entity;
                            if (en == null || !en.Visible) continue;
                            BlockReference br = en as BlockReference;
                            if (br != null)
                            {
                                try
                                {
                                    var RealName = br.RealName();
                                    if (string.IsNullOrEmpty(RealName))
                                    {
                                        continue;
                                    }
                                    // A block counts only if its RealName matches a picked name;
                                    // inserts with no name are skipped above.
                                    if (selectedNames.Any(x => x.Eq(RealName)))
                                    {
                                        Extents3d extents3d = cmdPlotInTheSame.GetFrame(regions, br, freezeLayers);
                                        BlockToPlot btp = new BlockToPlot()
                                        {
                                            Extents3d = extents3d,
                                            LayoutName = ctab,
                                            FilePath = doc.Name,
                                            TabOrder = order
                                        };
                                        // A frame is skipped if Eq matches one from an earlier tab
                                        // or one already in this tab's list.
                                        if (!blockList.Any(x => x.Eq(btp)) && !list.Any(x => x.Eq(btp)))
                                            list.Add(new BlockToPlot
                                            {
                                                Extents3d = extents3d,
                                                LayoutName = ctab,
                                                FilePath = doc.Name,
                                                TabOrder = order
                                            });
                                    }
                                }
                                catch (Exception ee2)
                                {
                                    EDs.Princ("Fail to get frame at with blokc: br" + br.Position + " " + br.RealName() + "\n" + ee2);
                                }
                            }
                            else
                            {
                                Curve curve = en as Curve;
                                try
                                {
                                    // A polyline must lie on a picked layer and have bounds more
                                    // than 0.001 in both directions. Its own bounds become the
                                    // region, with no GetFrame call.
                                    if (curve != null && selectedLayers.Any(x => x.Eq(curve.Layer)) && curve.Bounds.HasValue && curve.Height() > 0.001 && curve.Width() > 0.001)
                                    {
                                        var btp = new BlockToPlot()
                                        {
                                            Extents3d = curve.Bounds.Value,
                                            LayoutName = ctab,
                                            FilePath = doc.Name,
                                            TabOrder = order
                                        };
                                        if (!blockList.Any(x => x.Eq(btp)) && !list.Any(x => x.Eq(btp)))
                                            list.Add(btp);
                                    }
                                }
                                catch (Exception ee2)
                                {
                                    EDs.Princ("Fail to get frame at Curve: br" + en.Handle + "\n" + ee2);
                                }
                            }
                        }
                        // Each tab is sorted on its own, with skipfrence passed through. order
                        // goes up for every tab, even a tab with no matches, so TabOrder keeps the
                        // tab's position in ctabs.
                        list = SortPlotOrders.SortPlotOrder(list, ctab, skipfrence);
                        blockList.Add(list);
                        order += 1;
                    }
                    tr.Commit();
                }
                EDs.WriteLine("Found total: " + blockList.Count.ToString() + " plot windows");
            }
            return blockList;
        }

    }

}
