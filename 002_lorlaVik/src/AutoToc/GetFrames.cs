/*
 * Works out the extents of an entity used as a drawing frame, measuring block references by the
 * geometry they hold rather than by their stored bounds. GetFrame keeps a per-name cache, in the
 * caller's dictionary, of each non-dynamic block's box in block coordinates. It maps that box
 * through each reference's BlockTransform, so repeated insertions are measured once. GetRealBounds
 * reads model space of an attached xref, or else explodes the reference, skipping hatches, solids
 * and text and recursing into nested references. When neither gives a box with positive width and
 * height, it falls back to the reference's own bounds.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik;
using lorlaVik.AutoCad;

namespace AutoToc
{
    internal static class GetFrames
    {
        public static Extents3d GetFrame(this Dictionary<string, Extents3d> frame_ext, Entity d)
        {
            // Starts from the default Extents3d; errors thrown by Bounds are swallowed, so an
            // entity without computable extents still returns this value.
            Extents3d ext = new Extents3d();
            try { if (d.Bounds.HasValue) ext = d.Bounds.Value; } catch { }

            if (d is BlockReference br)
            {
                // Dynamic references bypass the cache and are measured one by one.
                if (br.IsDynamicBlock)
                    return br.GetRealBounds();

                string blkname = br.RealName();
                if (!frame_ext.ContainsKey(blkname))
                {
                    // The inverse BlockTransform stores the box in block coordinates: a reference
                    // at (100,50), scale 1, measuring (100,50)-(520,347) is cached as
                    // (0,0)-(420,297), and a later reference at (1000,0) then gives
                    // (1000,0)-(1420,297).
                    ext = br.GetRealBounds();
                    ext.TransformBy(br.BlockTransform.Inverse());
                    frame_ext.Add(blkname, ext);
                }

                // The key is always present by now, so this also runs for the reference that just
                // filled the cache.
                if (frame_ext.ContainsKey(blkname))
                {
                    ext = frame_ext[blkname];
                    ext.TransformBy(br.BlockTransform);
                }
            }

            return ext;
        }
        private static Extents3d GetRealBounds(this BlockReference br)
        {
            Extents3d ext = new Extents3d();
            bool any = false;
            // Add takes the first box as-is and unions later ones, so the zero-valued default box
            // is never merged into the result.
            void Add(Extents3d e) { if (any) ext.AddExtents(e); else ext = e; any = true; }

            bool openxref = Regs.Get<bool>(Defs.kpath, "OpenXref", false, RegTFType.YesNo);
            openxref = true;
            bool IsFromExternalReference = false;
            int objctsCount = 0;
            if (openxref)
            {
                using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    BlockTableRecord? btr = tr.GetObject(br.BlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
                    if (btr != null)
                    {
                        IsFromExternalReference = btr.IsFromExternalReference;
                        if (btr.IsFromExternalReference)
                        {
                            Database? xrdb = btr.GetXrefDatabase(false);
                            if (xrdb != null)
                            {
                                // The xref file stays locked only while its database is read,
                                // released by the using block.
                                using (XrefFileLock.LockFile(xrdb.XrefBlockId))
                                {
                                    using (Transaction xrtr = xrdb.TransactionManager.StartTransaction())
                                    {
                                        BlockTable xrbt = (BlockTable)xrtr.GetObject(xrdb.BlockTableId, OpenMode.ForRead);
                                        BlockTableRecord xrmsbtr = (BlockTableRecord)xrtr.GetObject(xrbt[BlockTableRecord.ModelSpace], OpenMode.ForRead);

                                        // Paired with RestoreForwardingXrefSymbols after the loop;
                                        // per-entity errors are swallowed inside the loop so that
                                        // call is still reached.
                                        xrdb.RestoreOriginalXrefSymbols();

                                        foreach (ObjectId obj in xrmsbtr)
                                        {
                                            try
                                            {
                                                Entity? xrent = xrtr.GetObject(obj, OpenMode.ForRead) as Entity;
                                                if (xrent != null && xrent.Bounds.HasValue)
                                                {
                                                    // Hatches, solids and text are left out of the
                                                    // frame; nested references recurse for their own
                                                    // real bounds.
                                                    if (xrent is Hatch || xrent is Solid || xrent is DBText || xrent is MText) continue;
                                                    if (xrent is BlockReference xrbr)
                                                        Add(xrbr.GetRealBounds());
                                                    else
                                                        Add(xrent.Bounds.Value);

                                                }
                                            }
                                            catch { }
                                        }
                                        xrdb.RestoreForwardingXrefSymbols();

                                    }
                                }
                            }
                        }

                        // This count gates the explode step below: definitions with 1000 or more
                        // objects skip it and fall through to the reference's bounds.
                        objctsCount = btr.OfType<ObjectId>().Count();
                    }
                    tr.Commit();
                }
            }

            // A box counts only when both width and height exceed 0.00001; xref geometry is in the
            // xref's model-space coordinates and is mapped through BlockTransform here.
            if (ext.Width() > 0.00001 && ext.Height() > 0.00001)
            {
                ext.TransformBy(br.BlockTransform);
                return ext;
            }

            if (openxref && objctsCount < 1000)
            {
                // The predicate keeps only visible entities and drops MText and DBText before
                // measuring.
                foreach (Entity obj in br.Explode((x) => x.Visible && x.GetType() != typeof(MText) && x.GetType() != typeof(DBText)))
                {
                    if (obj is BlockReference br2)
                        Add(br2.GetRealBounds());
                    else
                    {
                        if (obj is Hatch || obj is Solid || obj is DBText || obj is MText) continue;
                        try
                        {
                            if ((obj is Curve && (obj.Bounds.HasValue && obj.Width() > 0.00001 || obj.Height() > 0.00001)))
                                Add(obj.Bounds.Value);
                        }
                        catch { }
                    }
                }

                if (ext.Width() > 0.00001 && ext.Height() > 0.00001)
                {
                    return ext;
                }

            }

            // Last resort: the reference's own Bounds when present, otherwise whatever ext holds,
            // possibly the empty default.
            return !br.Bounds.HasValue || !br.Bounds.HasValue ? ext : br.Bounds.Value;

        }

    }
}
