/*
 * Holds two constants and two settable statics. Excel holds the COM ProgID string and can be
 * reassigned only from within this assembly.
 */
namespace lorlaVik.Initial
{
    public static class Defs
    {
        public const string Caption = "lorlaVik 2023 from vallaVan";
        public const string kpath = "MIVELIA\\lorlaVik\\";
        public static bool Vie = false;
        public static string Excel { get; internal set; } = "Excel.Application";
    }
}
