/*
 * Lets the user pick one entity, then applies IsoPrepare to every visible entity in the current
 * space that shares its color, layer or lineweight, as the IsoType chooses. SelectMultipleOff
 * takes the pick and hands it to Isolate, which scans inside a document lock and one transaction.
 * The static ColorOff list, with Reset and Undo, is shared state the shown methods never fill.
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
    internal static class ColorOnOffs
    {
        public static List<short> ColorOff = new List<short>();

        public static void Reset()
        {
            ColorOff = new List<short>();
        }

        public static void Undo()
        {
            // Undo does nothing on an empty list; otherwise the list is replaced by a new one
            // built from SkipLast.
            if (ColorOff.Count > 0) ColorOff = ColorOff.SkipLast().ToList();
        }

        public static void SelectMultipleOff(this IsoType type)
        {
            var ed = Curs.Editor;
            ObjectId id = ed.SelectSingle();
            if (id == ObjectId.Null || id.IsErased) return;
            Entity ev = id.Clone() as Entity;
            Isolate(type, ev);
        }
        static void Isolate(this IsoType type, Entity e0)
        {
            var doc = EDs.DOC();
            {
                using (doc.LockDocument())
                {
                    var db = doc.Database;
                    using (Transaction tr = db.TransactionManager.StartTransaction())
                    {
                        BlockTableRecord btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead) as BlockTableRecord;
                        var inn = 0;
                        
                        // Reference values are read once before the loop; the picked entity
                        // itself, if it lies in the current space, matches its own values and is
                        // counted.
                        var cindex = e0.RealColorIndex();
                        var lwe = e0.RealLineWeight();
                        foreach (ObjectId id in btr)
                        {
                            if (id.IsErased
                            ) continue;
                            var ent = tr.GetObject(id, OpenMode.ForRead) as Entity;;
                            if (ent == null || ent.Bounds==null || !ent.Visible) continue;
                            var b = false;
                            // Any IsoType other than these three leaves b false, so nothing is
                            // changed and the count stays 0.
                            if (type == IsoType.Color) b= ent.RealColorIndex() == cindex;
                            else if (type == IsoType.Layer) b = ent.Layer == e0.Layer;
                            else if (type == IsoType.Lineweight) b = ent.RealLineWeight() == lwe;
                            if (b)
                            {
                                // Entities are opened for read and upgraded to write only on a
                                // match; the Commit below is what keeps these changes.
                                ent.UpgradeOpen();
                                ent.IsoPrepare("ACSD_KT", 251);
                                inn++;
                            }
                        };
                        EDs.WriteLine($"{type}: Found {inn} similar object(s) has same Properties: Layer={e0.Layer} ColorIndex={cindex} LineWeight={lwe}");
                        


                        tr.Commit();
                    }
                }
            }
        }
    }
}
