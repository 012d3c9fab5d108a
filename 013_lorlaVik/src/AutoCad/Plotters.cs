/*
 * Plots and previews AutoCAD layout sheets. It collects the paper-space layout ids, previews a
 * list of BlockToPlot items one at a time with next/previous navigation, and sends sheets to a
 * shared plot engine one per call. Plot relies on the caller's numSheet counter: the call where it
 * equals 1 begins the plot and the document, and the call where it equals idsall marks the last
 * page. Plot and PT_Preview both hand layout setup to PlotInTheSameDWG.SetPlotSettings and pass a
 * PlotRotation by reference, so the rotation carries from sheet to sheet. The file also has a
 * helper that cancels running commands before sending a command string, and one that builds
 * associative rectangular arrays from entities.
 */
namespace lorlaVik.AutoCad {
    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.EditorInput;
    using Autodesk.AutoCAD.Geometry;
    using Autodesk.AutoCAD.PlottingServices;
    using Autodesk.AutoCAD.Runtime;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Windows.Forms;
    using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

    internal static class Plotters {
        /// <summary>
        /// Returns the id of every block table record that is a layout, except model space. Names
        /// are compared upper-cased, so a difference in case still excludes model space. If the
        /// drawing has only model space, the collection is empty.
        /// </summary>
        public static ObjectIdCollection GetLayoutIds(this Database db) {
            ObjectIdCollection layoutIds = new ObjectIdCollection();
            using (Transaction acTrans = db.TransactionManager.StartTransaction()) {
                BlockTable bt = (BlockTable)acTrans.GetObject(db.BlockTableId, OpenMode.ForRead);
                foreach (ObjectId btrId in bt) {
                    BlockTableRecord btr = (BlockTableRecord)acTrans.GetObject(btrId, OpenMode.ForRead);
                    // don't include modelspace
                    if (btr.IsLayout && btr.Name.ToUpper() != BlockTableRecord.ModelSpace.ToUpper())
                        layoutIds.Add(btrId);
                }
                // Only reads happen here; committing simply ends the transaction.
                acTrans.Commit();
            }
            return layoutIds;
        }

