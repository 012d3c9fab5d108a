/*
 * Public static fields hold the selection state: name and layer filter strings, their overwrite
 * counterparts, the ContinueSelect and FistSelect flags and an ordered layout list. Every caller
 * in the process shares one copy of these fields. Beside them are extension methods that turn a
 * FindWhat or SelectObject into BlockToPlot lists. As written, the methods return null or false.
 */
using EVVEFEN;
using lorlaVik.AutoCad;
using lorlaVik;

namespace AutoToc;
/// <summary>
/// Same member set as EVVEFEN.CountingThePlotExtents in another namespace; callers reach the one their
/// using directives bring in.
/// </summary>
internal static class CountingThePlotExtents
{
    public static string OverwriteSelectedNames;
    public static string OverwriteSelectedLayers;
    public static string SelectedNames;
    public static string SelectedLayers;
    public static bool ContinueSelect;
    public static bool FistSelect;
    public static List<string> LayoutArranged;
    public static bool Eq(this BlockToPlot x, BlockToPlot B)
    {
        return default;
    }
    public static List<BlockToPlot> CountAllTheBlock(this FindWhat fw, SelectObject sel = SelectObject.All)
    {
        return null;
    }

    public static List<string> GetLayoutArranged() { return null; }
    public static List<BlockToPlot> CountingPlotIntheSame(this FindWhat findWhat, SelectObject sel = SelectObject.All)
    {
        return null;
    }
    public static List<BlockToPlot> GetAllBlockOrPolyline(this SelectObject sel, params string[] ctabs)
    {
        return null;
    }
}
