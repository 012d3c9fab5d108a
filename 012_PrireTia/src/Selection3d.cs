/*
 * Groups solids tagged with MIVELIA.BRT.3DSOLID xdata with the two object ids that each solid
 * stores under MIVELIA.BRT.ISO, and caches those groups per database the first time a lookup runs.
 * Any id in a group then expands to the whole group. The parameterless Find3dSelection expands the
 * current selection this way and sets it back as the implied selection. Del3dSolid deletes tagged
 * solids and drops the cache entry, so the next lookup rebuilds it.
 */
namespace PrireTia;

public static class Selection3d
{
    /// <summary>
    /// Cache per database, built on first use and cleared when tagged solids are deleted. Solids added later in a session
    /// are not found.
    /// </summary>
    public static Dictionary<Database, List<List<ObjectId>>> Items = new();
    public static List<ObjectId> Find3dSelection(this List<ObjectId> input)
    {
        var ret = new List<ObjectId>();
        var acDoc = HostApplicationServices.WorkingDatabase;
        if (!Items.ContainsKey(acDoc))
        {
            var ed = Curs.Editor;
            var ids = ed.SelectAll(0, "3DSOLID,LINE", -3, 1001, "MIVELIA.BRT.3DSOLID");
            var items = new List<List<ObjectId>>();
            using (var tr = Curs.Start())
            {
                foreach (var id in ids)
                {
                    var wall = tr.GetObject(id, OpenMode.ForRead) as Entity;
                    var ids1 = wall.GetXdataIDs(0, "MIVELIA.BRT.ISO");
                    // Each group is [solid, first xdata id, second xdata id]; solids with fewer
                    // than two stored ids form no group.
                    if (ids1.Count > 1) items.Add(new List<ObjectId>() { id, ids1[0], ids1[1] });
                }
                tr.Commit();
            }
            Items.Add(acDoc, items);
        }
        if (!Items.ContainsKey(acDoc)) return [];
        var items1 = Items[acDoc];
        // An input id found in group [S, A, B] adds all three ids through AddIfs, so selecting
        // either linked object also brings in the solid.
        foreach (var id in input)
            foreach (var items2 in items1.Where(x => x.Contains(id)))
                ret.AddIfs(items2);
        return ret;
    }
    public static void Find3dSelection()
    {
        var ids = MyCommands.prcq.SelectedSet.Select(x => x.ObjectId).ToList();
        ids.AddIfs(Selects.GetImpiled(Curs.Editor));
        if (ids.Any())
        {
            var ids2 = ids.Find3dSelection();
            ids2.SetImpiled(false);
            Curs.Regen();
        }
    }
    public static void Del3dSolid()
    {
        var ed = Curs.Editor;
        var ids = Selects.GetImpiled(ed);
        // With no implied selection, every tagged solid is deleted here, and ids stays empty so
        // the later Delete is skipped; otherwise only selected entities carrying the tag are kept.
        if (ids.Count == 0) ed.DelObjectsByFilters(0, "3DSOLID,LINE", -3, 1001, "MIVELIA.BRT.3DSOLID");
        else ids = ids.Where<Entity>(x => x.GetXDataForApplication("MIVELIA.BRT.3DSOLID") != null);
        using (Curs.LockDocument())
            if (ids.Count > 0) ids.Delete();
        // The cache entry is dropped in both branches, so the next Find3dSelection rescans the
        // drawing.
        Items.Remove(HostApplicationServices.WorkingDatabase);
    }
    /// <summary>
    /// objs go straight to SelectAll as alternating type-code and value pairs, and the matches are
    /// deleted under a document lock.
    /// </summary>
    public static void DelObjectsByFilters(this Editor ed, params object[] objs)
    {
        var ids1 = ed.SelectAll(objs);
        if (ids1.Count > 0)
            using (Curs.LockDocument())
                if (ids1.Count > 0) ids1.Delete();
    }
}
