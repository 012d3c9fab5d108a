/*
 * Extensions on FindWhat for a selection list string and for layout frames read from a database.
 * As written both return null.
 */
using Autodesk.AutoCAD.DatabaseServices;
using EVVEFEN;
using lorlaVik.AutoCad;

namespace AutoToc;
internal static class GetLayoutExtensions
{
    public static string GetSelectionList(this FindWhat fw)
    {
        return null;
    }

    public static List<BlockToPlot> GetLayouts(this FindWhat fw, Database db, bool addmodel = false)
    {
        return null;
    }
}