        /// <summary>
        /// Plots one sheet per call with an engine and progress dialog the caller shares across
        /// calls. numSheet is 1-based and is advanced at the end of each call. A non-empty tofile
        /// makes the document plot to the file path filesave.
        /// </summary>
        public static void Plot(this BlockToPlot b, Database db, string kpath, string filename, PlotProgressDialog ppd, PlotEngine pe, ref int numSheet, string tofile, string filesave, int idsall, string plotobject, ref PlotRotation pr) {
            using (Transaction acTrans = db.TransactionManager.StartTransaction()) {
                LayerTable acLyrTbl = acTrans.GetObject(db.LayerTableId, OpenMode.ForRead) as LayerTable;

                LayoutManager acLayoutMgr = LayoutManager.Current;
                // The layout is switched only when a name is given and differs from the current
                // one. A null or empty name keeps the current layout, and the next line then looks
                // up the current layout.
                if (b.LayoutName != null && b.LayoutName != "" && LayoutManager.Current.CurrentLayout != b.LayoutName) {
                    LayoutManager.Current.CurrentLayout = b.LayoutName;
                }
                ObjectId acPlSetId = acLayoutMgr.GetLayoutId(b.LayoutName == null || b.LayoutName == "" ? acLayoutMgr.CurrentLayout : b.LayoutName);
                // The layout is opened for write, with erased objects excluded and locked layers
                // forced open, because the settings are changed through it.
                Layout lo = acTrans.GetObject(acPlSetId, OpenMode.ForWrite, false, true) as Layout;
                using (PlotInfo acPlInfo = new PlotInfo()) {
                    acPlInfo.Layout = lo.ObjectId;
                    using (PlotInfoValidator acPlInfoVdr = new PlotInfoValidator()) {
                        acPlInfoVdr.MediaMatchingPolicy = MatchingPolicy.MatchEnabled;
                        // A fresh PlotSettings of the layout's model type is created. RefreshLists
                        // must run before SetPlotSettings can pick a device and media from the
                        // validator's lists.
                        PlotSettings acPlSet = new PlotSettings(lo.ModelType);
                        PlotSettingsValidator psV = PlotSettingsValidator.Current;
                        psV.RefreshLists(acPlSet);
                        // The last argument is true only for the first sheet, so first-sheet-only
                        // setup happens once per job.
                        PlotInTheSameDWG.SetPlotSettings(psV, kpath, b, lo, acPlSet, plotobject,ref pr, numSheet == 1);
                        acPlInfo.OverrideSettings = acPlSet;
                        acPlInfoVdr.Validate(acPlInfo);

                        // Only the first call begins the plot and the document; later calls add
                        // pages to that same engine document.
                        if (numSheet == 1) {
                            ppd.OnBeginPlot();
                            ppd.IsVisible = true;
                            pe.BeginPlot(ppd, null);
                            pe.BeginDocument(acPlInfo, Path.GetFileNameWithoutExtension(filename), null, 1, tofile != "", filesave);
                        }
                        // For filename "C:\dwg\site.dwg", layout "Layout1" and numSheet 3, the
                        // status reads "Plotting: site-Layout1-03".
                        ppd.set_PlotMsgString(PlotMessageIndex.StatusMsg, "Plotting: " + Path.GetFileNameWithoutExtension(filename) + "-" + lo.LayoutName + "-" + numSheet.ToString("00"));
                        ppd.OnBeginSheet();

                        ppd.LowerSheetProgressRange = 0;
                        ppd.UpperSheetProgressRange = 100;
                        ppd.SheetProgressPos = 0;

                        PlotPageInfo acPlPageInfo = new PlotPageInfo();
                        try {

                            // isLastPage is true when numSheet equals idsall. With idsall 4, only
                            // the fourth call tells the engine that no pages follow.
                            pe.BeginPage(acPlPageInfo, acPlInfo, numSheet == idsall, null);

                            pe.BeginGenerateGraphics(null);
                            ppd.SheetProgressPos = 50;


                            pe.EndGenerateGraphics(null);

                            // Finish plotting the sheet:
                            pe.EndPage(null);
                        } catch (System.Exception ex) {
                            // A failure while generating the page is shown as a message and not
                            // rethrown, so progress is still completed and numSheet still
                            // advances.
                            EDs.Msg(ex.Message,"");
                        }
                        ppd.SheetProgressPos = 100;
                        ppd.PlotProgressPos = numSheet;


                        ppd.OnEndSheet();
                        // The incremented counter flows back to the caller through ref, so the
                        // next call plots the following page.
                        numSheet++;

                    }
                }
                // Committing is cheaper than aborting
                acTrans.Commit();
            }
        }
    }

    internal static class Previewers {
        /// <summary>
        /// predefined functions for plotter display and plot
        /// </summary>

