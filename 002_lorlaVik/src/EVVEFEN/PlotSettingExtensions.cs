/*
 * Fills a PlotSettings override for one plotted block. It starts from the layout's own settings
 * and then applies stored preferences: device and paper, rotation, plot area, style sheet, scale
 * and centering. The plot area follows the shared PlotObject field, giving a window around the
 * block extents, the whole layout, or the block's named view. DefaultExtension maps a device name
 * to an output file extension.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

using lorlaVik;
using lorlaVik.AutoCad;

using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;

using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace EVVEFEN
{
	internal static class PlotSettingExtensions
	{
		/// <summary>
		/// This field is shared by every call. Any value other than Layout or View, including the
		/// default Extents, plots a window around the block.
		/// </summary>
		public static PlotType PlotObject = PlotType.Extents;

		public static void SetPlotSettings(this BlockToPlot b, ref PlotSettingsValidator psv, ref Layout layout, ref PlotSettings ps, ref PlotRotation pr, bool first)
		{
			// Copying first keeps every layout setting that the steps below leave untouched.
			ps.CopyFrom(layout);
			AutoCad.EDs.Princ("OverrideSettings Preparing at: Type=" + ps.PlotType + " PlotObject=" + PlotObject + " LayoutName=" + layout.LayoutName + " OverWrite=" + Regs.Get<string>(Defs.kpathIn, "OverWrite", "Yes").IsTrue());
			string text = Regs.Get<string>(Defs.kpathIn, "PlotConfigName", "DWG to PDF.pc3");
			string text2 = Regs.Get<string>(Defs.kpathIn, "CanonMediaName", "ISO_full_bleed_A3_(297.00_x_420.00_MM)");
			AutoCad.EDs.Princ("PlotConfigName=" + text + "/" + ps.PlotConfigurationName + " CanonMediaName=" + text2 + "/" + ps.CanonicalMediaName);
			// An empty device or media name shows a message and throws, which ends Plot before it
			// validates or begins the page.
			if (text2 != "" && text != "")
			{
				if (text != ps.PlotConfigurationName || text2 != ps.CanonicalMediaName)
				{
					// The stored media name is looked up among the dictionary's values, and its
					// key is passed as the canonical name. If the name is absent, the device is
					// left unchanged.
					Dictionary<string, string> medianames = PlottingExtensions.GetMedianames(text);
					if (medianames.Count > 0 && medianames.ContainsValue(text2))
					{
						text2 = medianames.FirstOrDefault((KeyValuePair<string, string> x) => x.Value.Eq(text2)).Key;
						psv.SetPlotConfigurationName(ps, text, text2);
					}
				}
			}
			else
			{
				MSG.Show("Cannot set Printer/Plotter " + text + " and Paper Size " + text2, Defs.Caption);
				throw new Exception("Cannot set Printer/Plotter " + text + " and Paper Size " + text2);
			}
			psv.SetPlotRotation(ps, pr);
			if (PlotObject != PlotType.Layout && PlotObject != PlotType.View)
			{
				// The block extents are shifted by the TARGET point in WCS. For example, a minimum
				// corner at (100,50) with target (10,0) becomes (90,50). Min and Max then order
				// the corners.
				Point3d point3d = (Point3d)Application.GetSystemVariable("TARGET");
				point3d = point3d.ToWCS();
				Extents3d extents3d = b.Extents3d;
				Point3d point3d2 = new Point3d(extents3d.MinPoint.X - point3d.X, extents3d.MinPoint.Y - point3d.Y, 0.0);
				Point3d point3d3 = new Point3d(extents3d.MaxPoint.X - point3d.X, extents3d.MaxPoint.Y - point3d.Y, 0.0);
				Point2d point2d = new Point2d(point3d2.X, point3d2.Y);
				Point2d point2d2 = new Point2d(point3d3.X, point3d3.Y);
				Extents2d windowArea = new Extents2d(Math.Min(point2d.X, point2d2.X), Math.Min(point2d.Y, point2d2.Y), Math.Max(point2d.X, point2d2.X), Math.Max(point2d.Y, point2d2.Y));
				psv.SetPlotWindowArea(ps, windowArea);
				if (ps.PlotType != PlotType.Window)
				{
					psv.SetPlotType(ps, PlotType.Window);
				}
				AutoCad.EDs.Princ("E2d: " + windowArea.Width() + "," + windowArea.Height() + "/" + ps.PlotPaperSize);
				// This catches a window whose orientation differs from the paper, such as a 400 x
				// 200 window on 297 x 420 paper. Only the first sheet rotates by 90 degrees, and
				// pr carries that rotation to later sheets.
				if (windowArea.Width() < windowArea.Height() && ps.PlotPaperSize.X > ps.PlotPaperSize.Y || windowArea.Width() > windowArea.Height() && ps.PlotPaperSize.X < ps.PlotPaperSize.Y)
				{
					AutoCad.EDs.Princ("try to rotate");
					if (first)
					{
						pr = PlotRotation.Degrees090;
						psv.SetPlotRotation(ps, pr);
					}
				}
				AutoCad.EDs.Princ(ps.PlotRotation);
			}
			else if (PlotObject == PlotType.Layout)
			{
				if (ps.PlotType != PlotType.Layout)
				{
					psv.SetPlotType(ps, PlotType.Layout);
				}
			}
			else if (PlotObject == PlotType.View)
			{
				psv.SetPlotViewName(ps, b.ViewName);
				if (ps.PlotType != PlotType.View)
				{
					psv.SetPlotType(ps, PlotType.View);
				}
			}
			AutoCad.EDs.Princ("prt=" + text + "/" + ps.PlotConfigurationName + " cn=" + text2 + "/" + ps.CanonicalMediaName);
			// The style sheet, scale and centering are overridden only when OverWrite is set.
			if (Regs.Get<string>(Defs.kpathIn, "OverWrite", "Yes").IsTrue())
			{
				text = Regs.Get<string>(Defs.kpathIn, "PlotStyle", "None");
				if (text != "" && !text.Any("None"))
				{
					if (text != "" && text != "None")
					{
						// A style sheet missing from the validator's list is reported and left as
						// copied from the layout.
						StringCollection plotStyleSheetList = psv.GetPlotStyleSheetList();
						if (plotStyleSheetList.Contains(text))
						{
							psv.SetCurrentStyleSheet(ps, text);
						}
						else
						{
							EDs.WriteLine("Not found StyleSheet: " + text);
						}
					}
					AutoCad.EDs.Princ("SetCurrentStyleSheet=" + ps.CurrentStyleSheet);
				}
				text = Regs.Get<string>(Defs.kpathIn, "ScaleFactor", "None");
				if (ps.PlotType != PlotType.Layout && PlotObject != PlotType.Layout && !text.Any("None"))
				{
					AutoCad.EDs.Princ("ScaleFactor prt=" + text);
					// "Fit" scales to fit the paper. A positive number n gives a custom scale of 1
					// mm to n drawing units, so "50" plots at 1:50. Both are skipped for layout
					// plots.
					if (text.Any("Fit"))
					{
						psv.SetUseStandardScale(ps, useStandardScale: false);
						psv.SetStdScaleType(ps, StdScaleType.ScaleToFit);
					}
					else if (Maths.ToDouble(text) > 0.0)
					{
						psv.SetPlotPaperUnits(ps, PlotPaperUnit.Millimeters);
						psv.SetCustomPrintScale(ps, new CustomScale(1.0, Maths.CDouble(text)));
					}
				}
				if (ps.PlotType != PlotType.Layout && PlotObject != PlotType.Layout && Regs.Get<string>(Defs.kpathIn, "PlotCentered", "Auto").IsTrue())
				{
					psv.SetPlotCentered(ps, value: true);
				}
			}
			AutoCad.EDs.Princ("OverrideSettings Finished");
		}

		/// <summary>
		/// The checks run in order and a later match wins. So "DWG to PDF.pc3" gives "pdf", and a
		/// name with no known token returns def.
		/// </summary>
		public static string DefaultExtension(this string plcn, string def = "")
		{
			string result = def;
			if (plcn.ToUpper().Contains("PDF"))
			{
				result = "pdf";
			}
			if (plcn.ToUpper().Contains("DWF"))
			{
				result = "dwf";
			}
			if (plcn.ToUpper().Contains("XPS"))
			{
				result = "xps";
			}
			if (plcn.ToUpper().Contains("JPG"))
			{
				result = "jpg";
			}
			if (plcn.ToUpper().Contains("PNG"))
			{
				result = "png";
			}
			return result;
		}
	}
}
