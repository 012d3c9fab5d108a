/*
 * Hides or shows entities the user selects, in one locked transaction. SelectObjectToOff takes a
 * selection from the editor and passes it to IsolateOff, whose add flag chooses the direction:
 * true applies IsoPrepare and hides, false restores the linestyle, removes ISO xdata and shows.
 * The static ColorOffIDS list, with Reset and Undo, is shared state these methods do not fill.
 */
#region Namespaces
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.GraphicsInterface;
using lorlaVik;
using lorlaVik.AutoCad;

#endregion

namespace PrireTia
{
    internal static class OnOffBySelection
    {
        public static List<ObjectIdCollection> ColorOffIDS = new List<ObjectIdCollection>();

        public static void Reset()
        {
            ColorOffIDS = new List<ObjectIdCollection>();
        }

        public static void Undo()
        {
            if (ColorOffIDS.Count > 0) ColorOffIDS = ColorOffIDS.SkipLast().ToList();
        }

        public static void SelectObjectToOff(this IsoType type, bool add)
        {
            var ed = Curs.Editor;
            ObjectIdCollection ids = ed.Select();
            IsolateOff(ids,add);
        }
        public static void IsolateOff(this ObjectIdCollection ids, bool add)
        {
            var doc = EDs.DOC();
            {
                using (doc.LockDocument())
                {
                    var db = doc.Database;
                    using (Transaction tr = db.TransactionManager.StartTransaction())
                    {
                        BlockTableRecord btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead) as BlockTableRecord;
                        
                        foreach(ObjectId id in ids)
                        {
                            if (id.IsErased) continue;
                            // Each entity is opened for write directly, since every one that
                            // passes the checks is changed.
                            var ent = tr.GetObject(id, OpenMode.ForWrite) as Entity;
                            // Entities with no bounds are skipped in both directions.
                            if (ent == null || ent.Bounds == null) continue;
                            if (add)
                            {
                                ent.IsoPrepare("ACSD_KT", 251);
                                ent.Visible = false;
                            }
                            else
                            {
                                ent.RestoreLinestyle();
                                // Defs.ISO names the xdata application whose entries are removed,
                                // so showing an entity also clears that data.
                                ent.RemoveXdata(Defs.ISO);
                                ent.Visible = true;
                            }
                        }



                        tr.Commit();
                    }
                }
            }
        }

    }
}