        public static PreviewEndPlotStatus PreviewAndPlot(this List<BlockToPlot> exts, string kpath, string filename, string plotobject, PreviewEndPlotStatus pep = PreviewEndPlotStatus.Next, bool askplot = true) {
            // If the PlotPreview registry value under kpath is not true (it defaults to "Yes"),
            // preview is skipped and Plot is returned at once.
            if (!Regs.Get<string>(kpath, "PlotPreview", "Yes", RegTFType.YesNo).IsTrue()) return PreviewEndPlotStatus.Plot;
            string tofile = "";
            int i = 0;
            // The preview loop runs only for an incoming Next; any other incoming status is
            // returned unchanged.
            if (pep == PreviewEndPlotStatus.Next) {
                // Shared by reference across previews, so a rotation chosen while previewing one
                // sheet carries into the next.
                PlotRotation pr = PlotRotation.Degrees000;
                while (true) {
                    PreviewEngineFlags flag = PreviewEngineFlags.Plot;
                    // Next and Previous buttons are offered only when there is more than one sheet
                    // to step through.
                    if (exts.Count > 1) flag = flag | PreviewEngineFlags.NextSheet | PreviewEngineFlags.PreviousSheet;
                    pep = PT_Preview(exts[i], kpath, filename, ref tofile, plotobject, ref pr, i == 0, flag);
                    // The index wraps around. With three sheets, Next on index 2 gives 3, which
                    // becomes 0, and Previous on index 0 gives -1, which becomes 2.
                    if (pep == PreviewEndPlotStatus.Next) i++;
                    if (pep == PreviewEndPlotStatus.Previous) i--;
                    if (i < 0) i = i = exts.Count - 1;
                    if (i > exts.Count - 1) i = 0;

                    // When the preview window is closed without plotting, the user is asked. OK
                    // turns the status into Plot, and Cancel leaves the loop with the Cancel or
                    // Normal status unchanged.
                    if (askplot && (pep == PreviewEndPlotStatus.Cancel || pep == PreviewEndPlotStatus.Normal)) {
                        var rslt = MessageBox.Show("Do you want to plot " + exts.Count.ToString("00") + " selected page" + (exts.Count > 1 ? "(s)" : "") + " now?", "Quick Plotting - vallaVan", MessageBoxButtons.OKCancel, MessageBoxIcon.Question);
                        if (rslt == DialogResult.OK) pep = PreviewEndPlotStatus.Plot;
                        if (rslt == DialogResult.Cancel) break;
                    }
                    // Next and Previous keep the loop going on another sheet; any final status
                    // ends it.
                    if ((new[] { PreviewEndPlotStatus.Normal, PreviewEndPlotStatus.Plot, PreviewEndPlotStatus.Cancel }).Contains(pep)) break;
                }
            }
            return pep;
        }

