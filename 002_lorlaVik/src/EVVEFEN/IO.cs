/*
 * Declares D2PSave, a data holder that groups a BlockToPlot list with plot settings: model and
 * layout flags, file path, overwrite, plotter, media, plot style, scale, centring, count, sort
 * mode, and the LastBlock and LastLayer strings. It sits alongside two D2PMain extension methods
 * named bSaveFile_Click and bOpenFile_Click.
 */
using System.Collections.Generic;

namespace EVVEFEN
{
    public static class IO
    {
        public static void bSaveFile_Click(this D2PMain d2p, bool full)
        {
        }

        public static void bOpenFile_Click(this D2PMain d2p, bool full)
        {
        }
    }
    public class D2PSave
    {
        public List<BlockToPlot> FileList { get; set; }

        public bool PlotModel { get; set; }
        public bool PlotLayout { get; set; }
        public string FilePath { get; set; }
        public bool OverWrite { get; set; }
        public string PlotConfigName { get; set; }
        public string CanonMediaName { get; set; }
        public string PlotSytle { get; set; }
        public string ScaleFactor { get; set; }
        public string PlotCentered { get; set; }
        public string NumberPlot { get; set; }
        public string SortMode { get; set; }
        public string LastBlock { get; set; }
        public string LastLayer { get; set; }
    }
}
