/*
 * Plots a list of BlockToPlot entries through the publish engine into temporary files, then
 * combines them into filesave. BatchPublish refuses to start while another plot runs, and it
 * switches BACKGROUNDPLOT off for the run and restores it afterwards. GroupByRotate splits the
 * list into consecutive runs of equal orientation, and each run gets its own engine session and
 * temporary file. When otherfile is set, each entry is plotted through OpenAndPlot, which makes
 * the entry's drawing the working database for the duration.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows;
using lorlaVik;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Controls;
using System.Windows.Forms;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Thread = System.Threading.Thread;

namespace EVVEFEN {
	public static class PUBEXCUTE
	{
		public static bool BatchPublish(this List<BlockToPlot> blocks, string tofile, string filesave, bool otherfile)
		{
			if (Autodesk.AutoCAD.PlottingServices.PlotFactory.ProcessPlotState != ProcessPlotState.NotPlotting)
			{
				EDs.WriteLine("\nAnother plot is in progress.", "");
				return false;
			}
			var bkg = (short)Application.GetSystemVariable("BACKGROUNDPLOT");
			Application.SetSystemVariable("BACKGROUNDPLOT", 0);

			int numplot = Maths.ToInt(MyCommands._D2PMain.NumberPlot.Value, 1);

			// The whole run repeats numplot times only when both tofile and filesave are empty and
			// numplot is 2 to 99. For example, numplot 3 with both paths empty gives three passes;
			// every other case gives one.
			bool exec2folder = ((tofile == null || tofile == "") && (filesave == null || filesave == "") 
				&& numplot > 1 && numplot < 100);
			var lstOut = new List<string>();

			for (int currpage = 0; currpage < (exec2folder ? numplot : 1); currpage++) {
				var progressMeter = new ProgressMeter();
				progressMeter.SetLimit(blocks.Count + 1);
				progressMeter.Start("Plotting:...");
				EDs.Princ($"Plotting:.......................................", "");

				var gbr = GroupByRotate(blocks);

				foreach (var bls in gbr) {
					var tempPDF = PDFManipulates.RandomFileName(filesave, 5);
					PlotRotation pr = default;
					using (PlotEngine pe = Autodesk.AutoCAD.PlottingServices.PlotFactory.CreatePublishEngine())
					{
						using (PlotProgressDialog ppd = new PlotProgressDialog(false, bls.Count, true))
						{
							int numSheetFileServices = 1; //Số trang thứ tự in
														  //Many of the default plot engine dialog strings are modifiable.
							ppd.set_PlotMsgString(
							PlotMessageIndex.DialogTitle,
							"Plot Progress"
							);

							ppd.set_PlotMsgString(
							PlotMessageIndex.CancelJobButtonMessage,
							"Cancel Job"
							);

							ppd.set_PlotMsgString(
							PlotMessageIndex.CancelSheetButtonMessage,
							"Cancel Sheet"
							);

							ppd.set_PlotMsgString(
							PlotMessageIndex.SheetSetProgressCaption,
							"Sheet Set Progress"
							);

							ppd.set_PlotMsgString(
							PlotMessageIndex.SheetProgressCaption,
							"Sheet Progress"
							);
							ppd.LowerPlotProgressRange = 0;
							ppd.UpperPlotProgressRange = bls.Count;
							ppd.PlotProgressPos = 0;
							foreach (var b in bls){
								Thread.Sleep(1);
								progressMeter.MeterProgress();
								if (b == null) continue;
								// only plot blocks with an associated file that exists
								if (otherfile && (!b.FileExists || !b.LayoutExists)) continue;
								ppd.set_PlotMsgString(PlotMessageIndex.DialogTitle,
									  "Plot Progress: "
									 + $"DWG={Files.GetFileNameWithoutExtension(b.FilePath)} "
									 + $"Layout={b.LayoutName}");

								ppd.set_PlotMsgString(PlotMessageIndex.SheetSetProgressCaption,
									  "Sheet Progress: "
									 + numSheetFileServices.ToString() + "/" + bls.Count.ToString());

								// numSheetFileServices and pr are passed by reference, so values
								// set by one plot call carry into the next sheet of the same
								// group; pr restarts at its default for each group.
								if (otherfile)	OpenAndPlot(b, ppd, pe, ref numSheetFileServices, tofile, tempPDF, bls.Count, ref pr);
								else Plotters.Plot(b, HostApplicationServices.WorkingDatabase, b.FilePath, ppd, pe, ref numSheetFileServices, tofile, tempPDF, bls.Count, ref pr);
							}

							// All sheets of the group go into one document, which is ended before
							// the plot itself is ended.
							pe.EndDocument(null);
							ppd.PlotProgressPos = bls.Count;
							ppd.OnEndPlot();
							pe.EndPlot(null);
						}
					}
					if (File.Exists(tempPDF)) lstOut.Add(tempPDF);
				}
				EDs.Princ("blss: " + gbr.Count.ToString());
				progressMeter.Stop();
			}
			// reset system variable
			Application.SetSystemVariable("BACKGROUNDPLOT", bkg);

			lstOut = lstOut.Where(x => File.Exists(x)).ToList();
			// A single file is renamed to filesave. Several files, for example from a landscape
			// run followed by a portrait run, are merged only when AutoMergePDF is on (it defaults
			// to true).
			if (lstOut.Count == 1)
			{
				if (lstOut[0] != filesave) File.Move(lstOut[0], filesave);
			}
			else if (lstOut.Count > 1)
			{
				if (Regs.Get<bool>(Defs.kpathIn, "AutoMergePDF", true, lorlaVik.RegTFType.YesNo))
				{
					filesave = PDFManipulates.MergePDF(lstOut, filesave, true);
				}
			}
			// An empty tofile gives true; otherwise the result requires filesave to exist.
			return tofile == "" || (filesave != "" && File.Exists(filesave));
		}
		/// <summary>
		/// A sheet counts as landscape when its width exceeds its height by more than 0.001, so a
		/// 10 by 10 sheet counts as portrait. Only neighbours are grouped, which keeps the original
		/// order: L, L, P, L becomes [[L, L], [P], [L]].
		/// </summary>
		public static List<List<BlockToPlot>> GroupByRotate(this List<BlockToPlot> blocks)
		{
			var outbls = new List<List<BlockToPlot>>();
			double deviant = 0.001;
			for (int i = 0; i < blocks.Count; i++)
			{
				var bls = new List<BlockToPlot>() { blocks[i] };
				while ((i + 1 < blocks.Count)
					&& ((bls.Last().Extents3d.Width() >
					bls.Last().Extents3d.Height() + deviant) == (blocks[i + 1].Extents3d.Width() >
					blocks[i + 1].Extents3d.Height() + deviant)))
				{
					bls.Add(blocks[i + 1]);
					i++;
				}
				outbls.Add(bls);
			}
			return outbls;
		}
		private static void OpenAndPlot(this BlockToPlot b, PlotProgressDialog ppd, PlotEngine pe,
			ref int numSheet, string tofile, string filesave, int idsall, ref PlotRotation pr)
		{
			Database wdb = HostApplicationServices.WorkingDatabase;
			Document doc = Application.DocumentManager.MdiActiveDocument;
			// The active document stays locked while the working database is swapped and plotted.
			using (doc.LockDocument())
			{
				// The file is opened without a document and read with full share access, then made
				// the working database while it plots. The original working database is restored
				// before the side database is disposed.
				using (Database zdb = new Database(false, true))
				{
					zdb.ReadDwgFile(b.FilePath, FileOpenMode.OpenForReadAndAllShare, false, null);
					HostApplicationServices.WorkingDatabase = zdb;
					try
					{
						Plotters.Plot(b, zdb, b.FilePath, ppd, pe, ref numSheet, tofile, filesave, idsall, ref pr);
						// Runs only after a successful plot; it finishes reading the drawing and
						// detaches it from its file before the side database is disposed.
						zdb.CloseInput(true);
					}
					finally
					{
						HostApplicationServices.WorkingDatabase = wdb;
					}
				}
			}
		}
	}
}