        /// <summary>
        /// plot preview function and plotting
        /// </summary>
        public static PreviewEndPlotStatus PT_Preview(this BlockToPlot b, string kpath, string filename, ref string tofile, string plotobject, ref PlotRotation pr, bool first, PreviewEngineFlags flag = PreviewEngineFlags.Plot) {
            string plotobjectRg = Regs.Get<string>(kpath, "PlotObject", "Block", RegTFType.YesNo);
            PreviewEndPlotStatus rst = PreviewEndPlotStatus.Normal;

            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            // The current BACKGROUNDPLOT value is saved and set to 0 so the preview runs in the
            // foreground. It is restored before the commit.
            short bgPlot = Convert.ToInt16(Application.GetSystemVariable("BACKGROUNDPLOT"));
            Application.SetSystemVariable("BACKGROUNDPLOT", 0);
            using (Transaction acTrans = db.TransactionManager.StartTransaction()) {
                LayoutManager acLayoutMgr = LayoutManager.Current;

                if (b.LayoutName != null && b.LayoutName != "" && LayoutManager.Current.CurrentLayout != b.LayoutName)
                    LayoutManager.Current.CurrentLayout = b.LayoutName;
                // Get the current layout

                Layout acLayout;
                // Unlike Plot, this always takes whichever layout is current after the optional
                // switch.
                acLayout = acTrans.GetObject(acLayoutMgr.GetLayoutId(acLayoutMgr.CurrentLayout), OpenMode.ForWrite, false, true) as Layout;
                using (PlotInfo acPlInfo = new PlotInfo()) {
                    // Sets the layout to be plotted
                    acPlInfo.Layout = acLayout.ObjectId;
                    PlotSettings acPlSet = new PlotSettings(acLayout.ModelType);
                    // The device name is read from the newly created settings, before
                    // SetPlotSettings runs. Each later test that succeeds overwrites tofile, so
                    // the last match wins; if none match, tofile keeps its incoming value.
                    var prn = acPlSet.PlotConfigurationName;
                    if (prn.Any("PDF")) tofile = "pdf";
                    if (prn.Any("DWF")) tofile = "dwf";
                    if (prn.Any("XPS")) tofile = "xps";
                    if (prn.Any("JPG")) tofile = "jpg";
                    if (prn.Any("PNG")) tofile = "png";

                    PlotSettingsValidator psV = PlotSettingsValidator.Current;
                    psV.RefreshLists(acPlSet);

                    PlotInTheSameDWG.SetPlotSettings(psV, kpath, b, acLayout, acPlSet, plotobject, ref pr, first);

                    // We need to link the PlotInfo to the  
                    // layout and the PlotSettings with our  
                    // choice of plot style

                    acPlInfo.OverrideSettings = acPlSet;

                    // Let's validate the PlotInfo

                    using (PlotInfoValidator acPlInfoVdr = new PlotInfoValidator()) {
                        acPlInfoVdr.MediaMatchingPolicy = MatchingPolicy.MatchEnabled;
                        acPlInfoVdr.Validate(acPlInfo);

                        // Previewing starts only when no plot is running. Otherwise a message is
                        // written and Normal is returned.
                        if (PlotFactory.ProcessPlotState == ProcessPlotState.NotPlotting) {
                            // The flags decide the preview buttons. For example, Plot with
                            // NextSheet and PreviousSheet gives navigation for lists with more
                            // than one sheet.
                            using (PlotEngine acPlEng = PlotFactory.CreatePreviewEngine((int)flag)) {
                                using (PlotProgressDialog acPlProgDlg = new PlotProgressDialog(true, 1, true)) {
                                    acPlProgDlg.set_PlotMsgString(PlotMessageIndex.DialogTitle, "Plot Progress");
                                    acPlProgDlg.set_PlotMsgString(PlotMessageIndex.CancelJobButtonMessage, "Cancel Job");
                                    acPlProgDlg.set_PlotMsgString(PlotMessageIndex.CancelSheetButtonMessage, "Cancel Sheet");
                                    acPlProgDlg.set_PlotMsgString(PlotMessageIndex.SheetSetProgressCaption, "Sheet Set Progress");
                                    acPlProgDlg.set_PlotMsgString(PlotMessageIndex.SheetProgressCaption, "Sheet Progress");

                                    acPlProgDlg.LowerPlotProgressRange = 0;
                                    acPlProgDlg.UpperPlotProgressRange = 100;
                                    acPlProgDlg.PlotProgressPos = 0;

                                    // Let's start the plot, at last  
                                    acPlProgDlg.OnBeginPlot();
                                    acPlProgDlg.IsVisible = true;
                                    acPlEng.BeginPlot(acPlProgDlg, null);

                                    // We'll be plotting a single document

                                    acPlEng.BeginDocument(acPlInfo, doc.Name, null, 1, false, filename);


                                    acPlProgDlg.set_PlotMsgString(PlotMessageIndex.StatusMsg, "Plotting: " + doc.Name + " - " + acLayout.LayoutName);
                                    // Which contains 

                                    // only one sheet

                                    acPlProgDlg.OnBeginSheet();

                                    acPlProgDlg.LowerSheetProgressRange = 0;
                                    acPlProgDlg.UpperSheetProgressRange = 100;
                                    acPlProgDlg.SheetProgressPos = 0;

                                    // Dispose of the PlotPageInfo object after use

                                    using (PlotPageInfo acPlPageInfo = new PlotPageInfo()) {
                                        // isLastPage is true because each preview holds exactly
                                        // one page. The page info is disposed right after
                                        // BeginPage.
                                        acPlEng.BeginPage(acPlPageInfo, acPlInfo, true, null);
                                    }

                                    acPlEng.BeginGenerateGraphics(null);
                                    acPlEng.EndGenerateGraphics(null);


                                    // Finish plotting the sheet:
                                    var pepInfo = new PreviewEndPlotInfo();

                                    // Passing a PreviewEndPlotInfo to EndPage returns the button
                                    // the user pressed in the preview. That status becomes this
                                    // method's result and drives the navigation in PreviewAndPlot.
                                    acPlEng.EndPage(pepInfo);
                                    rst = pepInfo.Status;
                                    acPlProgDlg.SheetProgressPos = 100;

                                    acPlProgDlg.OnEndSheet();

                                    // Finish plotting the document:
                                    acPlEng.EndDocument(null);

                                    // And finish the plot:                          
                                    acPlProgDlg.PlotProgressPos = 100;
                                    acPlProgDlg.OnEndPlot();
                                    acPlEng.EndPlot(null);
                                }
                            }
                        } else {
                            ed.WriteMessage("\nAnother plot is in progress.");
                        }
                    }
                }
                Application.SetSystemVariable("BACKGROUNDPLOT", bgPlot);
                acTrans.Commit();
            }
            return rst;
        }
    }

