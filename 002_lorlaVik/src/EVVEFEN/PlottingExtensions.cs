using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.PlottingServices;
using lorlaVik;

namespace EVVEFEN
{
     public static class PlottingExtensions
     {
          /// <summary>
          /// Maps each canonical media name of the device to its localized name. An empty device
          /// name gives an empty, case-insensitive map, but the map built here uses the default,
          /// case-sensitive comparer. On any error, the names gathered so far are returned.
          /// </summary>
          public static Dictionary<string, string> GetMedianames(this string pc3DeviceName)
          {
			if (string.IsNullOrEmpty(pc3DeviceName)) return new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
               var mediaNames = new Dictionary<string, string>();
               try
               {
                    // Get the plot settings validator:
                    var ps = PlotSettingsValidator.Current;
					using (var settings = new PlotSettings(false))
					{
						// Refresh the lists in PlotSettings instance:
						ps.SetPlotConfigurationName(settings, pc3DeviceName, null);

						// Get the canonical media names:
						var listForPage = ps.GetCanonicalMediaNameList(settings).Cast<string>().ToList();

						// Loop through each one:
						foreach (var s in listForPage)
						{
							// If we want the localized media names (to display 
							// in a UI list, for instance), we can get them this way:
							var cn = ps.GetLocaleMediaName(settings, s);
							// The first localized name wins when the same canonical name appears
							// twice.
							if (!mediaNames.ContainsKey(s)) mediaNames.Add(s, cn);
						}
					}	
               }
               catch
               {
               }
			return mediaNames;
          }
          /// <summary>
          /// Picks an A3 media name of the device, preferring one with bleed,
          /// and stores it when no valid media name is stored yet.
          /// </summary>
          public static string						        GetProperA3Paper(string PlotConfigName, Dictionary<string, string> cns)
          {
               // Media names are looked up from the device when none are passed in.
               if(cns == null||!cns.Any()) cns = GetMedianames(PlotConfigName) ;
               // The search order is: the first A3 name with bleed, then the first A3 name, then
               // the first entry of any kind. With no entries the result is null.
               var res2 = cns.FirstOrDefault().Value;
			   // The match is made on the localized name, not the canonical key.
			   if (cns.Any(x => x.Value.Any("bleed") && x.Value.Any("a3")))
					res2 = cns.FirstOrDefault(x => x.Value.Any("bleed") && x.Value.Any("a3")).Value;
			   else if (cns.Any(x => x.Value.Any("a3")))
					res2 = cns.FirstOrDefault(x => x.Value.Any("a3")).Value;
			// The stored name is replaced only when it is empty or not among this device's names.
			// The return value is always the freshly picked name, not the stored one.
			var regmedianame = Regs.Get(Defs.kpathIn, "CanonMediaName", res2
				, RegTFType.YesNo);
			if (cns.Any() && (regmedianame == "" || !cns.ContainsValue(regmedianame)))
                   Regs.Set(Defs.kpathIn, "CanonMediaName", res2
                    , RegTFType.YesNo);            
               return res2;
          }
          public static List<string>                        GetPlotters()
          {
               // Lists the device names in the order the plot configuration manager returns them.
               var collecion = PlotConfigManager.Devices;
               List<string> res = new List<string>();
               foreach(PlotConfigInfo item in collecion)
                    res.Add(item.DeviceName);
               return res;
          }
          public static List<string>                        GetPlotstyles()
          {
			try
			{
				// Merges color-dependent and named plot style tables, removes duplicates, then
				// adds the files found in the first folder of the printer style sheet path.
				var res = new List<string>(PlotConfigManager.ColorDependentPlotStyles.OfType<string>().Union(PlotConfigManager.NamedPlotStyles.OfType<string>()));
				dynamic acad = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication;
				string[] s = acad.Preferences.Files.PrinterStyleSheetPath.Split(';');
				// Only the first folder of the semicolon-separated path is scanned. The entries
				// added are bare file names, like the names the manager lists.
				foreach (var folder in System.IO.Directory.GetFiles(s[0]))
				{
					// Matches files ending in "tb", which covers both ctb and stb.
					if (folder.EndsWith("tb"))
					{
						var name = System.IO.Path.GetFileName(folder);
						if (!res.Contains(name))	res.Add(name);
					}
				}
					return res;
			}
			catch
			{
				// Any failure, such as a missing folder, returns an empty list, and the tables
				// already gathered are dropped too.
				return new List<string>();

			}
		}

     }
}
