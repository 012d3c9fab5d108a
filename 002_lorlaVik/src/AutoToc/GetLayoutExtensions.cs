/*
 * Builds the list of entries to plot from a database, reading everything inside one transaction.
 * It returns either every layout, sorted by tab order, or every named view tied to a layout,
 * sorted by that layout's tab order and then by a number taken from the view name. Each entry is a
 * BlockToPlot holding object IDs, names, tab order and the FindWhat used.
 */
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik;
using lorlaVik.AutoCad;

namespace AutoToc
{
    internal static class GetLayoutExtensions
    {
        public static string GetSelectionList(this FindWhat fw)
        {
            string ret = "";

            return ret;
        }

        /// <summary>
        /// FindWhat values other than Layout and View yield an empty list.
        /// </summary>
        public static List<BlockToPlot> GetLayouts(this FindWhat fw, Database db, bool addmodel = false)
        {
            List<BlockToPlot> pts = new List<BlockToPlot>();
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                if (fw == FindWhat.Layout)
                {
                    DBDictionary? layouts = tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead, false) as DBDictionary;

                    foreach (DBDictionaryEntry item in layouts)
                    {
                        Layout? layout = tr.GetObject(item.Value, OpenMode.ForRead) as Layout;
                        pts.Add(new BlockToPlot() { Layout = item.Value, LayoutName = item.Key, TabOrder = layout.TabOrder, FindWhat = fw });
                    }
                    // Model is excluded unless addmodel is true; sorting by TabOrder follows the
                    // layout tabs' order.
                    pts = (addmodel ? pts : pts.Where(x => !x.LayoutName.Any("model"))).OrderBy(x => x.TabOrder).ToList();
                }
                else if (fw == FindWhat.View)
                {
                    ViewTable? views = tr.GetObject(db.ViewTableId, OpenMode.ForRead) as ViewTable;
                    int xx = 0;
                    ("inside=" + xx++).Princ();
                    foreach (ObjectId id in views)
                    {
                        ("inside=" + xx++).Princ();
                        ViewTableRecord? view = tr.GetObject(id, OpenMode.ForRead) as ViewTableRecord;
                        // Views whose Layout is null are skipped, so only views placed on a layout
                        // are listed.
                        if (view.Layout != ObjectId.Null)
                        {
                            Layout? layout = tr.GetObject(view.Layout, OpenMode.ForRead) as Layout;
                            pts.Add(new BlockToPlot() { View = id, ViewName = view.Name, Layout = view.Layout, LayoutName = layout.LayoutName, FindWhat = fw, TabOrder = layout.TabOrder });
                        }
                    }
                    // Within one layout, views "2" and "10" sort numerically as 2 then 10. A
                    // non-numeric name uses GetIncrement when that yields a positive integer,
                    // otherwise the view's position in the list before sorting.
                    pts = pts.OrderBy(x => x.TabOrder).ThenBy(p => p.ViewName.IsInteger() ? p.ViewName.ToInt(0) : p.ViewName.GetIncrement().ToInt(-1) > 0 ? p.ViewName.GetIncrement().ToInt(-1) : pts.IndexOf(p)).ToList();
                }

                tr.Commit();
            }

            return pts;

        }
    }




}
