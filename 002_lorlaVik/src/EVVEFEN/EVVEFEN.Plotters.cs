/*
 * Collects the paper-space layouts of a drawing and plots one sheet per call of Plot. Plot makes
 * the target layout current and builds a PlotInfo whose overrides come from SetPlotSettings. It
 * then drives the PlotEngine and progress dialog through one page. The sheet counter and rotation
 * are passed by reference and shared across calls: sheet 1 opens the plot and document, and a
 * counter equal to idsall marks the last page.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.PlottingServices;


using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using LayoutManager = Autodesk.AutoCAD.DatabaseServices.LayoutManager;

namespace EVVEFEN
{
	internal static class Plotters
	{
		public static ObjectIdCollection GetLayoutIds(this Database db)
		{
			ObjectIdCollection objectIdCollection = new ObjectIdCollection();
			using (Transaction transaction = db.TransactionManager.StartTransaction())
			{
				foreach (ObjectId item in (SymbolTable)transaction.GetObject(db.BlockTableId, OpenMode.ForRead))
				{
					BlockTableRecord blockTableRecord = transaction.GetObject(item, OpenMode.ForRead) as BlockTableRecord;
					// IsLayout is also true for model space, so that record is excluded by a
					// case-insensitive name match.
					if (blockTableRecord.IsLayout && blockTableRecord.Name.ToUpper() != BlockTableRecord.ModelSpace.ToUpper())
					{
						objectIdCollection.Add(item);
					}
				}
				transaction.Commit();
			}
			return objectIdCollection;
		}

		public static void Plot(this BlockToPlot b, Database db, string filename, PlotProgressDialog ppd, PlotEngine pe, ref int numSheet, string tofile, string filesave, int idsall, ref PlotRotation pr)
		{
			using Transaction transaction = db.TransactionManager.StartTransaction();
			LayoutManager current = LayoutManager.Current;
			// The layout is switched only when a name is given and differs from the current one;
			// errors from the paper-space switch are ignored.
			if (b.LayoutName != null && b.LayoutName != "" && LayoutManager.Current.CurrentLayout != b.LayoutName)
			{
				LayoutManager.Current.CurrentLayout = b.LayoutName;
				try
				{
					if (!db.TileMode)
					{
						AutoCad.EDs.ED().SwitchToPaperSpace();
					}
				}
				catch
				{
				}
			}
			// An empty layout name falls back to the current layout.
			ObjectId layoutId = current.GetLayoutId((b.LayoutName != null && !(b.LayoutName == "")) ? b.LayoutName : current.CurrentLayout);
			if (!(transaction.GetObject(layoutId, OpenMode.ForRead) is Layout layout))
			{
				// Returns without advancing numSheet when the id does not open as a Layout.
				return;
			}
			using PlotInfo plotInfo = new PlotInfo();
			plotInfo.Layout = layout.ObjectId;
			using PlotInfoValidator plotInfoValidator = new PlotInfoValidator();
			plotInfoValidator.MediaMatchingPolicy = MatchingPolicy.MatchEnabled;
			PlotSettings plotSettings = new PlotSettings(layout.ModelType);
			PlotSettingsValidator current2 = PlotSettingsValidator.Current;
			current2.RefreshLists(plotSettings);
			// Passing numSheet == 1 lets only the first sheet choose the rotation, which later
			// sheets reuse through pr.
			b.SetPlotSettings(ref current2, ref layout, ref plotSettings, ref pr, numSheet == 1);
			plotInfo.OverrideSettings = plotSettings;
			plotInfoValidator.Validate(plotInfo);
			if (numSheet == 1)
			{
				ppd.OnBeginPlot();
				ppd.IsVisible = true;
				pe.BeginPlot(ppd, null);
				pe.BeginDocument(plotInfo, lorlaVik.IO.Files.GetFileNameWithoutExtension(filename), null, 1, tofile != "", filesave);
			}
			// The sheet number is padded to two digits, so sheet 3 of layout "A1" ends the caption
			// with "-A1-03".
			ppd.set_PlotMsgString(PlotMessageIndex.SheetSetProgressCaption, "Plotting: " + lorlaVik.IO.Files.GetFileNameWithoutExtension(filename) + "-" + layout.LayoutName + "-" + numSheet.ToString("00"));
			ppd.OnBeginSheet();
			ppd.LowerSheetProgressRange = 0;
			ppd.UpperSheetProgressRange = 100;
			ppd.SheetProgressPos = 0;
			PlotPageInfo pageInfo = new PlotPageInfo();
			pe.BeginPage(pageInfo, plotInfo, numSheet == idsall, null);
			pe.BeginGenerateGraphics(null);
			ppd.SheetProgressPos = 50;
			pe.EndGenerateGraphics(null);
			pe.EndPage(null);
			ppd.SheetProgressPos = 100;
			ppd.PlotProgressPos = numSheet;
			ppd.OnEndSheet();
			// Advanced by reference so that the next call plots the following page.
			numSheet++;
			transaction.Commit();
		}
	}
}
