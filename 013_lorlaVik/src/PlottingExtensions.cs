using System; // For exception handling

using Autodesk.AutoCAD.DatabaseServices; // For using Database object
using Autodesk.AutoCAD.PlottingServices; // For accessing PlotConfigManager
using System.Collections.Specialized; // For using a StringCollection object
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Internal;

namespace lorlaVik
{
    public static class PlottingExtensions
    {
        /// <summary>
        /// Use a plotconfigdevice to retrieve a list of media (papersizes)
        /// </summary>
        public static List<string> GetMedianames(string pc3DeviceName)
        {
            List<String> medianames = new List<String>();
            try
            {
                // Call the function for getting plotsettings and modifying it
                PlotSettingsValidator PSV = PlotSettingsValidator.Current;
                // A temporary settings object is enough to ask the validator which media the
                // device offers; it is disposed after the query.
                using (PlotSettings ps = new PlotSettings(false))
                {
                    // Passing null as the media name leaves the paper size to the validator.
                    PSV.SetPlotConfigurationName(ps, pc3DeviceName, null);
                    medianames = PSV.GetCanonicalMediaNameList(ps).Cast<string>().ToList<string>();
                }
            }
            catch
            {
            }
            // If the device name is unknown or the query throws, the empty list is returned
            // instead of an exception.
            return medianames;
        }

        public static List<String> GetPlotters()
        {
            // Get the plot devices from the plot configuration manager
            PlotConfigInfoCollection plotConfigList = PlotConfigManager.Devices;
            List<string> plotters = new List<string>();
            // Device names come in the order the configuration manager lists them, with no
            // filtering or sorting.
            foreach (PlotConfigInfo plotConfig in plotConfigList)
            {
                plotters.Add(plotConfig.DeviceName);
            }
            return plotters;
        }

        public static List<String> GetPlotstyles()
        {
            // Get the color dependent plot styles from the plot configuration manager
            StringCollection plotConfigList = PlotConfigManager.ColorDependentPlotStyles;
            List<string> plotters = new List<string>();
            // Only color-dependent style tables are listed; named plot styles are left out.
            foreach (string plotConfig in plotConfigList)
            {
                plotters.Add(plotConfig);
            }
            return plotters;
        }
    }
}