    public static class RunCommandCmds {
        /// <summary>
        /// run command without CMDECHO
        /// </summary>
        /// <param name="cmd"></param>
        public static void Run(string cmd) {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            using (DocumentLock docLock = doc.LockDocument()) {

                string newCmd = "";
                int count = 0;
                string names = (string)Application.GetSystemVariable("CMDNAMES");
                if (names.Length > 0) {
                    // One Ctrl+C (char 3) is added per apostrophe-separated segment of CMDNAMES.
                    // For example, "LINE'ZOOM" gives two cancels, and an empty value gives none.
                    int nalias = names.Split('\'').Length;
                    while (count < nalias) {
                        newCmd += (char)3;
                        count++;
                    }
                }
                // The trailing space submits the command. The flags activate the document, do not
                // wrap up an inactive document, and echo the command.
                doc.SendStringToExecute(newCmd + "_." + cmd.Trim() + " ", true, false, true);
            }
        }
    }

    public static class Arrays {
        /// <summary>
        /// Wraps a single entity in a collection and delegates to the collection overload.
        /// </summary>
        public static ObjectId CreateArray(this ObjectId id,Database db, Point3d bspt, int NumberCol, int NumberRow, double unitWidth, double unitHeight) {
            ObjectIdCollection idsall = new ObjectIdCollection();
            idsall.Add(id);
            return CreateArray(idsall, db, bspt, NumberCol, NumberRow, unitWidth, unitHeight);
        }
        
        public static ObjectId CreateArray(this ObjectIdCollection ids, Database db, Point3d bspt, int NumberCol, int NumberRow, double unitWidth, double unitHeight) {
            // Create a rectangular array parameters object   
            AssocArrayRectangularParameters rectParam = new AssocArrayRectangularParameters(unitWidth, unitHeight, 0.0, NumberCol, NumberRow, 1, 0, 0);
            rectParam.BasePoint = new VertexRef(bspt);
            var ed = EDs.ED();

            // Getting Last Entity
            ObjectId entLast = ed.EntLast();

            // The array axes follow the current UCS, so the rows and columns line up with the
            // user's X and Y directions.
            Matrix3d curUCSMatrix = ed.CurrentUserCoordinateSystem;
            rectParam.XAxisDirection = curUCSMatrix.CoordinateSystem3d.Xaxis;
            rectParam.YAxisDirection = curUCSMatrix.CoordinateSystem3d.Yaxis;

            AssocArray array = AssocArray.CreateArray(ids, new VertexRef(bspt), rectParam);
            ObjectId entLast1 = ed.EntLast();

            // A changed last entity means the array was created. The source entities are then
            // passed to ids.Delete, the association network is evaluated, and the new entity's id
            // is returned; otherwise ObjectId.Null is returned.
            if (entLast1 != entLast) {
                ids.Delete();
                AssocManager.EvaluateTopLevelNetwork(db, null, 0);
                return entLast1;
            }else return ObjectId.Null;
        }
    }
}
