/*
 * Plots a list of frames through one publish engine and one progress dialog. It refuses to start
 * while another plot is running and switches BACKGROUNDPLOT to 0 so the plot runs in the
 * foreground. Each entry is plotted in one of two ways. Either it is plotted against the working
 * database, or, when otherfile is set, its DWG is read into a side database that is made the
 * working database only for that call. The sheet counter and the plot rotation are passed by ref
 * into every Plot call, so values set while plotting one entry carry over to the next. The result
 * is whether the output file exists afterwards.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using System.Threading;

namespace lorlaVik.AutoCad
{

    static class BatchPublishing
    {
        public static bool BatchPublish(this List<BlockToPlot> idsall, string kpath, string tofile, string filesave, bool otherfile, string plotobject)
        {
            // Checked before any state changes, so a refusal leaves BACKGROUNDPLOT and the
            // progress UI untouched.
            if (PlotFactory.ProcessPlotState != ProcessPlotState.NotPlotting)
            {
                EDs.WriteLine("\nAnother plot is in progress.", "");
                return false;
            }
            short bkgPlot = (short)Application.GetSystemVariable("BACKGROUNDPLOT");
            Application.SetSystemVariable("BACKGROUNDPLOT", 0);
            var progmeter = new ProgressMeter();
            // The meter limit is one more than the entry count, and the meter advances once per
            // entry, null ones included.
            progmeter.SetLimit(idsall.Count + 1);
            progmeter.Start("Plotting:...");
            EDs.Princ("Plotting:.......................................", "");

            PlotRotation prt = PlotRotation.Degrees000;
            using (PlotEngine pe = PlotFactory.CreatePublishEngine())
            {
                using (PlotProgressDialog ppd = new PlotProgressDialog(false, idsall.Count, true))
                {
                    int numSheet = 1;

                    ppd.set_PlotMsgString(PlotMessageIndex.DialogTitle, "Plot Progress");
                    ppd.set_PlotMsgString(PlotMessageIndex.CancelJobButtonMessage, "Cancel Job");
                    ppd.set_PlotMsgString(PlotMessageIndex.CancelSheetButtonMessage, "Cancel Sheet");
                    ppd.set_PlotMsgString(PlotMessageIndex.SheetSetProgressCaption, "Sheet Set Progress");
                    ppd.set_PlotMsgString(PlotMessageIndex.SheetProgressCaption, "Sheet Progress");
                    ((PlotProgress)ppd).LowerPlotProgressRange = 0;
                    ((PlotProgress)ppd).UpperPlotProgressRange = idsall.Count;
                    ((PlotProgress)ppd).PlotProgressPos = 0;
                    foreach (BlockToPlot w in idsall)
                    {
                        Thread.Sleep(1);
                        progmeter.MeterProgress();
                        // A null entry still advances the meter before it is skipped.
                        if (w == null) continue;

                        if (otherfile)
                        {
                            // With otherfile, entries flagged as missing their DWG or layout are
                            // skipped without plotting. The dialog's sheet total still counts
                            // them.
                            if (!w.FileExists || !w.LayoutExists) continue;
                        }
                        string fp = w.FilePath;

                        ppd.set_PlotMsgString(PlotMessageIndex.DialogTitle, "Plot Progress: DWG=" + Path.GetFileNameWithoutExtension(fp) + " Layout=" + w.LayoutName);
                        // numSheet is only changed through the ref arguments of the plot calls
                        // below, so the caption shows whatever those calls have advanced it to.
                        ppd.set_PlotMsgString(PlotMessageIndex.SheetSetProgressCaption, "Sheet Progress: " + numSheet.ToString() + "/" + idsall.Count.ToString());

                        // Both branches share the same engine, dialog, sheet counter and rotation,
                        // so mixed calls still feed one job.
                        if (otherfile)
                            OpenAndPlot(w, kpath, ppd, pe, ref numSheet, tofile, filesave, idsall.Count, plotobject, ref prt);
                        else
                            w.Plot(HostApplicationServices.WorkingDatabase, kpath, w.FilePath, ppd, pe, ref numSheet, tofile, filesave, idsall.Count, plotobject, ref prt);
                    }

                    // Ending the document and the plot happens once, after the loop, not once per
                    // entry.
                    pe.EndDocument(null);
                    ppd.PlotProgressPos = idsall.Count;
                    ppd.OnEndPlot();
                    pe.EndPlot(null);
                }
            }
            progmeter.Stop();
            // Success is judged only by the output file existing, not by the per-entry calls.
            return File.Exists(filesave);
        }

        /// <summary>
        /// Plots one entry from another DWG without opening it in the editor, by temporarily
        /// swapping the working database.
        /// </summary>
        private static void OpenAndPlot(this BlockToPlot b, string kpath, PlotProgressDialog ppd, PlotEngine pe, ref int numSheet, string tofile, string filesave, int idsall, string plotobject, ref PlotRotation pr)
        {
            Database curDB = HostApplicationServices.WorkingDatabase;
            Document acDoc = Application.DocumentManager.MdiActiveDocument;
            using (DocumentLock acLckDoc = acDoc.LockDocument())
            {
                // The database is created empty and without a document, so ReadDwgFile fills it
                // from the entry's path.
                using (Database db = new Database(false, true))
                {
                    // The file is opened read-only and shared, so a file already open elsewhere
                    // can still be read.
                    db.ReadDwgFile(b.FilePath, FileOpenMode.OpenForReadAndAllShare, false, null);
                    // The swap makes code that reads HostApplicationServices.WorkingDatabase
                    // during Plot see the side file.
                    HostApplicationServices.WorkingDatabase = db;
                    try
                    {
                        b.Plot(db, kpath, b.FilePath, ppd, pe, ref numSheet, tofile, filesave, idsall, plotobject, ref pr);
                        // CloseInput(true) loads the whole file into memory and releases the file
                        // on disk before the database is disposed.
                        db.CloseInput(true);
                    }
                    finally
                    {
                        // Restored in finally, so a failing Plot cannot leave the side database as
                        // the working database once it is disposed.
                        HostApplicationServices.WorkingDatabase = curDB;
                    }
                }
            }
        }
    }

}
