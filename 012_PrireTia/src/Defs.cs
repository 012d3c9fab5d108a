/*
 * Holds the plugin's shared constants: registry key paths, names used for blocks, xdata and
 * styles, the window caption, and resource drawing paths worked out from the running assembly's
 * folder. Static fields initialize in text order, so each path field depends on those declared
 * above it.
 */
#region Namespaces

using System.Reflection;
using Autodesk.AutoCAD.GraphicsInterface;
using lorlaVik;
using System.IO;

#endregion
namespace PrireTia
{
    public static class Defs
    {
        public enum ExportType
        {
            XLSX, BRT
        }
        public const int MaxSyncCount = 1000;
        public const string ppath = "MIVELIA\\BR\\Params\\";
        public const string kpath = "MIVELIA\\BR";
        public static string StoryBlock { get; set; } = "welvaRel.StoryBlock";

        public const string B1 = "MIVELIA\\BR\\B1";
        public const string Developer = "MIVELIA\\BR\\Developer";
        public const string Caption = "BR Tool 2023 | AutoLISP thật là đơn giản";
        public const bool IsConst5mm = true;
        public const string AJSBRTBC = "MIVELIA.BRT.BC";
        public const string AutoHideQuickBRT = "AutoHideQuickBRT";
        public const string AJSBRTB1 = "MIVELIA.BRT.B1";
        public const string AJSBRTB2 = "MIVELIA.BRT.B2";
        public const string AJSBRTB3 = "MIVELIA.BRT.B3";
        public const string AJSBRTB4 = "MIVELIA.BRT.B4";
        public const string AJSBRTB5 = "MIVELIA.BRT.B5";
        public const string AJSBRTB9 = "MIVELIA.BRT.B9";
        public const string AJSBRTB10 = "MIVELIA.BRT.B10";
        public const string SOLID = "MIVELIA.BRT.3DSOLID";
        public const string ISO = "MIVELIA.BRT.ISO";
        public const string CISO = "MIVELIA.BRT.COLORISO";
        public const string BRTTextStyle = "BRT.TextStyle";
        internal const double d3 = 3;
        /// <summary>
        /// Must stay above the paths that use it: declared later, it would still be null when they
        /// initialize and Path.Combine would throw.
        /// </summary>
        static string assemblyFolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        public static string DWG = Path.Combine(assemblyFolder, "Resources\\Thu vien.dwg");
        /// <summary>
        /// DWG looks in Resources under the assembly folder, while DWGDefault and Sample go one
        /// folder up; with the assembly in P\bin, DWGDefault is P\Resources\Thu vien.dwg and
        /// BMPDefault below becomes P\Resources\Icons.
        /// </summary>
        static public string DWGDefault = Path.Combine(Path.GetDirectoryName(assemblyFolder), "Resources\\Thu vien.dwg");
        static public string Sample = Path.Combine(Path.GetDirectoryName(assemblyFolder), "Resources\\HSTD.Sample.dwg");
        static public string BMPDefault = Path.Combine(Path.GetDirectoryName(DWGDefault), "Icons");
        /// <summary>
        /// Set once when the type initializes, by calling Vie, which reads the registry.
        /// </summary>
        static bool vie = Vie();
        public static FontDescriptor FontFileName = new FontDescriptor("HGPGothicE", false, false, 0, 34);

        /// <summary>
        /// True only when the Language value that Regs.Get returns under kpath in HKCU equals VIE.
        /// </summary>
        public static bool Vie()
        {
            return Regs.Get(Defs.kpath, "Language", "VIE",  RegTFType.HKCU) == "VIE";
        }
    }

}
