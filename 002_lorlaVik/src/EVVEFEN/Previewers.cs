/*
 * Shows AutoCAD plot previews, either for a list of blocks to plot, one page at a time, or for a
 * single window area of the current layout. PreviewAndPlot runs a loop that calls the block
 * overload of PT_Preview. It moves a page index forward or back according to the status the
 * preview window returns, and it can then ask whether to plot. Both PT_Preview overloads save
 * BACKGROUNDPLOT, set it to 0, and build override plot settings inside a transaction. They
 * validate those settings, run one page through a preview engine, and restore the variable before
 * committing. The result of every method is a PreviewEndPlotStatus that tells the caller what the
 * user chose.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.PlottingServices;
using lorlaVik;
using lorlaVik.AutoCad;
using System.Windows;
using AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace EVVEFEN
{
     internal static class Previewers
     {
          /// <summary>
          /// Returns the status the caller should act on. Plot means go ahead and plot. Cancel or
          /// Normal mean the preview window was closed without plotting. When a status other than
          /// Next is passed in, no preview is shown and that status is returned unchanged. The list
          /// must hold at least one block, because exts[0] is read on the first pass.
          /// </summary>
          public static PreviewEndPlotStatus PreviewAndPlot(
               this List<BlockToPlot> exts, string filename,
               PreviewEndPlotStatus pep = PreviewEndPlotStatus.Next,
               bool askplot = true)
          {
               // The stored PlotPreview value is read with a default of true. When it reads false,
               // the preview is skipped entirely and the caller is told to plot.
               if (
                    Regs.Get(Defs.kpathIn, "PlotPreview" , true , RegTFType.YesNo)
                    == false)
               {
                    return PreviewEndPlotStatus.Plot;
               }
               // tofile is only passed through by reference to the block overload. This method
               // never reads it afterwards.
               string tofile = "";
               var current = 0;
               var pep2 = pep;
               if(pep2 == PreviewEndPlotStatus.Next)
               {
                    // The rotation is kept outside the loop and passed by reference, so whatever
                    // value one page's settings leave in it carries over to the next page shown.
                    var pr = PlotRotation.Degrees000;
                    do
                    {
                         // Next and Previous buttons are added only when there is more than one
                         // block. For a single block, the preview window offers only Plot, so the
                         // loop cannot get a Next or Previous status and stays on index 0.
                         var Flag =
                              PreviewEngineFlags.Plot
                              | (exts.Count > 1
                                        ? PreviewEngineFlags.NextSheet
                                            | PreviewEngineFlags
                                                .PreviousSheet
                                        : 0);
                         // first is true whenever the index is 0. That includes returning to the
                         // first page after wrapping around from the last page.
                         pep2 = exts[current].PT_Preview(
                              filename, ref tofile, ref pr, current == 0, Flag);
                         // Only Next and Previous move the index. Plot, Cancel and Normal leave it
                         // where it is and end the loop.
                         if(pep2 == PreviewEndPlotStatus.Next)
                              current++;
                         else if(pep2 == PreviewEndPlotStatus.Previous)
                              current--;

                         // The index wraps at both ends. With 3 blocks, Previous on index 0 gives
                         // -1, which becomes 2. Next on index 2 gives 3, which becomes 0.
                         if(current < 0)
                              current = exts.Count - 1;
                         if(current > exts.Count - 1)
                              current = 0;
                         // Closing the preview without plotting gives Cancel or Normal. When
                         // askplot is set, the user gets one more chance to plot all the pages.
                         // When askplot is false, that status is returned as it is.
                         if(askplot
                            && (pep2 == PreviewEndPlotStatus.Cancel
                                || pep2 == PreviewEndPlotStatus.Normal))
                         {
                              // The count is formatted with two digits, so 3 blocks show as "03"
                              // in the question.
                              var answ = MSG.Show(
                                  $"Do you want to plot {exts.Count:00} selected page{(exts.Count>1?"(s)":"")} now?",
                                  Defs.Caption,
                                  MessageBoxButton.OKCancel,
                                  MessageBoxImage.Question);
                              // OK turns the result into Plot, which also ends the loop. Cancel
                              // breaks out and returns the Cancel or Normal status from the
                              // preview.
                              if(answ == MessageBoxResult.OK)
                                   pep2 = PreviewEndPlotStatus.Plot;
                              else if(answ == MessageBoxResult.Cancel)
                                   break;
                         }
                    } while(pep2 == PreviewEndPlotStatus.Next
                            || pep2 == PreviewEndPlotStatus.Previous);
               }

               return pep2;
          }
          /// <summary>
          /// Previews one block's page on its layout and returns the button the user used to leave
          /// the preview. If the block names a layout other than the current one, that layout is
          /// made current first. A fresh PlotSettings for the layout's model type is filled in by
          /// the block's SetPlotSettings and used as the override for this plot only. The layout's
          /// stored settings are not changed.
          /// </summary>
          public static PreviewEndPlotStatus PT_Preview(
               this BlockToPlot block, string filename, ref string tofile,
               ref PlotRotation pr, bool first, 
               PreviewEngineFlags flag = PreviewEngineFlags.Plot )
          {
               // Normal stays the result when no preview runs, for example when another plot is
               // already in progress.
               PreviewEndPlotStatus pstatus = PreviewEndPlotStatus.Normal;
               var doc = AcadApp.DocumentManager.MdiActiveDocument;
               var acCurDb = doc.Database;
               var editor = doc.Editor;

               // The current BACKGROUNDPLOT value is saved and then set to 0, so the preview runs
               // in the foreground and the status can be read right after EndPage. The saved value
               // is written back before the commit.
               short isbkgrdplot = Convert.ToInt16(
                    AcadApp.GetSystemVariable("BACKGROUNDPLOT"));
               AcadApp.SetSystemVariable("BACKGROUNDPLOT", 0);

               using(var txn = acCurDb.TransactionManager.StartTransaction())
               {
                    var plmgr = LayoutManager.Current;
                    // The layout is switched only when a non-empty name is given and it differs
                    // from the current one. Otherwise the current layout is previewed.
                    if(block.LayoutName != null && block.LayoutName != ""
                       && LayoutManager.Current.CurrentLayout
                              != block.LayoutName)
                         LayoutManager.Current.CurrentLayout
                              = block.LayoutName;
                    // The layout is looked up by the current layout name, which already reflects
                    // any switch made above.
                    var layout = txn.GetObject(
                        plmgr.GetLayoutId(plmgr.CurrentLayout),
                        OpenMode.ForRead) as Layout;
                    using(var plInfo = new PlotInfo())
                    {
                         plInfo.Layout = layout.ObjectId;
                         var plSet = new PlotSettings(layout.ModelType);
                         var psv = PlotSettingsValidator.Current;
                         // The lists must be refreshed before SetPlotSettings, because that method
                         // works with devices and media through the same validator and settings
                         // object.
                         psv.RefreshLists(plSet);
                         block.SetPlotSettings(ref psv, ref layout, ref plSet, ref pr, first);
                         plInfo.OverrideSettings = plSet;
                         // Validation must run before the engine uses plInfo. It resolves the
                         // override settings against the layout and device, with media matching
                         // enabled.
                         using(var piv = new PlotInfoValidator())
                         {
                              piv.MediaMatchingPolicy = MatchingPolicy.MatchEnabled;
                              piv.Validate(plInfo);
                              // Only one plot job can run at a time. When another job is active,
                              // no preview is shown and the method returns Normal.
                              if(PlotFactory.ProcessPlotState
                                 == ProcessPlotState.NotPlotting)
                              {
                                   using(var plEng = PlotFactory.CreatePreviewEngine(
                                       (int)flag))
                                   {
                                        using(var plProgDlg =
                                            new PlotProgressDialog(
                                    false, 1, true))
                                        {
                                             plProgDlg.set_PlotMsgString(
                                                 PlotMessageIndex
                                                      .DialogTitle,
                                                 "Plot Progress");
                                             plProgDlg.set_PlotMsgString(
                                                 PlotMessageIndex
                                                      .CancelJobButtonMessage,
                                                 "Cancel Job");
                                             plProgDlg.set_PlotMsgString(
                                                 PlotMessageIndex
                                                      .CancelSheetButtonMessage,
                                                 "Cancel Sheet");
                                             plProgDlg.set_PlotMsgString(
                                                 PlotMessageIndex
                                                      .SheetSetProgressCaption,
                                                 "Sheet Set Progress");
                                             plProgDlg.set_PlotMsgString(
                                                 PlotMessageIndex
                                                      .SheetProgressCaption,
                                                 "Sheet Progress");
                                             // The progress dialog is started before the engine's
                                             // BeginPlot. The engine calls must stay nested as
                                             // plot, document, page and graphics, and each one
                                             // must be closed in reverse order.
                                             plProgDlg.LowerPlotProgressRange =
                                                 0;
                                             plProgDlg.UpperPlotProgressRange =
                                                 100;
                                             plProgDlg.PlotProgressPos = 0;
                                             plProgDlg.OnBeginPlot();
                                             plProgDlg.IsVisible = true;
                                             plEng.BeginPlot(plProgDlg, null);
                                             // One copy is requested and plotting to file is
                                             // turned off. The filename is passed along as the
                                             // document's output name.
                                             plEng.BeginDocument(
                                                 plInfo, doc.Name, null,
                                                 1, false, filename);
                                             plProgDlg.set_PlotMsgString(
                                                 PlotMessageIndex
                                                      .Status,
                                                 "Plotting: "
                                                     + doc.Name + " - "
                                                     + layout.LayoutName);
                                             plProgDlg.OnBeginSheet();
                                             plProgDlg.LowerSheetProgressRange = 0;
                                             plProgDlg.UpperSheetProgressRange =
                                                 100;
                                             plProgDlg.SheetProgressPos = 0;
                                             using(var plPageInfo =
                                                 new PlotPageInfo())
                                             {
                                                  // The final true marks this page as the last one,
                                                  // because each call previews a single sheet.
                                                  plEng.BeginPage(
                                                      plPageInfo, plInfo,
                                                      true, null);
                                             }
                                             // Nothing is drawn between these two calls. The
                                             // engine generates the page graphics itself from
                                             // plInfo.
                                             plEng.BeginGenerateGraphics(null);
                                             plEng.EndGenerateGraphics(null);
                                             // Finish the sheet
                                             var ppi = new PreviewEndPlotInfo();
                                             // EndPage blocks while the preview window is open.
                                             // Afterwards, PreviewEndPlotInfo.Status holds the
                                             // user's choice, such as Plot, Next, Previous or
                                             // Cancel.
                                             plEng.EndPage(ppi);
                                             pstatus = ppi.Status;
                                             plProgDlg.SheetProgressPos = 100;
                                             plProgDlg.OnEndSheet();
                                             plEng.EndDocument(null);
                                             // Finish the plot
                                             plProgDlg.PlotProgressPos = 100;
                                             plProgDlg.OnEndPlot();
                                             plEng.EndPlot(null);
                                        }
                                   }
                              }
                              else
                              {
                                   editor.WriteMessage(
                                       "\nAnother plot is in progress.");
                              }
                         }
                    }

                    // The saved BACKGROUNDPLOT value is restored on the normal path before the
                    // transaction is committed.
                    AcadApp.SetSystemVariable(
                        "BACKGROUNDPLOT", isbkgrdplot);
                    txn.Commit();
               }

               return pstatus;
          }

          /// <summary>
          /// Both corners are reduced to X and Y by the To2d point extension, so any Z values are
          /// dropped.
          /// </summary>
          public static Extents2d To2d (this Extents3d e3d)
          {
               return new Extents2d(e3d.MinPoint.To2d(), e3d.MaxPoint.To2d());
          }
#pragma warning disable CA1416
          /// <summary>
          /// Previews a window area of the current layout using that layout's own settings. Only
          /// the plot window and the plot type are replaced.
          /// </summary>
          public static PreviewEndPlotStatus PT_Preview(
   this Extents2d ext, string filename, ref string tofile,
   PreviewEngineFlags flag = PreviewEngineFlags.Plot )
          {
               // The TARGET point, after ToWCS, is subtracted from both corners. This makes the
               // window relative to that point. For example, extents (100,50)-(300,200) with
               // target (10,10) become (90,40)-(290,190).
               Point3d pttarget = (Point3d)AcadApp.GetSystemVariable("TARGET");
               pttarget = pttarget.ToWCS() ;
               Point3d newLowerLeft = new Point3d(ext.MinPoint.X - pttarget.X,ext.MinPoint.Y-pttarget.Y, 0);
               Point3d newUpperRight = new Point3d(ext.MaxPoint.X - pttarget.X, ext.MaxPoint.Y - pttarget.Y, 0);

               Point2d ll = new Point2d(newLowerLeft.X, newLowerLeft.Y);
               Point2d ur = new Point2d(newUpperRight.X, newUpperRight.Y);
               PreviewEndPlotStatus pstatus = PreviewEndPlotStatus.Normal;
               var doc = AcadApp.DocumentManager.MdiActiveDocument;
               var acCurDb = doc.Database;
               var editor = doc.Editor;

               short isbkgrdplot = Convert.ToInt16(
                   AcadApp.GetSystemVariable("BACKGROUNDPLOT"));
               AcadApp.SetSystemVariable("BACKGROUNDPLOT", 0);

               using(var txn = acCurDb.TransactionManager.StartTransaction())
               {
                    var plmgr = LayoutManager.Current;
                    // Unlike the block overload, this one never switches layouts. It always
                    // previews whatever layout is current.
                    var clname = plmgr.CurrentLayout;
                    var layout = txn.GetObject(
                        plmgr.GetLayoutId(clname),
                        OpenMode.ForRead) as Layout;
                    using(var plInfo = new PlotInfo())
                    {
                         plInfo.Layout = layout.ObjectId;
                         using(var plSet = new PlotSettings(layout.ModelType))
                         {
                              // Copying from the layout means every setting except the plot window
                              // and plot type comes from the layout itself.
                              plSet.CopyFrom(layout);
                              var spdf = plSet.PlotConfigurationName;
                              // The device name is checked in order and each match overwrites the
                              // one before. A name containing both "PDF" and "PNG" would leave
                              // "png". If no name matches, tofile keeps whatever value the caller
                              // passed in.
                              if(spdf.ToUpper().Contains("PDF"))
                                    tofile = "pdf";
                              if(spdf.ToUpper().Contains("DWF"))
                                    tofile = "dwf";
                              if(spdf.ToUpper().Contains("XPS"))
                                    tofile = "xps";
                              if(spdf.ToUpper().Contains("JPG"))
                                    tofile = "jpg";
                              if(spdf.ToUpper().Contains("PNG"))
                                    tofile = "png";
                              var psv = PlotSettingsValidator.Current;
                              // Min and Max are used so the corners can arrive in either order.
                              // For example, ll (290,190) with ur (90,40) still gives
                              // (90,40)-(290,190).
                              psv.SetPlotWindowArea(plSet,
                                 new Extents2d(
                                     Math.Min(ll.X,ur.X),Math.Min(ll.Y,ur.Y),
                                     Math.Max(ll.X,ur.X),Math.Max(ll.Y,ur.Y)));
                              // The window area set above takes effect only when the plot type is
                              // Window.
                              psv.SetPlotType(plSet,
                                 Autodesk.AutoCAD.DatabaseServices.PlotType.Window);
                              plInfo.OverrideSettings = plSet;
                              using(var piv = new PlotInfoValidator())
                              {
                                   piv.MediaMatchingPolicy = MatchingPolicy.MatchEnabled;
                                   piv.Validate(plInfo);
                                   // As in the block overload, a plot job that is already running
                                   // means no preview, a message, and a result of Normal.
                                   if(PlotFactory.ProcessPlotState
                                      == ProcessPlotState.NotPlotting)
                                   {
                                        PlotEngine plEng = null;
                                        plEng = PlotFactory.CreatePreviewEngine(
                                            (int)flag);
                                        using(plEng)
                                        {
                                             using(var plProgDlg =
                                                 new PlotProgressDialog(
                                         true, 1, true))
                                             {
                                                  using(plProgDlg)
                                                  {
                                                       plProgDlg.set_PlotMsgString(
                                                           PlotMessageIndex
                                                                .DialogTitle,
                                                           "Plot Progress");
                                                       plProgDlg.set_PlotMsgString(
                                                           PlotMessageIndex
                                                                .CancelJobButtonMessage,
                                                           "Cancel Job");
                                                       plProgDlg.set_PlotMsgString(
                                                           PlotMessageIndex
                                                                .CancelSheetButtonMessage,
                                                           "Cancel Sheet");
                                                       plProgDlg.set_PlotMsgString(
                                                           PlotMessageIndex
                                                                .SheetSetProgressCaption,
                                                           "Sheet Set Progress");
                                                       plProgDlg.set_PlotMsgString(
                                                           PlotMessageIndex
                                                                .SheetProgressCaption,
                                                           "Sheet Progress");
                                                       plProgDlg.LowerPlotProgressRange =
                                                           0;
                                                       plProgDlg.UpperPlotProgressRange =
                                                           100;
                                                       plProgDlg.PlotProgressPos = 0;
                                                       plProgDlg.OnBeginPlot();
                                                       plProgDlg.IsVisible = true;
                                                       plEng.BeginPlot(plProgDlg, null);
                                                       // The engine sequence here matches the block
                                                       // overload: begin plot, document and page, generate
                                                       // graphics, then end page, document and plot.
                                                       plEng.BeginDocument(
                                                           plInfo, doc.Name, null,
                                                           1, false, filename);
                                                       plProgDlg.set_PlotMsgString(
                                                           PlotMessageIndex
                                                                .Status,
                                                           "Plotting: "
                                                               + doc.Name + " - "
                                                               + layout.LayoutName);
                                                       plProgDlg.OnBeginSheet();
                                                       plProgDlg.LowerSheetProgressRange = 0;
                                                       plProgDlg.UpperSheetProgressRange =
                                                           100;
                                                       plProgDlg.SheetProgressPos = 0;
                                                       using(var plPageInfo =
                                                           new PlotPageInfo())
                                                       {
                                                            plEng.BeginPage(
                                                                plPageInfo, plInfo,
                                                                true, null);
                                                       }
                                                       plEng.BeginGenerateGraphics(null);
                                                       plEng.EndGenerateGraphics(null);
                                                       // Finish the sheet
                                                       var ppi = new PreviewEndPlotInfo();
                                                       plEng.EndPage(ppi);
                                                       // The status returned is the one the preview window
                                                       // reported, for example Plot when the user chose to
                                                       // plot from the preview.
                                                       pstatus = ppi.Status;
                                                       plProgDlg.SheetProgressPos = 100;
                                                       plProgDlg.OnEndSheet();
                                                       plEng.EndDocument(null);
                                                       // Finish the plot
                                                       plProgDlg.PlotProgressPos = 100;
                                                       plProgDlg.OnEndPlot();
                                                       plEng.EndPlot(null);
                                                  }
                                             }
                                        }
                                   }
                                   else
                                   {
                                        editor.WriteMessage(
                                            "\nAnother plot is in progress.");
                                   }
                              }
                         }
                    }

                    // BACKGROUNDPLOT is set back to the value read at the start before the
                    // transaction is committed.
                    AcadApp.SetSystemVariable(
                        "BACKGROUNDPLOT", isbkgrdplot);
                    txn.Commit();
               }

               return pstatus;
          }
#pragma warning restore CA1416
     }
}
