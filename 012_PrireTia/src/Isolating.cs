/*
 * Isolates groups of tagged entities by toggling their Visible flag in the current document.
 * BRT_ISO_By_PipeType collects the layers of the items in the implied selection. It then keeps
 * visible only curves on those layers, block references within 10 units of such a curve, and 3D
 * solids on those layers; BRT_Un_ISO_By_PipeType makes the same tagged sets visible again.
 * IsoOnOff and IsoReset work on entities of the block table record, marking or restoring them.
 * Each method locks the document and commits a single transaction.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using System.Collections.Generic;
using System.Linq;

namespace PrireTia
{
    internal static class Isolating
    {
        public static void BRT_ISO_By_PipeType()
        {
            Document doc = EDs.DOC();
            Editor ed = doc.Editor;

            // Works only on an existing pickfirst selection; the user is not prompted, and the
            // method returns if none exists.
            PromptSelectionResult psr = ed.SelectImplied();
            if (psr.Status != PromptStatus.OK) return;

            List<ItemSegment> Is = BRTCountExtensions.ReadProfiles(psr.IDS().ToList(), Matrix3d.Identity);
            if (Is.Count == 0) return;

            // Layer names act as the pipe-type key: visibility below is decided by exact layer
            // membership.
            List<string> layers = Is.Select(x => x.Layer).Distinct().ToList();

            EDs.WriteLine("Selected PipeType is: " + string.Join(", ", layers));

            List<ObjectId> osc = Selects.SelectAll(ed, 0, "*LINE,INSERT", -3, 1001, "MIVELIA.BRT.BC,MIVELIA.BRT.B1,MIVELIA.BRT.B2,MIVELIA.BRT.B3,MIVELIA.BRT.B5,MIVELIA.BRT.BC");
            if (osc.Count == 0) return;

            BlockReference br;
            Curve c;

            // Solids are gathered before the lock, so the selection reflects the drawing as it was
            // on entry.
            List<ObjectId> os3ds = Selects.SelectAll(ed, 0, "3DSOLID", -3, 1001, "MIVELIA.BRT.3DSOLID");
            EDs.Princ("s3ds=" + os3ds.Count);

            using (doc.LockDocument())
            {
                Database db = doc.Database;

                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    List<BlockReference> brs = new List<BlockReference>();
                    List<Curve> bcs = new List<Curve>();

                    foreach (ObjectId oid in osc)
                    {
                        // Opened for write because curves change visibility here and block
                        // references change it in the second pass.
                        DBObject ob = tr.GetObject(oid, OpenMode.ForWrite);
                        if ((c = ob as Curve) != null)
                        {

                            ItemSegment its = new ItemSegment(c);


                            // Curves on an empty layer name are hidden along with those on
                            // unselected layers.
                            if (its.Layer != ""
                                && layers.Contains(its.Layer))
                            {
                                c.Visible = true;
                                bcs.Add(c);
                            }
                            else
                            {
                                c.Visible = false;
                            }
                        }
                        else if ((br = ob as BlockReference) != null)
                        {
                            brs.Add(br);
                        }

                    }


                    // This runs only after all curves have been sorted, so bcs is complete. A
                    // block whose insertion point lies 7 units from a visible curve stays visible;
                    // at 12 units it is hidden.
                    foreach (BlockReference br1 in brs)
                    {
                        br1.Visible = bcs.Any(x => x.MinDist(br1.Position) < 10);
                    }

                    foreach (ObjectId oid in os3ds)
                    {
                        Entity e = tr.GetObject(oid, OpenMode.ForWrite) as Entity;
                        e.Visible = layers.Contains(e.Layer);
                    }

                    tr.Commit();
                }
            }
        }



        /// <summary>
        /// Needs no selection: every tagged curve, block reference and solid is shown regardless of
        /// pipe type.
        /// </summary>
        public static void BRT_Un_ISO_By_PipeType()
        {
            Document doc = EDs.DOC();
            Editor ed = doc.Editor;

            List<ObjectId> osc = Selects.SelectAll(ed, 0, "*LINE,INSERT", -3, 1001, "MIVELIA.BRT.BC,MIVELIA.BRT.B1,MIVELIA.BRT.B2,MIVELIA.BRT.B3,MIVELIA.BRT.B5,MIVELIA.BRT.BC");
            if (osc.Count == 0) return;


            List<ObjectId> os3ds = Selects.SelectAll(ed, 0, "3DSOLID", -3, 1001, "MIVELIA.BRT.3DSOLID");


            using (doc.LockDocument())
            {
                Database db = doc.Database;

                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    foreach (ObjectId oid in osc)
                    {
                        if (!(tr.GetObject(oid, OpenMode.ForWrite) is Entity ety)) continue;

                        ety.Visible = true;
                    }

                    foreach (ObjectId oid in os3ds)
                    {
                        Entity ety = tr.GetObject(oid, OpenMode.ForWrite) as Entity;

                        ety.Visible = true;
                    }

                    tr.Commit();
                }
            }
        }




        public static void IsoOnOff(this IsoType type, bool Visible)
        {
            Document doc = EDs.DOC();
            using (doc.LockDocument())
            {
                Editor ed = doc.Editor;
                Database db = doc.Database;

                // Only the XData application name is filtered, so tagged entities of any type are
                // found.
                List<ObjectId> oids = Selects.SelectAll(ed, -3, 1001, "MIVELIA.BRT.ISO");

                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    ObjectId curs = db.CurrentSpaceId;
                    BlockTableRecord curms = tr.GetBlockTableRecord(OpenMode.ForWrite);

                    int add = 0;

                    if (oids.Count > 0)
                    {

                        foreach (ObjectId oid in oids)
                        {
                            Entity ety = tr.GetObject(oid, OpenMode.ForWrite) as Entity;

                            // Entities without bounds are skipped and not counted in add.
                            if (ety == null || !ety.Bounds.HasValue) continue;

                            // Tagged entities also get color 251 and the layer ACSD_KT, whether
                            // they are being shown or hidden.
                            ety.Visible = Visible;
                            ety.ColorIndex = 251;
                            ety.SetLayer("ACSD_KT");
                            add++;
                        }
                    }
                    else if (Visible)
                    {
                        // This runs only when no tagged entity exists and Visible is true. It
                        // scans the record for hidden entities, shows them, and prepares each with
                        // IsoPrepare. With Visible false and no tagged entities, nothing changes
                        // and the message box is shown.
                        foreach (ObjectId oid in curms)
                        {
                            Entity ety = tr.GetObject(oid, OpenMode.ForWrite) as Entity;

                            if (ety == null
                                || !ety.Bounds.HasValue
                                || ety.Visible) continue;

                            ety.Visible = Visible;

                            add++;

                            ety.IsoPrepare("ACSD_KT", 251);
                        }
                    }

                    if (add > 0)
                        EDs.WriteLine("Found " + add + " object(s)");
                    else EDs.Message("Không tìm được đối tượng nào tương ứng! Vui lòng kiểm tra lại bản vẽ!");

                    // The transaction is committed even when nothing was changed.
                    tr.Commit();
                }
            }
        }

        public static void IsoReset(this IsoType type)
        {
            // Any answer other than Yes returns before the document is locked.
            if (EDs.Message("Khôi phục tất cả các đối tượng. Bạn có muốn tiếp tục không?") != System.Windows.Forms.DialogResult.Yes) return;

            Document doc = EDs.DOC();
            using (doc.LockDocument())
            {
                Editor ed = doc.Editor;
                Database db = doc.Database;

                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    ObjectId curs = db.CurrentSpaceId;
                    BlockTableRecord curms = tr.GetBlockTableRecord(OpenMode.ForWrite);

                    // Every bounded entity in the record is made visible. Only those carrying the
                    // ISO XData also get RestoreLinestyle.
                    foreach (ObjectId oid in curms)
                    {
                        Entity ety = tr.GetObject(oid, OpenMode.ForWrite) as Entity;

                        if (ety == null || !ety.Bounds.HasValue) continue;

                        ety.Visible = true;

                        if (ety.GetXDataForApplication("MIVELIA.BRT.ISO") != null)
                            ety.RestoreLinestyle();
                    }

                    tr.Commit();
                }
            }
        }


    }
}
