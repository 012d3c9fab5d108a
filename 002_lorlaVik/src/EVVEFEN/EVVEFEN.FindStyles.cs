/*
 * Merges the colour-dependent and named plot styles known to PlotConfigManager with style files
 * found on disk, and returns an empty list on any failure.
 */
using Autodesk.AutoCAD.PlottingServices;

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;

using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace EVVEFEN
{
	internal static class PlotsettingsHelperExts
	{
		public static List<string> GetPlotstyles()
		{
			try
			{
				List<string> list = new List<string>(PlotConfigManager.ColorDependentPlotStyles.OfType<string>().Union(PlotConfigManager.NamedPlotStyles.OfType<string>()));
				dynamic acadApplication = Application.AcadApplication;
				string[] array = ((dynamic)acadApplication.Preferences.Files.PrinterStyleSheetPath).Split(';');
				// Only the first folder of the semicolon-separated style sheet path is scanned.
				string[] files = Directory.GetFiles(array[0]);
				foreach (string text2 in files)
				{
					// The suffix test is case-sensitive, so "a.ctb" and "b.stb" match but "A.CTB"
					// does not.
					if (text2.EndsWith("tb"))
					{
						if (!list.Contains(Path.GetFileName(text2)))
						{
							list.Add(Path.GetFileName(text2));
						}
					}
				}
				return list;
			}
			catch
			{
			}
			return new List<string>();
		}
	}
}
