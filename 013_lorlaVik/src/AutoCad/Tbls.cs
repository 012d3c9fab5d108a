/*
 * Provides static helpers over AutoCAD databases: it reads layer colour, linetype and lineweight,
 * temporarily unlocks and relocks layers, lists and searches symbol tables, and builds block
 * references, attribute references and exploded geometry from block definitions. When a definition
 * is missing from the target database, most builders read an external DWG into a side Database
 * (through TryReadFile, which can fall back to a temporary copy) and clone the definition across
 * with WblockCloneObjects. Those callers then close the side database and delete any temporary
 * copy it returned. Other members import layers, dimension styles, blocks or model-space entities
 * from a DWG, add registered applications, purge or rename blocks, and write block or drawing
 * previews as BMP files. Many overloads only fill in defaults and forward to one main
 * implementation. The static flag NotInitialBlockFromFile is the only shared state, and
 * InitialBlockId is the only method that reads it.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Windows.Data;
using lorlaVik.AutoCad.BaseObject;
using lorlaVik.IO;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Media.Imaging;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using O = Autodesk.AutoCAD.Runtime;
using W = Autodesk.AutoCAD.Windows;

namespace lorlaVik.AutoCad
{
    public static class Tbls
    {
        /// <summary>
        /// When true, InitialBlockId returns ObjectId.Null for a block missing from the target
        /// database instead of reading the DWG file. InitialBlockFromFile and InitialBlock do not
        /// check this flag, but the NewBlock, Initial, InitialAndBurst and
        /// InitialBlockFromFile(blockName, filepath) paths do, because they go through
        /// InitialBlockId.
        /// </summary>
        public static bool NotInitialBlockFromFile = false;
        ///<summary>
        ///Insert DWG file to current database as block
        ///</summary>
        public static ObjectId InsertDWGAsBlock(string fileName, string blockName)
        {
            // Returns the id of the active document's block definition named blockName. If that
            // name already exists, the file is never read. Otherwise the whole DWG is read into a
            // side database and Database.Insert copies it in as a new definition with that name.
            // On a runtime failure an alert is shown and ObjectId.Null is returned.
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            ObjectId blkRecId = ObjectId.Null;
            // The document lock covers the transaction and the Insert, which both write to the
            // active document's database. It is released when the using block ends, after the
            // commit.
            using (doc.LockDocument())
            {
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    BlockTable bt = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
                    if (bt.Has(blockName))
                    {
                        blkRecId = bt[blockName];
                    }
                    else
                    {
                        // The side database is built without default contents and without an
                        // associated document, and the using block disposes it once Insert has
                        // copied what it needs.
                        using (var sourceDb = new Database(false, true))
                        {
                            try
                            {
                                // OpenForReadAndAllShare lets the file be read while another
                                // process has it open.
                                sourceDb.ReadDwgFile(fileName, FileOpenMode.OpenForReadAndAllShare, true, "");

                                // The false argument lets Insert alter the source database, which
                                // is acceptable because sourceDb is discarded immediately
                                // afterwards.
                                blkRecId = db.Insert(blockName, sourceDb, false);
                                ed.WriteMessage("\nSUCCESS: " + blockName);
                            }
                            catch (O.Exception ex)
                            {
                                Application.ShowAlertDialog(ex.Message);
                            }
                        }
                    }
                    // The commit also runs on the failure path; nothing was written in that case,
                    // and blkRecId is still ObjectId.Null.
                    tr.Commit();
                }
            }
            return blkRecId;
        }
        public static int LayerColorIndex(string layer)
        {
            // Seven is the fallback for any exception, because the empty catch swallows all
            // failures in the lookup.
            int colorindex = 7;
            try
            {
                using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    // The layer id comes from the AddLayer extension on the working database for
                    // this name, and the record is then read in this transaction.
                    ObjectId lid = HostApplicationServices.WorkingDatabase.AddLayer(layer);
                    LayerTableRecord ltr = tr.GetObject(lid, OpenMode.ForRead) as LayerTableRecord;
                    colorindex = ltr.Color.ColorIndex;
                    tr.Commit();
                }
            }
            catch { }
            return colorindex;
        }

        public static string LayerLineType(Entity e)
        {
            // Returns the name of the linetype assigned to the entity's layer, not the entity's
            // own linetype. "Continuous" is returned when any step throws, for example when
            // e.LayerId does not open as a layer record.
            string lineweight = "Continuous";
            try
            {
                using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    LayerTableRecord ltr = tr.GetObject(e.LayerId, OpenMode.ForRead) as LayerTableRecord;
                    ObjectId lid = ltr.LinetypeObjectId;
                    LinetypeTableRecord lyr = tr.GetObject(lid, OpenMode.ForRead) as LinetypeTableRecord;
                    lineweight = lyr.Name;
                    tr.Commit();
                }
            }
            catch { }
            return lineweight;
        }

        public static LineWeight LayerLineWeight(Entity e)
        {
            // Reads the lineweight from the entity's layer record. ByLineWeightDefault is returned
            // if the lookup fails.
            LineWeight lineweight = LineWeight.ByLineWeightDefault;
            try
            {
                using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    LayerTableRecord ltr = tr.GetObject(e.LayerId, OpenMode.ForRead) as LayerTableRecord;
                    lineweight = ltr.LineWeight;
                    tr.Commit();
                }
            }
            catch { }
            return lineweight;
        }

        public static short ColorIndex(this Entity e)
        {
            // Resolves the colour an entity shows through its layer when the entity's own colour
            // is indirect. Example: ColorIndex 1 returns 1 without opening a transaction, while
            // ColorIndex 256 on a layer coloured 3 returns 3. Seven is returned if anything
            // throws.
            short colorindex = 7;
            try
            {
                colorindex = (short)e.ColorIndex;
                // Both 0 (ByBlock) and 256 (ByLayer) fall back to the entity's own layer colour.
                // ByBlock is not resolved against any block reference that contains the entity.
                if (colorindex == 0 || colorindex == 256)
                {
                    using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                    {
                        LayerTableRecord ltr = tr.GetObject(e.LayerId, OpenMode.ForRead) as LayerTableRecord;
                        colorindex = ltr.Color.ColorIndex;
                        tr.Commit();
                    }
                }
            }
            catch { }
            return colorindex;
        }

        public static int LayerColorIndex(this Entity e)
        {
            // Unlike ColorIndex, this method ignores the entity's own colour and always reads its
            // layer's colour index, with 7 as the fallback on failure.
            int colorindex = 7;
            try
            {
                using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    LayerTableRecord ltr = tr.GetObject(e.LayerId, OpenMode.ForRead) as LayerTableRecord;
                    colorindex = ltr.Color.ColorIndex;
                    tr.Commit();
                }
            }
            catch { }
            return colorindex;
        }
        public static ObjectIdCollection LockedLayers()
        {
            // Collects the ids of the working database's locked layers. The intended sequence is
            // LockedLayers, then UnLockLayers with that collection, then the work, then LockLayers
            // with the same collection.
            ObjectIdCollection lockedlayers = new ObjectIdCollection();
            using (Transaction acTrans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                LayerTable acLyrTbl =
                    acTrans.GetObject(HostApplicationServices.WorkingDatabase.LayerTableId, OpenMode.ForRead) as LayerTable;

                foreach (ObjectId acObjId in acLyrTbl)
                {
                    LayerTableRecord acLyrTblRec =
                       acTrans.GetObject(acObjId, OpenMode.ForRead) as LayerTableRecord;
                    if (acLyrTblRec.IsLocked) lockedlayers.Add(acObjId);
                }
                acTrans.Commit();
            }
            return lockedlayers;
        }
        public static void UnLockLayers(ObjectIdCollection lockedlayers)
        {
            // An empty collection returns before any transaction is started.
            if (lockedlayers.Count == 0) return;
            using (Transaction acTrans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                foreach (ObjectId acObjId in lockedlayers)
                {
                    try
                    {
                        // The layer is opened even if it is erased (openErased true) and even
                        // though it is locked (forceOpenOnLockedLayer true). Each layer's failure
                        // is swallowed, so the remaining layers are still unlocked and the
                        // transaction commits.
                        LayerTableRecord acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForWrite, true, true) as LayerTableRecord;
                        acLyrTblRec.IsLocked = false;
                    }
                    catch { }
                }
                acTrans.Commit();
            }
        }
        public static void LockLayers(ObjectIdCollection lockedlayers)
        {
            if (lockedlayers.Count == 0) return;
            using (Transaction acTrans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                foreach (ObjectId acObjId in lockedlayers)
                {
                    // Erased layers are not opened here and there is no catch. An exception on any
                    // id therefore leaves the method before Commit, and no layer in the collection
                    // is relocked.
                    LayerTableRecord acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForWrite, false, true) as LayerTableRecord;
                    acLyrTblRec.IsLocked = true;
                }
                acTrans.Commit();
            }
        }
        public static string TryReadFile(this Database db, string dwgpath)
        {
            // Returns an empty path when the DWG reads directly. If ReadDwgFile throws, the file
            // is copied to a temporary name and the copy is read instead, and that temporary path
            // is returned. Callers delete the returned path only after CloseInput or Dispose,
            // because the database may still hold the file until then.
            string oldpath = "";
            try { db.ReadDwgFile(dwgpath, FileShare.Read, true, ""); }
            catch (System.Exception e)
            {
                EDs.Princ("TryReadFile: " + e.Message);
                // Example: a drawing that cannot be opened directly is copied to a temporary name,
                // and db ends up reading that copy. The caller later sees File.Exists on the
                // returned path succeed and deletes it.
                string tmppath = Files.GetTempFileName();
                System.IO.File.Copy(dwgpath, tmppath, true);
                db.ReadDwgFile(tmppath, FileShare.Read, true, "");
                oldpath = tmppath;
            }
            return oldpath;
        }
        public static List<BlockProperties> GetAllBlock()
        {
            // Wraps every block table record in a BlockProperties, including model space, paper
            // spaces and anonymous blocks.
            List<BlockProperties> values = new List<BlockProperties>();

            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                // ObjectId.GetObject opens the table through the top transaction, which is tr
                // here.
                BlockTable bt = (BlockTable)HostApplicationServices.WorkingDatabase.BlockTableId.GetObject(OpenMode.ForRead);

                foreach (ObjectId btrId in bt)
                {
                    values.Add(new BlockProperties(btrId));
                }
                tr.Commit();
            }
            return values;
        }
        public static List<BlockProperties> GetAllBlock(bool skiplayout, bool skipanonymous = true)
        {
            List<BlockProperties> values = new List<BlockProperties>();
            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)HostApplicationServices.WorkingDatabase.BlockTableId.GetObject(OpenMode.ForRead);

                foreach (ObjectId btrId in bt)
                {
                    BlockTableRecord btr = (BlockTableRecord)btrId.GetObject(OpenMode.ForRead);
                    // Each flag selects one side rather than turning a filter off. With skiplayout
                    // false, only layout records pass; with skipanonymous false, only anonymous
                    // records pass. Example: GetAllBlock(false) returns only the layout records
                    // that are not anonymous.
                    if ((skiplayout ? !btr.IsLayout : btr.IsLayout) && (skipanonymous ? !btr.IsAnonymous : btr.IsAnonymous))
                        values.Add(new BlockProperties(btrId));
                }
                tr.Commit();
            }
            return values;
        }
        /// <summary>
        /// With the defaults, the result is the sorted names of the ordinary named blocks. The
        /// flags select records exactly as in GetAllBlock(bool, bool).
        /// </summary>
        public static List<string> GetBlockNames(bool skiplayout=true, bool skipanonymous = true)
        {
            List<string> values = new List<string>();

            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)HostApplicationServices.WorkingDatabase.BlockTableId.GetObject(OpenMode.ForRead);

                foreach (ObjectId btrId in bt)
                {
                    BlockTableRecord btr = (BlockTableRecord)btrId.GetObject(OpenMode.ForRead);
                    if ((skiplayout ? !btr.IsLayout : btr.IsLayout) && (skipanonymous ? !btr.IsAnonymous : btr.IsAnonymous))
                        values.Add(btr.Name);
                }
                tr.Commit();
            }
            values.Sort();
            return values;
        }
        public static List<string> GetLinetypeNames()
        {
            // Linetype names are returned in table iteration order and are not sorted.
            List<string> values = new List<string>();

            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                LinetypeTable bt = (LinetypeTable)HostApplicationServices.WorkingDatabase.LinetypeTableId.GetObject(OpenMode.ForRead);

                foreach (ObjectId btrId in bt)
                {
                    LinetypeTableRecord btr = (LinetypeTableRecord)btrId.GetObject(OpenMode.ForRead);
                    if (btr != null) values.Add(btr.Name);
                }
                tr.Commit();
            }
            return values;
        }
        public static List<string> GetAllBlock(string filepath)
        {
            // Lists the sorted names of the non-layout, non-anonymous blocks in an external DWG. A
            // missing file yields an empty list before any database is created.
            List<string> values = new List<string>();
            if (!File.Exists(filepath)) return values;

            Database _sourceDb = new Database(false, true);
            // fileoldpath holds the temporary copy's path when TryReadFile had to fall back to
            // one.
            string fileoldpath = _sourceDb.TryReadFile(filepath);
            using (Transaction tr = _sourceDb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);
                ObjectIdCollection bcs = new ObjectIdCollection();
                foreach (ObjectId btrId in bt)
                {
                    BlockTableRecord btr = (BlockTableRecord)tr.GetObject(btrId, OpenMode.ForRead);
                    if (btr != null && !btr.IsLayout && !btr.IsAnonymous) values.Add(btr.Name);
                }
                values.Sort();
                tr.Commit();
            }
            // CloseInput(true) loads the rest of the drawing and releases the file, which is what
            // allows the temporary copy to be deleted on the next line.
            _sourceDb.CloseInput(true);
            if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
            return values;
        }
        /// <summary>
        /// The comparison is an exact match ignoring case. Because block names are unique ignoring
        /// case, the result has zero or one element. Example: filter "door" returns ["DOOR"] when
        /// the file has a block named DOOR.
        /// </summary>
        public static List<string> GetAllBlock(string filepath, string filter) => (from x in GetAllBlock(filepath) where x.ToUpper() == filter.ToUpper() select x).ToList();
        public static List<string> GetAllBlock(string keypath, string kname, string defaultpath, string filter = "")
        {
            List<string> values = new List<string>();
            // The DWG path is whatever Regs.Get returns for keypath and kname, with defaultpath
            // passed as the default value.
            string filepath = Regs.Get<string>(keypath, kname, defaultpath, RegTFType.YesNo);

            if (!File.Exists(filepath)) return values;

            Database _sourceDb = new Database(false, true);
            string fileoldpath = _sourceDb.TryReadFile(filepath);
            using (Transaction tr = _sourceDb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);
                ObjectIdCollection bcs = new ObjectIdCollection();
                foreach (ObjectId btrId in bt)
                {
                    BlockTableRecord btr = (BlockTableRecord)tr.GetObject(btrId, OpenMode.ForRead);
                    // An empty filter accepts every named block. Otherwise the filter is a
                    // case-insensitive substring test. Example: "win" matches both "WINDOW_900"
                    // and "TWIN".
                    if (!btr.IsLayout && !btr.IsAnonymous && (filter != "" ? btr.Name.ToUpper().Contains(filter.ToUpper()) : true)) values.Add(btr.Name);
                }
                values.Sort();
                tr.Commit();
            }
            _sourceDb.CloseInput(true);
            _sourceDb.Dispose();
            if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
            return values;
        }
        public static List<BlockProperties> GetAllBlock(string keypath, string kname, string defaultpath)
        {
            List<BlockProperties> values = new List<BlockProperties>();
            // If the stored path does not point to an existing file, Vars.GetPath is called with a
            // DWG filter, and any status other than OK returns an empty list.
            string filepath = Regs.GetNotNull(keypath, kname, defaultpath);
            if (!File.Exists(filepath))
            {
                var p = Vars.GetPath(keypath, kname, "", defaultpath, "Drawing (*.dwg)|*.dwg");
                if (p != PromptStatus.OK) return values;
            }
            // The path is read again with Regs.Get because Vars.GetPath returns only a prompt
            // status, not a path.
            filepath = Regs.Get<string>(keypath, kname, defaultpath, RegTFType.YesNo);

            if (!File.Exists(filepath)) return values;

            Database _sourceDb = new Database(false, true);
            string fileoldpath = _sourceDb.TryReadFile(filepath);
            using (Transaction tr = _sourceDb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);
                ObjectIdCollection bcs = new ObjectIdCollection();
                foreach (ObjectId btrId in bt)
                {
                    // Every record is included here, including layouts and anonymous blocks, and
                    // each is built against _sourceDb. That database is disposed at the end of the
                    // method, before the list is returned.
                    values.Add(new BlockProperties(btrId, _sourceDb));
                }
                tr.Commit();
            }
            _sourceDb.CloseInput(true);
            _sourceDb.Dispose();
            if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
            return values;
        }

        public static BlockReference InitialBlockFromFile(string blockName, string filepath)
        {
            // The definition is found or cloned through InitialBlockId, so NotInitialBlockFromFile
            // applies. The reference is placed at the origin and is not added to any database.
            ObjectId btrId = InitialBlockId(blockName, filepath);
            if (btrId == ObjectId.Null) return null;
            return new BlockReference(Point3d.Origin, btrId);
        }
        public static BlockReference InitialBlock(string blockName, string kpath, string kname)
        {
            List<AttributeReference> atrs = new List<AttributeReference>();
            double angle = 0;
            double scale = 1;
            Point3d p = new Point3d(0, 0, 0);
            Database indb = null;
            // Forwards with the origin, angle 0, scale 1 and the working database. The attribute
            // list built by the main overload stays local and is lost.
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, scale, indb);
        }
        public static BlockReference InitialBlock(string blockName, string kpath, string kname, string def)
        {
            string filepath = Regs.Get<string>(kpath, kname, def, RegTFType.YesNo);
            List<AttributeReference> atrs = new List<AttributeReference>();

            double angle = 0;
            double scale = 1;
            Point3d p = new Point3d(0, 0, 0);
            Database indb = null;
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, scale, indb);
        }
        public static BlockReference InitialBlock(string blockName, ref List<AttributeReference> atrs, string kpath, string kname)
        {
            double angle = 0;
            double scale = 1;
            Point3d p = new Point3d(0, 0, 0);
            Database indb = null;
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, scale, indb);
        }
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs, string kpath, string kname)
        {
            double angle = 0;
            double scale = 1;
            Database indb = null;
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, scale, indb);
        }
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs, string kpath, string kname, double angle)
        {
            double scale = 1;
            Database indb = null;
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, scale, indb);
        }
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs, string kpath, string kname, double angle, double scale)
        {
            Database indb = null;
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, scale, indb);
        }
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs, string kpath, string kname, double angle, double scale, Database indb)
        {
            Scale3d s = new Scale3d(scale);
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, s, indb);
        }

        public static BlockReference InitialBlockFromFiles(string blockName, Point3d p, ref List<AttributeReference> atrs, List<string> filepaths, double angle, double scale)
        {
            // An empty list returns null. Otherwise each path is tried in order until one yields a
            // reference.
            if (filepaths.Count == 0) return null;
            int i = 0;
            var bref = InitialBlockFromFile(blockName, ref atrs, filepaths[i], p, angle, scale);
            // A later path is read only while every earlier one has returned null. Example: with
            // three paths, if the first fails and the second succeeds, the third file is never
            // opened.
            while (bref == null && i < filepaths.Count - 1)
            {
                i++;
                bref = InitialBlockFromFile(blockName, ref atrs, filepaths[i], p, angle, scale);
            }
            return bref;
        }

        /// <summary>
        /// Tạo Attribute cho BlockReference
        /// </summary>
        public static List<AttributeReference> Initial(this BlockReference br, Transaction tr, Database _db = null)
        {
            // Builds one attribute reference for each non-constant attribute definition, appends
            // it to br and registers it with tr. br must already be database-resident and open for
            // write in tr, because AppendAttribute and AddNewlyCreatedDBObject both depend on
            // that.
            Database db = _db ?? HostApplicationServices.WorkingDatabase;
            List<AttributeReference> atts = new List<AttributeReference>();
            // The definition is looked up by the name br.RealName() returns, through Search, which
            // runs its own transaction on db.
            var btrId = db.Search(br.RealName(), TBType.Block);
            if (btrId == ObjectId.Null) return atts;
            var btr = tr.GetObject(btrId, OpenMode.ForRead) as BlockTableRecord;
            if (btr != null)
            {
                foreach (var id in btr)
                {
                    // id.GetObject uses the database's top transaction, so this is expected to run
                    // with tr as the top transaction.
                    DBObject obj = id.GetObject(OpenMode.ForRead);
                    if (obj is AttributeDefinition ad && !ad.Constant)
                    {
                        //Create an attribute reference and extract its text value
                        AttributeReference ar = new AttributeReference();
                        ar.SetAttributeFromBlock(ad, br.BlockTransform);
                        // The text "?BlockRefId" in the definition's text, including any field
                        // codes, is replaced by an _ObjId field code for br's own object id, so a
                        // field in the attribute can refer to the reference that holds it. This
                        // requires br to be resident, because a non-resident reference has a null
                        // ObjectId.
                        ar.TextString = ar.getTextWithFieldCodes().Replace("?BlockRefId", "%<\\_ObjId " + br.ObjectId.OldIdPtr + ">%");
                        //Add to the block reference
                        br.AttributeCollection.AppendAttribute(ar);
                        // The attribute must be appended to br before the transaction is told
                        // about it, so that it gets its owner before it becomes database-resident.
                        tr.AddNewlyCreatedDBObject(ar, true);
                        atts.Add(ar);
                    }
                }
            }
            return atts;
        }
        /// <summary>
        /// Tạo Attribute cho BlockReference
        /// </summary>
        public static List<AttributeReference> Initial(this BlockReference br, Database _db = null)
        {
            // Builds attribute references without appending them to br and without adding them to
            // any database. Their text is the definition's default, with no placeholder
            // replacement, and the caller is responsible for attaching or disposing them.
            Database db = _db ?? HostApplicationServices.WorkingDatabase;
            List<AttributeReference> atts = new List<AttributeReference>();
            var btrId = db.Search(br.RealName(), TBType.Block);
            if (btrId == ObjectId.Null) return atts;
            // The transaction is started on the database that owns the definition, which may
            // differ from br's database when _db is given.
            using (var tr = btrId.Database.TransactionManager.StartTransaction())
            {
                var btr = tr.GetObject(btrId, OpenMode.ForRead) as BlockTableRecord;
                if (btr != null)
                {
                    foreach (var id in btr)
                    {
                        DBObject obj = id.GetObject(OpenMode.ForRead);
                        if (obj is AttributeDefinition ad && !ad.Constant)
                        {
                            //Create an attribute reference and extract its text value
                            AttributeReference ar = new AttributeReference();
                            ar.SetAttributeFromBlock(ad, br.BlockTransform);
                            ar.TextString = ad.TextString;
                            atts.Add(ar);
                        }
                    }
                }
                tr.Commit();
            }
            return atts;
        }

        /// <summary>
        /// Tạo Block mới
        /// </summary>
        /// <param name="angle">Xoay theo radian</param>
        public static BlockReference InitialBlockFromFile(string blockName, string filepath, Point3d p, double angle = 0, double scale = 1)
        {
            // Forwards with a fresh attribute list that the caller never sees, so only the
            // reference itself is returned.
            List<AttributeReference> atrs = new List<AttributeReference>();
            return InitialBlockFromFile(blockName, ref atrs, filepath, p, angle, scale);
        }
        /// <summary>
        /// Tạo Block từ file
        /// </summary>
        public static BlockReference InitialBlockFromFile(string blockName, ref List<AttributeReference> atrs, string filepath, Point3d p, double angle = 0, double scale = 1)
        {
            // Returns an unattached reference for blockName, using the working database's
            // definition when one exists. Otherwise the definition is cloned from filepath. Null
            // is returned when the file is missing or does not contain the block.
            Database _nowdb = HostApplicationServices.WorkingDatabase;
            // Whatever list the caller passed in is replaced, so atrs contains only the attributes
            // built in this call.
            atrs = new List<AttributeReference>();

            BlockReference br = null;
            using (Transaction tr = _nowdb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)_nowdb.BlockTableId.GetObject(OpenMode.ForRead);
                ObjectId btrId = ObjectId.Null;

                // An existing, non-erased definition is reused and the file is not read at all.
                // NotInitialBlockFromFile is not consulted here.
                if (bt.Has(blockName) && !bt[blockName].IsErased) btrId = bt[blockName];
                else
                {
                    // Returning inside the using block disposes the transaction without committing
                    // it. Nothing has been modified at this point, so this only ends the
                    // transaction.
                    if (!File.Exists(filepath)) return br;
                    Database _sourceDb = new Database(false, true);
                    string fileoldpath = _sourceDb.TryReadFile(filepath);

                    using (Transaction rtr = _sourceDb.TransactionManager.StartTransaction())
                    {
                        BlockTable sbt = (BlockTable)rtr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);
                        ObjectIdCollection bcs = new ObjectIdCollection();
                        if (sbt.Has(blockName))
                        {
                            btrId = sbt[blockName];
                            bcs.Add(btrId);//Clone tất cả BTR lẫn nhánh
                            IdMapping idmap = new IdMapping();
                            // Replace lets records cloned from the source overwrite same-named
                            // records in the target. Example: a nested block or layer called "A"
                            // that already exists in the current drawing takes on the source
                            // file's version.
                            _sourceDb.WblockCloneObjects(bcs, _nowdb.BlockTableId, idmap, DuplicateRecordCloning.Replace, false);
                            // The IdMapping converts the source definition's id into the id of its
                            // copy in _nowdb. Later code must use the copy's id, not the source
                            // id.
                            btrId = idmap[btrId].Value;
                        }
                    }
                    _sourceDb.CloseInput(true);
                    _sourceDb.Dispose();
                    if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
                }
                if (btrId != ObjectId.Null)
                {
                    // The reference is created in memory only. The caller must add it to a space
                    // and then append the references from atrs.
                    br = new BlockReference(p, btrId) { ScaleFactors = new Scale3d(scale), Rotation = angle };
                    var _btr = btrId.GetObject(OpenMode.ForRead) as BlockTableRecord;
                    if (_btr != null)
                    {
                        foreach (var id in _btr)
                        {
                            DBObject obj = id.GetObject(OpenMode.ForRead);
                            if (obj is AttributeDefinition ad && !ad.Constant)
                            {
                                //Create an attribute reference and extract its text value
                                AttributeReference brr = new AttributeReference();
                                // SetAttributeFromBlock places each attribute using
                                // br.BlockTransform, so position, scale and rotation must already
                                // be set. Changing br afterwards does not move attributes that
                                // were already built.
                                brr.SetAttributeFromBlock(ad, br.BlockTransform);
                                // The attribute is collected but not appended to br. The caller
                                // appends it once br is in a database.
                                atrs.Add(brr);
                            }
                        }
                    }
                }
                tr.Commit();
            }
            return br;
        }

        /// <summary>
        /// Tạo Block trong db hiện tại
        /// </summary>
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs, string kpath, string kname, double angle, Scale3d scale, Database indb)
        {
            // Main overload. It finds or imports the definition, builds an unattached reference
            // with the given scale and a rotation offset by Coords.Rot0, and fills atrs with
            // matching attribute references.
            atrs = new List<AttributeReference>();
            Database _nowdb = indb == null ? HostApplicationServices.WorkingDatabase : indb;

            BlockReference br = null;
            using (Transaction tr = _nowdb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)_nowdb.BlockTableId.GetObject(OpenMode.ForRead);
                ObjectId btrId = ObjectId.Null;

                if (bt.Has(blockName) && !bt[blockName].IsErased) btrId = bt[blockName];
                else
                {
                    // The default path @"C:\" is a directory, so File.Exists fails for it, and
                    // when nothing better is stored the user is asked through Vars.GetPath.
                    string filepath = Regs.Get<string>(kpath, kname, @"C:\", RegTFType.YesNo);
                    if (!File.Exists(filepath))
                    {
                        // Any prompt status other than OK returns null, and the transaction ends
                        // without a commit.
                        var p2 = Vars.GetPath(kpath, kname, "", @"C:\", "Drawing (*.dwg)|*.dwg");
                        if (p2 != PromptStatus.OK) return br;
                    }
                    // The path is read again because GetPath reports only a status, not a path.
                    filepath = Regs.Get<string>(kpath, kname, @"C:\", RegTFType.YesNo);

                    if (!File.Exists(filepath)) return br;

                    Database _sourceDb = new Database(false, true);
                    string fileoldpath = _sourceDb.TryReadFile(filepath);
                    using (Transaction rtr = _sourceDb.TransactionManager.StartTransaction())
                    {
                        BlockTable sbt = (BlockTable)rtr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);
                        ObjectIdCollection bcs = new ObjectIdCollection();
                        if (sbt.Has(blockName))
                        {
                            btrId = sbt[blockName];
                            bcs.Add(btrId);//Clone tất cả BTR lẫn nhánh
                            IdMapping idmap = new IdMapping();
                            _sourceDb.WblockCloneObjects(bcs, _nowdb.BlockTableId, idmap, DuplicateRecordCloning.Replace, false);
                            btrId = idmap[btrId].Value;
                        }
                        rtr.Commit();
                    }
                    _sourceDb.CloseInput(true);
                    _sourceDb.Dispose();
                    if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
                }
                if (btrId != ObjectId.Null)
                {
                    br = new BlockReference(p, btrId);
                    br.ScaleFactors = scale;
                    // The stored rotation is the requested angle plus the value Coords.Rot0
                    // returns. Example: an angle of 0 yields exactly that offset. The file-based
                    // overloads use the angle unchanged.
                    br.Rotation = angle + Coords.Rot0();
                    var _btr = btrId.GetObject(OpenMode.ForRead) as BlockTableRecord;
                    if (_btr != null)
                    {
                        foreach (var id in _btr)
                        {
                            DBObject obj = id.GetObject(OpenMode.ForRead);
                            if (obj is AttributeDefinition ad && !ad.Constant)
                            {
                                //Create an attribute reference and extract its text value
                                AttributeReference brr = new AttributeReference();
                                // Attribute placement uses the transform set just above, so scale
                                // and rotation must be assigned before this loop.
                                brr.SetAttributeFromBlock(ad, br.BlockTransform);
                                atrs.Add(brr);
                            }
                        }
                    }
                }
                tr.Commit();
            }
            return br;
        }
        /// <summary>
        /// Tạo BR mới nếu nó ko tồn tại, hoặc copy ra từ DWG nếu nó chưa tồn tại
        /// </summary>
        public static BlockReference NewBlock(string blkname, Point3d pt, string filepath, double angle, params object[] objs)
        {
            // Returns a reference to blkname, importing the definition from filepath through
            // InitialBlockId if needed. The reference is added to the database only when property
            // pairs are supplied; otherwise it is returned unattached.
            BlockReference br = null;
            using (var tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                var blkID = InitialBlockId(blkname, filepath);
                if (blkID != ObjectId.Null)
                {
                    br = new BlockReference(pt, blkID);
                    br.Rotation = angle;
                    // objs is read as name/value pairs. Example: {"TAG", "A1"} has length 2, so
                    // the reference is added to the space and TAG is set to A1. A length of 1 or 3
                    // skips both the insertion and the properties.
                    if (objs.Length > 1 && objs.Length % 2 == 0)
                    {
                        // The reference is added to the record from tr.GetBlockTableRecord before
                        // any Property call, so property setting works on a resident reference.
                        var space = tr.GetBlockTableRecord(OpenMode.ForWrite);
                        br.ToDatabase(tr, space);
                        for (int i = 0; i < objs.Length; i += 2)
                            br.Property(objs[i] as string, objs[i + 1]);
                    }
                }
                else EDs.WriteLine("Block: " + blkname + " was not found in " + filepath);
                tr.Commit();
            }
            return br;
        }
        /// <summary>
        /// Copy 1 Block ra Explode cho đối tượng và phá vỡ cho list Database tạm
        /// </summary>
        public static DBObjectCollection Initial(string blkname, Point3d pt, string filepath, double angle, params object[] objs)
        {
            // Returns the result of bursting a reference to blkname. When property pairs are
            // given, the reference is first added to the database, its properties are set, and it
            // is deleted after bursting, so only the burst result remains.
            DBObjectCollection dbs = new DBObjectCollection();
            using (var tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                var blkID = InitialBlockId(blkname, filepath);
                if (blkID != ObjectId.Null)
                {
                    BlockReference br = new BlockReference(pt, blkID);
                    br.Rotation = angle;
                    if (objs.Length > 1 && objs.Length % 2 == 0)
                    {
                        // The temporary reference is added through ToDatabase with no arguments.
                        // Burst runs before objid.Delete so that the result reflects the
                        // properties just set.
                        var objid = br.ToDatabase();
                        for (int i = 0; i < objs.Length; i += 2)
                        {
                            br.Property(objs[i] as string, objs[i + 1]);
                        }
                        dbs.Add(br.Burst());
                        objid.Delete();
                    }
                    else dbs.Add(br.Burst());
                }
                else EDs.WriteLine("Block: " + blkname + " was not found in " + filepath);
                tr.Commit();
            }
            return dbs;
        }
        public static DBObjectCollection InitialAndBurst(this Profile p, string blkname, Point3d pt, double scale, double angle, string filepath, params object[] objs)
        {
            DBObjectCollection dbs = new DBObjectCollection();
            Database db = HostApplicationServices.WorkingDatabase;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                var btr = tr.GetBlockTableRecord(OpenMode.ForWrite, db);
                var blkID = InitialBlockId(blkname, filepath);
                if (blkID != ObjectId.Null)
                {
                    BlockReference br = new BlockReference(pt, blkID);
                    // A scale of 0.00001 or less, including zero and negative values, leaves the
                    // reference's default unit scale.
                    if (scale > 0.00001) br.ScaleFactors = new Scale3d(scale);
                    // Rotation is assigned only when the angle differs from zero by more than
                    // 0.00001.
                    if (!angle.Eq(0, 0.00001)) br.Rotation = angle;
                    if (objs.Length > 1 && objs.Length % 2 == 0)
                    {
                        // The reference is added to the database before Initial(tr), because
                        // appending attributes and writing the _ObjId field code both need a
                        // resident reference with a real ObjectId.
                        var objid = br.ToDatabase(tr, btr);
                        br.Initial(tr);
                        // Keys are converted with ToString, so a null key throws here, whereas
                        // NewBlock and Initial use "as string".
                        for (int i = 0; i < objs.Length; i += 2) br.Property(objs[i].ToString(), objs[i + 1]);
                        dbs.Add(br.Burst());
                        objid.Delete();
                    }
                    else dbs.Add(br.Burst());
                }
                else EDs.WriteLine("Block: " + blkname + " was not found in " + filepath);
                tr.Commit();
            }
            return dbs;
        }
        /// <summary>
        /// Forwards with rotation 0.
        /// </summary>
        public static DBObjectCollection InitialAndBurst(this Profile p, string blkname, Point3d pt, double scale, string filepath, params object[] objs) => p.InitialAndBurst(blkname, pt, scale, 0, filepath, objs);
        /// <summary>
        /// Forwards with scale 1 and rotation 0.
        /// </summary>
        public static DBObjectCollection InitialAndBurst(this Profile p, string blkname, Point3d pt, string filepath, params object[] objs) => p.InitialAndBurst(blkname, pt, 1, 0, filepath, objs);
        /// <summary>
        /// Forwards with the origin, scale 1 and rotation 0.
        /// </summary>
        public static DBObjectCollection InitialAndBurst(this Profile p, string blkname, string filepath, params object[] objs) => p.InitialAndBurst(blkname, Point3d.Origin, 1, 0, filepath, objs);
        public static void InitialDWG(string dwgpath, bool dimstyle = true, bool layer = true, bool block = true)
        {
            // Copies into the working database the layers, dimension styles and named blocks from
            // dwgpath that the target does not already have, in three independent sections. Each
            // section can be turned off, and each has its own catch, so a failure in one still
            // lets the later ones run.
            string dwg = dwgpath;
            if (!File.Exists(dwg)) return;
            var objdb = HostApplicationServices.WorkingDatabase;
            using (var ltr = objdb.TransactionManager.StartTransaction())
            {
                Database sourceDb = new Database(false, true);
                // The file is read directly, without TryReadFile's temporary-copy fallback, so a
                // read failure throws out of the method.
                sourceDb.ReadDwgFile(dwgpath, FileShare.Read, true, "");
                using (var rtr = sourceDb.TransactionManager.StartTransaction())
                {
                    //===========LAYER
                    if (layer)
                    {
                        try
                        {
                            LayerTable llayers = (LayerTable)ltr.GetObject(objdb.LayerTableId, OpenMode.ForRead);
                            ObjectIdCollection resids = new ObjectIdCollection();
                            LayerTable rlayers = (LayerTable)rtr.GetObject(sourceDb.LayerTableId, OpenMode.ForRead);

                            foreach (var id in rlayers)
                            {
                                LayerTableRecord rl = (LayerTableRecord)rtr.GetObject(id, OpenMode.ForRead, false);
                                // Only layer names missing from the target are cloned. Layers
                                // already present keep their current settings, and only a message
                                // is printed for them.
                                if (!llayers.Has(rl.Name))
                                {
                                    resids.Add(id);
                                    EDs.Princ("Layer is copied: " + rl.Name);
                                }
                                else EDs.Princ("Layer is exists: " + rl.Name);
                                rl.Dispose();
                            }
                            IdMapping iM = new IdMapping();
                            sourceDb.WblockCloneObjects(resids, objdb.LayerTableId, iM, DuplicateRecordCloning.Replace, false);
                        }
                        catch (Autodesk.AutoCAD.Runtime.Exception ex)
                        {
                            MessageBox.Show("Error while open file:" + dwgpath + "\n" + ex.Message);
                        }
                    }
                    //===========DIM
                    if (dimstyle)
                    {
                        try
                        {
                            DimStyleTable ldims = (DimStyleTable)ltr.GetObject(objdb.DimStyleTableId, OpenMode.ForRead);
                            ObjectIdCollection resids = new ObjectIdCollection();
                            DimStyleTable rdims = (DimStyleTable)rtr.GetObject(sourceDb.DimStyleTableId, OpenMode.ForRead);

                            foreach (var id in rdims)
                            {
                                DimStyleTableRecord rl = (DimStyleTableRecord)rtr.GetObject(id, OpenMode.ForRead, false);
                                // Dimension styles follow the same rule as layers: only missing
                                // names are copied, and existing styles are left unchanged.
                                if (!ldims.Has(rl.Name))
                                {
                                    resids.Add(id);
                                    EDs.Princ("DimStyle is copied: " + rl.Name);
                                }
                                rl.Dispose();
                            }
                            IdMapping iM = new IdMapping();
                            sourceDb.WblockCloneObjects(resids, objdb.DimStyleTableId, iM, DuplicateRecordCloning.Replace, false);
                        }
                        catch (Autodesk.AutoCAD.Runtime.Exception ex)
                        {
                            MessageBox.Show("Error while open file:" + dwgpath + "\n" + ex.Message);
                        }
                    }
                    //===========BLKS
                    if (block)
                    {
                        try
                        {
                            BlockTable lbs = (BlockTable)ltr.GetObject(objdb.BlockTableId, OpenMode.ForRead);
                            ObjectIdCollection resids = new ObjectIdCollection();
                            BlockTable rbs = (BlockTable)rtr.GetObject(sourceDb.BlockTableId, OpenMode.ForRead);

                            foreach (var id in rbs)
                            {
                                BlockTableRecord rl = (BlockTableRecord)rtr.GetObject(id, OpenMode.ForRead, false);
                                // Only named, non-layout blocks missing from the target are
                                // collected.
                                if (!lbs.Has(rl.Name) && !rl.IsAnonymous && !rl.IsLayout)                                {
                                    resids.Add(id);
                                }
                            }
                            IdMapping iM = new IdMapping();
                            // Ignore keeps any same-named records already in the target, such as
                            // nested blocks or layers the copied blocks refer to.
                            sourceDb.WblockCloneObjects(resids, objdb.BlockTableId, iM, DuplicateRecordCloning.Ignore, false);
                        }
                        catch (System.Exception e)
                        {
                            MessageBox.Show("Error while open file:" + dwgpath + "\n" + e.Message);
                        }
                    }
                    rtr.Commit();
                }
                // CloseInput runs after the source transaction has committed and closed.
                sourceDb.CloseInput(true);
                ltr.Commit();
            }
        }
        public static ObjectIdCollection CloneDWG(this Database db, string dwgpath)
        {
            // Copies every model-space entity of dwgpath into db's model space and returns the new
            // ids. A missing file returns an empty collection.
            ObjectIdCollection ids = new ObjectIdCollection();
            string dwg = dwgpath;
            if (!File.Exists(dwg)) return ids;
            using (var ltr = db.TransactionManager.StartTransaction())
            {
                BlockTable lbs = (BlockTable)ltr.GetObject(db.BlockTableId, OpenMode.ForRead);

                using (Database sourceDb = new Database(false, true))
                {
                    using (var rtr = sourceDb.TransactionManager.StartTransaction())
                    {
                        sourceDb.ReadDwgFile(dwgpath, FileShare.Read, true, "");

                        BlockTableRecord rbs = (BlockTableRecord)rtr.GetObject(sourceDb.ModelSpaceId(), OpenMode.ForRead);
                        ObjectIdCollection rids = new ObjectIdCollection();
                        foreach (var id in rbs) rids.Add(id);
                        IdMapping iM = new IdMapping();
                        // Ignore makes copied entities use symbol table records already in db,
                        // such as layers and styles, when names match, instead of the source
                        // versions.
                        sourceDb.WblockCloneObjects(rids, db.ModelSpaceId(), iM, DuplicateRecordCloning.Ignore, false);
                        // The returned ids follow the order in which the source model space was
                        // iterated, one copy for each source entity.
                        foreach (ObjectId id in rids) ids.Add(iM[id].Value);
                        rtr.Commit();
                    }
                    sourceDb.CloseInput(true);
                }
                ltr.Commit();
            }
            return ids;
        }
        public static DBObjectCollection CloneFromDWG(this Database db, string dwgpath)
        {
            // Copies dwgpath's model space into db exactly as CloneDWG does, and returns the
            // objects built from those copies rather than their ids.
            DBObjectCollection dbs = new DBObjectCollection();
            ObjectIdCollection ids = new ObjectIdCollection();
            string dwg = dwgpath;
            if (!File.Exists(dwg)) return new DBObjectCollection();
            using (var ltr = db.TransactionManager.StartTransaction())
            {
                BlockTable lbs = (BlockTable)ltr.GetObject(db.BlockTableId, OpenMode.ForRead);

                using (Database sourceDb = new Database(false, true))
                {
                    using (var rtr = sourceDb.TransactionManager.StartTransaction())
                    {
                        sourceDb.ReadDwgFile(dwgpath, FileShare.Read, true, "");

                        BlockTableRecord rbs = (BlockTableRecord)rtr.GetObject(sourceDb.ModelSpaceId(), OpenMode.ForRead);
                        ObjectIdCollection rids = new ObjectIdCollection();
                        foreach (var id in rbs) rids.Add(id);
                        IdMapping iM = new IdMapping();
                        sourceDb.WblockCloneObjects(rids, db.ModelSpaceId(), iM, DuplicateRecordCloning.Ignore, false);
                        foreach (ObjectId id in rids) ids.Add(iM[id].Value);
                        rtr.Commit();
                    }
                    sourceDb.CloseInput(true);
                }
                // dbs receives what ids.Clone returns while the copies still exist. ids.Delete is
                // then applied to the same copies inside ltr, so the order of these two calls
                // matters.
                dbs = ids.Clone();
                ids.Delete();
                ltr.Commit();
            }
            return dbs;
        }
        public static ObjectId InitialBlockId(string blockName, string dwgpath, Database indb = null)
        {
            // Returns the id of blockName in indb, or in the working database when indb is null. A
            // missing definition is cloned from dwgpath unless NotInitialBlockFromFile is set.
            // ObjectId.Null is returned when the block cannot be found or loaded.
            Database _nowdb = indb == null ? HostApplicationServices.WorkingDatabase : indb;
            ObjectId btrId = ObjectId.Null;
            using (Transaction tr = _nowdb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)_nowdb.BlockTableId.GetObject(OpenMode.ForRead);
                if (bt.Has(blockName) && !bt[blockName].IsErased) btrId = bt[blockName];
                else
                {
                    if (!NotInitialBlockFromFile)
                    {
                        string filepath = dwgpath;
                        // A missing file returns ObjectId.Null from inside the using block, so the
                        // transaction ends without a commit.
                        if (!File.Exists(filepath)) return btrId;
                        Database _sourceDb = new Database(false, true);
                        string fileoldpath = _sourceDb.TryReadFile(filepath);
                        using (Transaction rtr = _sourceDb.TransactionManager.StartTransaction())
                        {
                            BlockTable sbt = (BlockTable)rtr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);
                            ObjectIdCollection bcs = new ObjectIdCollection();
                            if (sbt.Has(blockName))
                            {
                                btrId = sbt[blockName];
                                bcs.Add(btrId);//Clone tất cả BTR lẫn nhánh
                                IdMapping idmap = new IdMapping();
                                // Ignore keeps same-named records already in the target. Example:
                                // if the target's layer "A" is red and the source's is blue, the
                                // cloned block uses the red layer. InitialBlockFromFile uses
                                // Replace, which gives the opposite result.
                                _sourceDb.WblockCloneObjects(bcs, _nowdb.BlockTableId, idmap, DuplicateRecordCloning.Ignore, false);
                                btrId = idmap[btrId].Value;
                            }
                            else EDs.WriteLine("Not Found block in: " + blockName);
                            rtr.Commit();
                        }
                        _sourceDb.CloseInput(true);
                        _sourceDb.Dispose();
                        if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
                    }
                }
                tr.Commit();
            }
            return btrId;
        }
        public static DBObjectCollection InitialBlockDBS(string blockName, Point3d p, string kpath, string kname, double angle, double scale, Database indb)
        {
            // Returns unattached geometry for blockName: the exploded pieces of a reference at p
            // with the given angle and scale, followed by one attribute reference for each
            // non-constant attribute definition. Nothing is cloned into the target database, and
            // the result is empty when the block cannot be found or the path prompt is cancelled.
            DBObjectCollection dbs = new DBObjectCollection();
            Database _nowdb = indb == null ? HostApplicationServices.WorkingDatabase : indb;

            BlockReference br = null;
            using (Transaction tr = _nowdb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)_nowdb.BlockTableId.GetObject(OpenMode.ForRead);
                ObjectId btrId = ObjectId.Null;

                // When the block already exists in the target, its definition there is exploded
                // instead of the file's.
                if (bt.Has(blockName) && !bt[blockName].IsErased)
                {
                    btrId = bt[blockName];
                    // The target database's own definition is exploded, so the file is never read.
                    ExplodeWithAttributes(btrId);
                }
                else
                {
                    // The path lookup and prompt work as in InitialBlock: the @"C:\" default fails
                    // File.Exists, and the user is then asked to choose a DWG.
                    string filepath = Regs.Get<string>(kpath, kname, @"C:\", RegTFType.YesNo);
                    if (!File.Exists(filepath))
                    {
                        var p2 = Vars.GetPath(kpath, kname, "", @"C:\", "Drawing (*.dwg)|*.dwg");
                        if (p2 != PromptStatus.OK) return dbs;
                    }
                    filepath = Regs.Get<string>(kpath, kname, @"C:\", RegTFType.YesNo);

                    if (!File.Exists(filepath)) return dbs;

                    Database _sourceDb = new Database(false, true);
                    string fileoldpath = _sourceDb.TryReadFile(filepath);
                    using (Transaction rtr = _sourceDb.TransactionManager.StartTransaction())
                    {
                        BlockTable sbt = (BlockTable)rtr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);
                        ObjectIdCollection bcs = new ObjectIdCollection();
                        if (sbt.Has(blockName))
                        {
                            btrId = sbt[blockName];
                            bcs.Add(btrId);//Clone tất cả BTR lẫn nhánh
                            // When the definition comes from the file, it is exploded directly
                            // from _sourceDb. The returned objects are the only result, and no
                            // definition is added to _nowdb.
                            ExplodeWithAttributes(btrId);
                        }
                    }
                    _sourceDb.CloseInput(true);
                    _sourceDb.Dispose();
                    if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
                }
                tr.Commit();
            }
            // The objects in dbs are not database-resident. The caller must add them to a database
            // or dispose them.
            return dbs;

            // The definition is opened in the transaction of its own database.
            void ExplodeWithAttributes(ObjectId defId)
            {
                // The local function captures p, scale, angle, dbs and br from the enclosing
                // method, so every call appends to the same collection.
                br = new BlockReference(p, defId);
                br.ScaleFactors = new Scale3d(scale, scale, scale);
                br.Rotation = angle;
                // Explode adds the pieces first, and the loop below then adds attribute references
                // placed with the same block transform. dbs therefore holds the geometry followed
                // by the attributes, in definition order.
                br.Explode(dbs);
                var btr = defId.GetObject(OpenMode.ForRead) as BlockTableRecord;
                if (btr != null)
                {
                    foreach (var id in btr)
                    {
                        DBObject obj = id.GetObject(OpenMode.ForRead);
                        if (obj is AttributeDefinition ad && !ad.Constant)
                        {
                            //Create an attribute reference and extract its text value
                            AttributeReference arr = new AttributeReference();
                            arr.SetAttributeFromBlock(ad, br.BlockTransform);
                            dbs.Add(arr);
                        }
                    }
                }
            }
        }
        public static DBObjectCollection InitialBlockDBS(string blockName, Point3d p, double angle, Scale3d scale)
        {
            // Same output as the other InitialBlockDBS, but it uses only the working database's
            // definition and accepts a non-uniform Scale3d. A missing or erased definition returns
            // an empty collection.
            DBObjectCollection dbs = new DBObjectCollection();
            Database _nowdb = HostApplicationServices.WorkingDatabase;

            BlockReference br = null;
            using (Transaction tr = _nowdb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)_nowdb.BlockTableId.GetObject(OpenMode.ForRead);
                ObjectId btrId = ObjectId.Null;

                if (bt.Has(blockName) && !bt[blockName].IsErased)
                {
                    btrId = bt[blockName];
                    br = new BlockReference(p, btrId);
                    br.ScaleFactors = scale;
                    br.Rotation = angle;
                    br.Explode(dbs);
                    var btr = btrId.GetObject(OpenMode.ForRead) as BlockTableRecord;
                    if (btr != null)
                    {
                        foreach (var id in btr)
                        {
                            DBObject obj = id.GetObject(OpenMode.ForRead);
                            if (obj is AttributeDefinition ad && !ad.Constant)
                            {
                                //Create an attribute reference and extract its text value
                                AttributeReference arr = new AttributeReference();
                                arr.SetAttributeFromBlock(ad, br.BlockTransform);
                                dbs.Add(arr);
                            }
                        }
                    }
                }
                tr.Commit();
            }
            return dbs;
        }

        public static void ZoomCenter(Editor ed, Point3d cen, double height)
        {
            // Only X and Y of cen are used, and Z is dropped. The new ViewTableRecord supplies
            // defaults for every view property except centre and height.
            ViewTableRecord view = new ViewTableRecord();
            view.CenterPoint =
                        new Point2d(cen.X, cen.Y);
            view.Height = height;
            ed.SetCurrentView(view);
        }

        /// <summary>
        /// Looks up a name in the table chosen by tp and returns ObjectId.Null when it is absent.
        /// Two exceptions apply: the dimension style case falls back to the current style, and the
        /// linetype case tries loading the name from acad.lin first. TBType values not handled
        /// below also return ObjectId.Null.
        /// </summary>
        public static ObjectId Search(this Database db, string entryname, TBType tp)
        {
            ObjectId id = ObjectId.Null;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                if (tp == TBType.Block)
                {
                    BlockTable bt = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
                    if (bt.Has(entryname)) id = bt[entryname];
                }
                else if (tp == TBType.TextStyle)
                {
                    TextStyleTable tb = (TextStyleTable)tr.GetObject(db.TextStyleTableId, OpenMode.ForRead);
                    if (tb.Has(entryname)) id = tb[entryname];
                }
                else if (tp == TBType.DimStyle)
                {
                    DimStyleTable ts = (DimStyleTable)tr.GetObject(db.DimStyleTableId, OpenMode.ForRead);
                    if (ts.Has(entryname)) id = ts[entryname];
                    else id = db.Dimstyle;
                }
                else if (tp == TBType.Layer)
                {
                    LayerTable tb = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead);
                    if (tb.Has(entryname)) id = tb[entryname];
                }
                else if (tp == TBType.LineType)
                {
                    LinetypeTable ltb = (LinetypeTable)tr.GetObject(db.LinetypeTableId, OpenMode.ForRead);
                    if (ltb.Has(entryname)) id = ltb[entryname];
                    else
                    {
                        try
                        {
                            // A missing linetype is loaded from acad.lin and the same table is
                            // checked again. Any load failure is swallowed, and the result stays
                            // ObjectId.Null.
                            db.LoadLineTypeFile(entryname, "acad.lin");
                            if (ltb.Has(entryname))
                            {
                                id = ltb[entryname];
                            }
                        }
                        catch
                        {

                        }
                    }
                }
                else if (tp == TBType.MLineStyle)
                {
                    DBDictionary ltb = (DBDictionary)tr.GetObject(db.MLStyleDictionaryId, OpenMode.ForRead);
                    if (ltb.Contains(entryname))
                    {
                        // Multiline styles are stored in a dictionary, not a symbol table, so they
                        // are looked up with Contains and GetAt.
                        id = ltb.GetAt(entryname);
                    }
                }
                tr.Commit();
            }
            return id;
        }
        /// <summary>
        /// Thêm app name cho DXF
        /// </summary>
        public static void AddRegApp(string appname, Database db = null)
        {
            // Adds the registered application name to db, or to the working database when db is
            // null, only if it is missing. Calling it repeatedly for the same name adds nothing
            // further.
            using (Transaction tr = (db ?? HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction())
            {
                RegAppTable ratable = (RegAppTable)tr.GetObject((db ?? HostApplicationServices.WorkingDatabase).RegAppTableId, OpenMode.ForRead, false);

                if (!ratable.Has(appname))
                {
                    // The table is upgraded to write only when a record has to be added, so the
                    // common case stays read-only.
                    ratable.UpgradeOpen();

                    RegAppTableRecord rarec = new RegAppTableRecord();
                    rarec.Name = appname;
                    ratable.Add(rarec);
                    tr.AddNewlyCreatedDBObject(rarec, true);
                }
                tr.Commit();
            }
        }
        public static bool PurgeBlock(string BlockName, bool RenameIfUnSuccess = false, bool eng = true)
        {
            // Returns true when the block is absent or has been erased, or when the user agreed to
            // rename it. Returns false when the block is still referenced and no rename happened.
            bool result = false;
            Document acDoc = Application.DocumentManager.MdiActiveDocument;
            Database acCurDb = acDoc.Database;

            using (Transaction acTrans = acCurDb.TransactionManager.StartTransaction())
            {
                BlockTable acBlkTbl =
                    acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite, false, true) as BlockTable;
                if (acBlkTbl.Has(BlockName))
                {
                    ObjectIdCollection ids = new ObjectIdCollection();
                    ids.Add(acBlkTbl[BlockName]);
                    // Database.Purge removes from ids every id that is still referenced. Any id
                    // left in the collection can be erased safely.
                    acCurDb.Purge(ids);

                    if (ids.Count > 0)
                    {
                        foreach (ObjectId id in ids)
                        {
                            DBObject dbo = acTrans.GetObject(id, OpenMode.ForWrite, false, true);
                            dbo.Erase();
                        }
                        result = true;
                    }
                    else if (RenameIfUnSuccess)
                    {
                        // The new name is the old name, an underscore, and a random file name with
                        // its dot removed. Example: "DOOR" becomes "DOOR_" followed by 11 random
                        // characters.
                        string newblkname = BlockName + "_" + Path.GetRandomFileName().Replace(".", "");
                        // eng selects the English or Vietnamese text for the prompt and the
                        // message. Any answer other than OK leaves the name unchanged, and the
                        // method returns false.
                        if (MessageBox.Show(eng ? "Do you want to rename Block \"" + BlockName + "\" to \"" + newblkname + "\"?" : "Bạn có muốn đổi tên Block \"" + BlockName + "\" thành \"" + newblkname + "\"?", eng ? "Can not purge that item - Tbls" : "Không thể dọn dẹp được Block - Tbls", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK)
                        {
                            BlockTableRecord blockRec =
                         (BlockTableRecord)
                         acTrans.GetObject(acBlkTbl[BlockName], OpenMode.ForWrite, false, true);
                            blockRec.Name = newblkname;
                            EDs.WriteLine("Block \"" + BlockName + (eng ? "\" was renamed to \"" : "\" đã được đổi thành \"") + newblkname + "\"");
                            result = true;
                        }
                    }
                }
                else result = true;
                acTrans.Commit();
            }
            return result;
        }
        public static bool UpdateIcon(string blkname, string bmppath)
        {
            // Writes the thumbnail of a block in the active document to bmppath and reports
            // success, exactly as ExtractThumbnail(blkname, bmppath) does.
            bool result = false;
            Document acDoc = Application.DocumentManager.MdiActiveDocument;
            Database acCurDb = acDoc.Database;

            using (Transaction acTrans = acCurDb.TransactionManager.StartTransaction())
            {
                BlockTable acBlkTbl = (BlockTable)acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead);
                result = ExtractThumbnail(blkname, bmppath, acTrans, acBlkTbl);
                acTrans.Commit();
            }
            return result;
        }
        public static bool ExtractThumbnail(string blkname, string bmppath, string kpath, string kname, string def)
        {
            bool result = false;
            Document acDoc = Application.DocumentManager.MdiActiveDocument;
            Database acCurDb = acDoc.Database;

            using (Transaction acTrans = acCurDb.TransactionManager.StartTransaction())
            {
                BlockTable acBlkTbl = (BlockTable)acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead);
                result = ExtractThumbnail(blkname, bmppath, acTrans, acBlkTbl);
                acTrans.Commit();
            }
            // If the active document does not have the block, or writing its thumbnail failed, the
            // thumbnail is taken from the DWG whose path Regs.Get returns.
            if (!result) result = ExtractThumbnail(blkname, Regs.Get<string>(kpath, kname, def, RegTFType.YesNo), bmppath);
            return result;
        }
        public static bool ExtractThumbnail(string blkname, string bmppath)
        {
            bool result = false;
            Document acDoc = Application.DocumentManager.MdiActiveDocument;
            Database acCurDb = acDoc.Database;

            using (Transaction acTrans = acCurDb.TransactionManager.StartTransaction())
            {
                BlockTable acBlkTbl = (BlockTable)acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead);
                result = ExtractThumbnail(blkname, bmppath, acTrans, acBlkTbl);
                acTrans.Commit();
            }
            return result;
        }
        public static bool ExtractThumbnail(string blkname, string filepath, string bmppath)
        {
            // The initial true is overwritten by the helper's result once the file exists. Only a
            // missing file returns false without a read.
            bool result = true;
            if (!File.Exists(filepath)) return false;

            Database _sourceDb = new Database(false, true);
            string fileoldpath = _sourceDb.TryReadFile(filepath);
            using (Transaction tr = _sourceDb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);
                result = ExtractThumbnail(blkname, bmppath, tr, bt);
                tr.Commit();
            }

            _sourceDb.Dispose();
            if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
            return result;
        }
        public static bool ExtractThumbnailF(string blkname, string dwgpath, string bmppath)
        {
            bool result = true;
            if (!File.Exists(dwgpath)) return false;

            // The cache file name uses blkname as given. It matches the helper's output name only
            // when blkname contains no '*', since the helper writes '*' as '_'.
            var bmpname = bmppath + @"\" + blkname + ".bmp";
            if (File.Exists(bmpname))
            {
                DateTime dbmp = File.GetLastWriteTime(bmpname);
                DateTime ddwg = File.GetLastWriteTime(dwgpath);
                // The cached bitmap counts as fresh only when it is strictly newer than the
                // drawing. Example: a DWG saved at 10:00 and a BMP written at 11:00 skips the
                // read, while equal timestamps cause regeneration.
                if (dbmp.CompareTo(ddwg) > 0) return true;
            }
            Database _sourceDb = new Database(false, true);
            string fileoldpath = _sourceDb.TryReadFile(dwgpath);
            using (Transaction tr = _sourceDb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);

                result = ExtractThumbnail(blkname, bmppath, tr, bt);

                tr.Commit();
            }

            _sourceDb.Dispose();
            if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
            return result;
        }
        public static string DWGThumbnailF(string blkname, string dwgpath, string bmppath)
        {
            if (!File.Exists(dwgpath)) return "";
            // The bitmap is named after the DWG file, not the block, and the drawing's own
            // thumbnail is saved rather than a block preview.
            var bmpname = bmppath + @"\" + System.IO.Path.GetFileNameWithoutExtension(dwgpath) + ".bmp";
            if (File.Exists(bmpname))
            {
                DateTime dbmp = File.GetLastWriteTime(bmpname);
                DateTime ddwg = File.GetLastWriteTime(dwgpath);
                if (dbmp.CompareTo(ddwg) > 0) return bmpname;
            }
            Database _sourceDb = new Database(false, true);
            string fileoldpath = _sourceDb.TryReadFile(dwgpath);

            if (!Directory.Exists(bmppath)) Directory.CreateDirectory(bmppath);
            if (File.Exists(bmpname)) File.Delete(bmpname);
            // ThumbnailBitmap is the preview stored in the drawing. When the drawing has none, no
            // file is written and an empty path is returned; any older bitmap was already deleted
            // on the line above.
            var bm = _sourceDb.ThumbnailBitmap;
            if (bm != null) bm.Save(bmpname);

            _sourceDb.Dispose();
            if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
            return bm != null ? bmpname : "";
        }
        public static bool ExtractThumbnail(string blkname, string iconPath, Transaction tr, BlockTable bt)
        {
            // Renders a preview of the named non-anonymous block with CMLContentSearchPreviews and
            // saves it as iconPath\name.bmp. It returns false when the block is absent or
            // anonymous, or when any step throws, and the exception message is then written out.
            bool result = false;
            try
            {
                if (bt.Has(blkname))
                {
                    BlockTableRecord bd = (BlockTableRecord)tr.GetObject(bt[blkname], OpenMode.ForRead);
                    if (!bd.IsAnonymous)
                    {
                        if (!System.IO.Directory.Exists(iconPath)) System.IO.Directory.CreateDirectory(iconPath);
                        var imgsource = CMLContentSearchPreviews.GetBlockTRThumbnail(bd);
                        var image = ImageSourceToGDI(imgsource as BitmapSource);
                        // '*' is replaced with '_' so that names containing it still produce a
                        // valid file name.
                        var fname = iconPath + @"\" + bd.Name.Replace('*', '_') + ".bmp";
                        if (File.Exists(fname)) File.Delete(fname);
                        image.Save(fname);
                        result = true;
                    }
                }
            }
            catch (System.Exception ex)
            {
                EDs.WriteLine(ex.Message);
            }
            return result;
        }
        public static string ExtractBlockPath(string blockname, string iconPath)
        {
            return iconPath + @"\" + blockname.Replace('*', '_') + ".bmp";
        }
        public static string ExtractBlockThumbnail(string blkname, string iconPath, Transaction tr, BlockTable bt)
        {
            // Works like the bool version but returns the written path, or the text "none" when
            // the block is absent, anonymous or fails to render.
            string result = "none";
            try
            {
                if (bt.Has(blkname))
                {
                    BlockTableRecord bd = (BlockTableRecord)tr.GetObject(bt[blkname], OpenMode.ForRead);
                    if (!bd.IsAnonymous)
                    {
                        if (!System.IO.Directory.Exists(iconPath)) System.IO.Directory.CreateDirectory(iconPath);
                        var imgsource = CMLContentSearchPreviews.GetBlockTRThumbnail(bd);
                        var image = ImageSourceToGDI(imgsource as BitmapSource);
                        var fname = ExtractBlockPath(bd.Name, iconPath);
                        if (File.Exists(fname)) File.Delete(fname);
                        image.Save(fname);
                        result = fname;
                    }
                }
            }
            catch (Exception ex)
            {
                EDs.WriteLine(ex.Message);
            }
            return result;
        }
        public static int ExtractThumbnails(string iconPath, Transaction tr, BlockTable bt)
        {
            // Writes a preview for every named, non-layout block in bt and returns how many were
            // written. There is no catch, so one failure ends the loop and the exception leaves
            // the method.
            int bcount = 0;
            foreach (ObjectId id in bt)
            {
                BlockTableRecord bd = (BlockTableRecord)tr.GetObject(id, OpenMode.ForRead);
                if (bd.IsLayout || bd.IsAnonymous) continue;
                {
                    if (!System.IO.Directory.Exists(iconPath)) System.IO.Directory.CreateDirectory(iconPath);
                    var imgsource = CMLContentSearchPreviews.GetBlockTRThumbnail(bd);
                    var image = ImageSourceToGDI(imgsource as BitmapSource);
                    // Names are not escaped here, because anonymous blocks were skipped above.
                    var fname = iconPath + @"\" + bd.Name + ".bmp";
                    if (File.Exists(fname)) File.Delete(fname);
                    image.Save(fname);
                    bcount++;
                }
            }
            return bcount;
        }
        public static System.Drawing.Image ImageSourceToGDI(BitmapSource src)
        {
            // The stream is left open because a GDI+ Image created with FromStream needs its
            // stream for as long as the image is used.
            MemoryStream stream = new MemoryStream();
            BmpBitmapEncoder encoder = new BmpBitmapEncoder();
            encoder.Frames.Add(BitmapFrame.Create(src));
            encoder.Save(stream);
            // The stream position is rewound here so that Image.FromStream reads the data the
            // encoder wrote to the stream.
            stream.Flush();
            stream.Position = 0;
            return System.Drawing.Image.FromStream(stream);
        }
        public static string ExtractPreviewIcon(string blkname, string iconPath, Transaction tr, BlockTable bt)
        {
            // Saves the block's stored preview icon rather than a rendered thumbnail, and returns
            // the path or an empty string. The old file is deleted before HasPreviewIcon is
            // checked, so a block without an icon loses its previous bitmap.
            try
            {
                if (bt.Has(blkname))
                {
                    BlockTableRecord bd = (BlockTableRecord)tr.GetObject(bt[blkname], OpenMode.ForRead);
                    if (!bd.IsAnonymous)
                    {
                        if (!System.IO.Directory.Exists(iconPath)) System.IO.Directory.CreateDirectory(iconPath);
                        string fname = iconPath + @"\" + bd.Name.Replace('*', '_') + ".bmp";
                        EDs.Princ("fname=" + blkname + " " + fname);
                        if (File.Exists(fname)) File.Delete(fname);
                        if (bd.HasPreviewIcon)
                        {
                            bd.PreviewIcon.Save(fname);
                            return fname;
                        }
                        else EDs.Princ("btr.HasPreviewIcon=false");
                    }
                }
            }
            catch (System.Exception ex)
            {
                EDs.WriteLine(ex.Message);
            }
            return "";
        }
        public static bool PreviewIconSave(string blkname, string bmppath, string kpath, string kname, string def, string suffix = "")
        {
            // Saves the stored preview icon of a block from the DWG whose path Regs.Get returns.
            // It returns false only when that file is missing; a missing block or icon still
            // returns true.
            bool result = true;
            string filepath = Regs.Get<string>(kpath, kname, def, RegTFType.YesNo);
            if (!File.Exists(filepath)) return false;
            Database _sourceDb = new Database(false, true);
            string fileoldpath = _sourceDb.TryReadFile(filepath);
            using (Transaction tr = _sourceDb.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(_sourceDb.BlockTableId, OpenMode.ForRead);
                if (bt.Has(blkname))
                {
                    BlockTableRecord bd = (BlockTableRecord)tr.GetObject(bt[blkname], OpenMode.ForRead);
                    if (!bd.IsAnonymous)
                    {
                        if (!Directory.Exists(bmppath)) Directory.CreateDirectory(bmppath);
                        // suffix goes between the name and the extension. Example: "DOOR" with
                        // "_s" writes DOOR_s.bmp.
                        string fname = bmppath + @"\" + bd.Name.Replace('*', '_') + suffix + ".bmp";
                        if (File.Exists(fname)) File.Delete(fname);
                        if (bd.HasPreviewIcon)
                        {
                            bd.PreviewIcon.Save(fname);
                            result = true;
                        }
                        else EDs.Princ("btr.HasPreviewIcon=false");
                    }
                }
                tr.Commit();
            }
            _sourceDb.Dispose();
            if (File.Exists(fileoldpath)) File.Delete(fileoldpath);
            return result;
        }
        public static bool PreviewIconSave(string blkname, string bmppath, string suffix = "")
        {
            // Same as the file-based overload, but reads the working database. The result stays
            // true whether or not an icon was written.
            bool result = true;
            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead);
                if (bt.Has(blkname))
                {
                    BlockTableRecord bd = (BlockTableRecord)tr.GetObject(bt[blkname], OpenMode.ForRead);
                    if (!bd.IsAnonymous)
                    {
                        if (!System.IO.Directory.Exists(bmppath)) System.IO.Directory.CreateDirectory(bmppath);
                        var fname = bmppath + @"\" + bd.Name.Replace('*', '_') + suffix + ".bmp";
                        if (File.Exists(fname)) File.Delete(fname);
                        if (bd.HasPreviewIcon)
                        {
                            bd.PreviewIcon.Save(fname);
                            result = true;
                        }
                        else EDs.Princ("btr.HasPreviewIcon=false");
                    }
                }
                tr.Commit();
            }
            return result;
        }
    }
}
