/*
 * Holds shared constants, registry paths and lookup tables for the plotting and drawing-list
 * tools. These include display names for each plot sort order and a map from the ACADVER value to
 * a product name. The language choice is read from the registry on every call to Vie, while the
 * sort-order names are fixed once from the static vie flag when the class initializes.
 */
using System.Collections.Generic;
using System.Windows;
using System.Linq;
using lorlaVik;

namespace EVVEFEN
{
    internal class Defs
    {
        public const string Layer = "MIVELIA PTPB";
        public const string DicName = "MIVELIA.PTPB";

        internal static bool vie = true;
        public static string kpath = "sxCAD\\EVVEFEN";
        /// <summary>
        /// Built from kpath at type initialization, so assigning kpath later does not change these
        /// two paths.
        /// </summary>
        internal static string kpathIn = kpath + "\\In";
        internal static string kpathDM = kpath + "\\DMBV";

        public static string AppName = "EVVEFEN";
        public static string Caption = "Biên tập bản vẽ - sxCAD";

        public static bool Vie()
        {
            // Compares the registry value under the In path with VNI; any other value selects
            // English labels.
            return (Regs.Get<string>(kpathIn, "Language", "VNI", RegTFType.YesNo) == "VNI");
        }
        /// <summary>
        /// Labels are chosen from vie, which is true at initialization, not from Vie(), so they do
        /// not follow the registry language setting.
        /// </summary>
        public static Dictionary<SortPlotOrderType, string> SortPlotOrderName = new Dictionary<SortPlotOrderType, string>
        {
            {SortPlotOrderType.Row, vie?"Hàng":"Row"},
            {SortPlotOrderType.Column, vie?"Cột":"Column"},
            {SortPlotOrderType.RowR, vie?"Hàng (Dưới lên)":"Row (B to T)"},
            {SortPlotOrderType.L2R_T2B, vie?"T => P, T => D":"L to R, T to B"},
            {SortPlotOrderType.LeftToRight, vie?"Trái sang Phải":"Left To Right"},
            {SortPlotOrderType.RightToLeft, vie?"Phải sang Trái":"Right To Left"},
            {SortPlotOrderType.TopToBottom, vie?"Trên xuống Dưới":"Top To Bottom"},
            {SortPlotOrderType.BottomToTop, vie?"Dưới lên Trên":"Bottom To Top"},
            {SortPlotOrderType.Fence, vie?"Theo tuyến":"Fence"},
        };

        public static string GetAcadXXXX
        {
            get
            {
                string ver = AutoCad.Sysvar.String("ACADVER");
                // Looks up the running version string; an unknown or null value falls back to the
                // first entry the dictionary enumerates instead of failing.
                return (ver != null && AcadVers.ContainsKey(ver)) ? AcadVers[ver] : AcadVers.FirstOrDefault().Value;
            }
        }
        public static int GetAcadYear
        {
            get
            {
                string ver = AutoCad.Sysvar.String("ACADVER");
                return ((ver != null && AcadVers.ContainsKey(ver)) ? AcadVers[ver] : AcadVers.FirstOrDefault().Value)
                .GetIncrement().ToInt();
            }
        }
        public static Dictionary<string, string> AcadVers = new Dictionary<string, string>
        {
            {"25.0s (LMS Tech)",  "AutoCAD 2025"},
            {"24.3s (LMS Tech)",  "AutoCAD 2024"},
            {"24.2s (LMS Tech)",  "AutoCAD 2023"},
            {"24.1s (LMS Tech)",  "AutoCAD 2022"},
            {"24.0s (LMS Tech)",  "AutoCAD 2021"},
            {"23.1s (LMS Tech)",  "AutoCAD 2020"},
            {"23.0s (LMS Tech)",  "AutoCAD 2019"},
            {"22.0s (LMS Tech)",  "AutoCAD 2018"},
            {"21.0s (LMS Tech)",  "AutoCAD 2017"},
            {"20.1s (LMS Tech)",  "AutoCAD 2016"},
            {"20.0s (LMS Tech)",  "AutoCAD 2015"},
            {"19.1s (LMS Tech)",  "AutoCAD 2014"},
            {"19.0s (LMS Tech)",  "AutoCAD 2013"},
            {  "18.2s (LMS Tech)",  "AutoCAD 2012"},
            {"18.1s (LMS Tech)",  "AutoCAD 2011"},
            {"18.0s (LMS Tech)",  "AutoCAD 2010"},
            {"17.2s (LMS Tech)",  "AutoCAD 2009"},
            {"17.1s (LMS Tech)",  "AutoCAD 2008"},
            {"17.0s (LMS Tech)",  "AutoCAD 2007"},
            {"16.2s (LMS Tech)",  "AutoCAD 2006"},
            {"16.1s (LMS Tech)",  "AutoCAD 2005"},
        };
        /// <summary>
        /// Static initializers run in textual order, so AcadVers is already filled when this calls
        /// GetAcadXXXX; moving this line above the dictionary would make the lookup run against a
        /// null dictionary during type initialization.
        /// </summary>
        public static string AcadVer = GetAcadXXXX;
    }
}
