using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace lorlaVik.AutoCad
{
    /// <summary>
    /// Every member is static and the class holds no fields, so nothing carries over between calls
    /// except what is written into the drawing databases themselves.
    /// </summary>
    public static class Tbls
    {
        /// <summary>
        /// Returns the id of a block definition named blockName in the active document, reusing an
        /// existing entry or else turning the whole of fileName into a new definition of that name.
        /// When reading or inserting throws an AutoCAD exception, the message is shown in an alert
        /// dialog and ObjectId.Null is returned instead of an exception.
        /// </summary>
        public static ObjectId InsertDWGAsBlock(string fileName, string blockName)
        {
            Document document  = Application.DocumentManager.MdiActiveDocument;
            Database db  = document.Database;
            Editor ed  = document.Editor;
            ObjectId outobjectId  = ObjectId.Null;
            // The lock is held across the whole transaction because db.Insert writes to the active
            // document's block table.
            using (DocumentLock lk = document.LockDocument())
            {
                using (Transaction tr  = db.TransactionManager.StartTransaction())
                {
                    BlockTable bt  = (BlockTable)tr.GetObject( db.BlockTableId ,OpenMode.ForRead);
                    // An existing definition wins and the file is not read at all, so later
                    // changes to the file are not picked up once the name is in the table.
                    if (bt.Has(blockName))
                        outobjectId = bt[blockName];
                    else
                    {
                        // Database(false, true) makes an empty database with no document, which
                        // ReadDwgFile can fill; the using block disposes it once Insert has copied
                        // what it needs.
                        using (Database temdb = new Database(false, true))
                        {
                            // Open the file for reading
                            try
                            {
                                // OpenForReadAndAllShare lets the file be read while another
                                // process has it open; the last argument is the password, left
                                // empty.
                                temdb.ReadDwgFile(fileName, FileOpenMode.OpenForReadAndAllShare, true, "");
                                // Insert with a name builds a block definition from temdb's model
                                // space; false means temdb need not be preserved, which is fine
                                // because it is discarded right after.
                                outobjectId = db.Insert(blockName, temdb, false);
                                ed.WriteMessage("\nSUCCESS: " + blockName);
                            }
                            catch(Autodesk.AutoCAD.Runtime.Exception ex)
                            {
                                Application.ShowAlertDialog(ex.Message);
                            }
                        }
                    }
                    // Commit runs on the failure path too, where nothing was written.
                    tr.Commit();
                }
            }
            return outobjectId;
        }

        /// <summary>
        /// Returns the ACI color index of the named layer in the working database, creating the
        /// layer first when it is missing, so a new name comes back as 0 from AddLayer's default
        /// color. Any exception leaves the default 7, for example the failure of GetObject when
        /// AddLayer returns ObjectId.Null for an invalid name.
        /// </summary>
        public static int LayerColorIndex( string layer)
        {
            int ci = 7;
            try
            {
                using (Transaction trans  = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    // AddLayer starts and commits its own transaction on the same database, nested
                    // in trans, so a layer it creates is visible to the GetObject call below.
                    ObjectId id  = Tbls.AddLayer(layer);
                    LayerTableRecord ltr  = trans.GetObject(id, OpenMode.ForRead) as LayerTableRecord;
                    ci = ltr.Color.ColorIndex;
                    trans.Commit();
                }
            }
            catch { }
            return ci;
        }
        /// <summary>
        /// Returns the name of the linetype assigned to the entity's layer, not to the entity
        /// itself, so an entity with its own linetype still reports its layer's. Any failure in the
        /// lookup gives "Continuous".
        /// </summary>
        public static string LayerLineType(Entity e)
        {
            string sret  = "Continuous";
            try
            {
                using (Transaction trans  = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    LayerTableRecord ltr  = trans.GetObject(e.LayerId, OpenMode.ForRead) as LayerTableRecord;
                    ObjectId ltypeId  = ltr.LinetypeObjectId;
                    LinetypeTableRecord ltype  = trans.GetObject(ltypeId, OpenMode.ForRead) as LinetypeTableRecord;
                    sret = ltype.Name;
                    trans.Commit();
                }
            }
            catch { }
            return sret;
        }
        /// <summary>
        /// Reads the color of the entity's layer through e.LayerId and never creates a layer; the
        /// entity's own color is ignored, so a red entity on a white layer gives 7. Any exception
        /// also gives 7.
        /// </summary>
        public static int LayerColorIndex(Entity e)
        {
            int ci = 7;
            try
            {
                using (Transaction trans  = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    LayerTableRecord ltr  = trans.GetObject(e.LayerId, OpenMode.ForRead) as LayerTableRecord;
                    ci = ltr.Color.ColorIndex;
                    trans.Commit();
                }
            }
            catch { }
            return ci;
        }
        /// <summary>
        /// Moves the object with this id onto the layer whose name Regs.Get returns for kpath and
        /// kname, with "0" passed as its default. With createnew the layer is added first when
        /// missing; without it, a name that is not in the table makes the assignment throw, the
        /// catch swallows it and the object keeps its layer.
        /// </summary>
        public static void SetLayer(this ObjectId id, string kpath, string kname, bool createnew  = true)
        {
            string layername  = Regs.Get<string>(kpath, kname, "0");
            using (Transaction trans  = id.Database.TransactionManager.StartTransaction())
            {
                if (createnew)
                    Tbls.AddLayer(layername);
                try
                {
                    // The last two arguments are openErased false and forceOpenOnLockedLayer true,
                    // so an object on a locked layer can still be moved; a non-entity id gives
                    // null from the cast and the resulting exception is swallowed.
                    Entity e  = trans.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
                    e.Layer = layername;
                }
                catch { }
                // The transaction commits even when the assignment failed; in that case nothing
                // but a possibly new layer was written.
                trans.Commit();
            }
        }
        /// <summary>
        /// Reads the layer name through Regs.Get with def passed as the default and hands it to the
        /// string overload, which creates the layer when it is missing.
        /// </summary>
        public static void SetLayer(this Entity ent, string kpath, string kname, string def, bool createnew  = true)
        {
            string layername  = Regs.Get<string>(kpath, kname, def);
            SetLayer(ent, layername);
        }
        /// <summary>
        /// Finds or creates layer la through AddLayer and assigns it by id, which also works on an
        /// entity that is not yet in a database. An invalid name makes AddLayer return
        /// ObjectId.Null, and the entity keeps its layer.
        /// </summary>
        public static void SetLayer(this Entity ent, string la)
        {
            ObjectId id  = AddLayer(la);
            try
            {
                // Both guards are needed: a null entity or the Null id from a rejected name must
                // not reach the LayerId setter.
                if (ent != null && id != ObjectId.Null)
                    ent.LayerId = id;
            }
            catch (System.Exception ex)
            {
                // Errors are printed through EDs.Princ rather than thrown, so callers get no
                // signal that the layer was not set.
                EDs.Princ("SetLayer Error: " + ex.Message);
            }
        }
        /// <summary>
        /// Returns the ids of every layer currently locked in the working database, in layer table
        /// order; an empty collection means none is locked.
        /// </summary>
        public static ObjectIdCollection LockedLayers()
        {
            ObjectIdCollection ret  = new ObjectIdCollection();
            using (Transaction trans  = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                LayerTable lt  = trans.GetObject( HostApplicationServices.WorkingDatabase.LayerTableId ,OpenMode.ForRead) as LayerTable;
                foreach (ObjectId id in lt)
                {
                    LayerTableRecord ltr  = trans.GetObject(id, OpenMode.ForRead) as LayerTableRecord;
                    if (ltr.IsLocked)
                        ret.Add(id);
                }
                trans.Commit();
            }
            return ret;
        }
        /// <summary>
        /// An empty collection returns without starting a transaction. Each layer is opened with
        /// openErased and forceOpenOnLockedLayer set, and a failure on one id is swallowed so the
        /// remaining layers are still unlocked.
        /// </summary>
        public static void UnLockLayers(ObjectIdCollection lockedlayers)
        {
            if (lockedlayers.Count == 0)
                return;
            using (Transaction trans  = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in lockedlayers)
                {
                    try
                    {
                        LayerTableRecord ltr  = trans.GetObject(id, OpenMode.ForWrite, true, true) as LayerTableRecord;
                        ltr.IsLocked = false;
                    }
                    catch { }
                }
                trans.Commit();
            }
        }
        /// <summary>
        /// Unlike UnLockLayers there is no catch per item: one failing id throws out of the loop,
        /// trans is disposed without commit and none of the listed layers is locked.
        /// </summary>
        public static void LockLayers(ObjectIdCollection lockedlayers)
        {
            if (lockedlayers.Count == 0)
                return;
            using (Transaction trans  = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in lockedlayers)
                {
                    LayerTableRecord ltr  = trans.GetObject(id, OpenMode.ForWrite) as LayerTableRecord;
                    ltr.IsLocked = true;
                }
                trans.Commit();
            }
        }
        /// <summary>
        /// Reads dwgpath into db and returns the path of the temporary copy it had to make, or an
        /// empty string when the direct read worked. If the direct read throws, the message is
        /// printed, the file is copied to a temp name and that copy is read instead; an error on
        /// the copy propagates to the caller.
        /// </summary>
        public static string TryReadFile( this Database db, string dwgpath)
        {
            string tmpfile  = "";
            try
            {
                db.ReadDwgFile(dwgpath, FileShare.Read, true, "");
            }
            catch(System.Exception ex)
            {
                EDs.Princ("TryReadFile: " + ex.Message);
                // The copy is read instead of the original, so the side database can be filled
                // from a file the first read could not use; Files.GetTempFileName supplies the
                // name.
                tmpfile = Files.GetTempFileName();
                File.Copy(dwgpath, tmpfile, true);
                db.ReadDwgFile(tmpfile, FileShare.Read, true, "");
            }
            // Callers delete the returned path only after CloseInput, and they guard the delete
            // with File.Exists, which is false when no copy was made.
            return tmpfile;
        }
        /// <summary>
        /// Lists the names of the block definitions in a DWG file, sorted, leaving out layout
        /// blocks and anonymous blocks. For example, a file with *Model_Space, *Paper_Space, *U3,
        /// DOOR and Bolt gives Bolt and DOOR. A missing file gives an empty list.
        /// </summary>
        public static List<string> GetAllBlock(string filepath)
        {
            List<string> lsret  = new List<string>();
            if (!File.Exists(filepath))
                return lsret;
            Database cusdb  = new Database(false, true);
            string tmpfilepath  = cusdb.TryReadFile(filepath);
            using (Transaction traninsertd  = cusdb.TransactionManager.StartTransaction())
            {
                BlockTable dbbt  = traninsertd.GetObject(cusdb.BlockTableId, OpenMode.ForRead) as BlockTable;
                ObjectIdCollection ids  = new ObjectIdCollection();

                foreach (ObjectId id in dbbt)
                {
                    BlockTableRecord btr  = traninsertd.GetObject(id, OpenMode.ForRead) as BlockTableRecord;
                    if (btr != null)
                        if (!btr.IsLayout && !btr.IsAnonymous)
                            lsret.Add(btr.Name);
                }
                lsret.Sort();
                traninsertd.Commit();
            }
            // CloseInput(true) finishes the read and releases the file, which must happen before
            // the temporary copy can be deleted.
            cusdb.CloseInput(true);
            if (File.Exists(tmpfilepath))
                File.Delete(tmpfilepath);
            return lsret;
        }
        /// <summary>
        /// Keeps only names equal to filter when case is ignored; block names are unique regardless
        /// of case, so the result has zero or one entry. For example, filter "door" on Bolt and
        /// DOOR gives DOOR.
        /// </summary>
        public static List<string> GetAllBlock(string filepath, string filter)
        {
            return GetAllBlock(filepath).Where(x => x.ToUpper() == filter.ToUpper()).ToList();
        }
        /// <summary>
        /// Lists blocks from the file whose path Regs.Get returns for keypath and kname, with
        /// defaultpath passed as its default. A non-empty filter keeps names that contain it,
        /// ignoring case, so "oo" keeps DOOR and FOOT but drops Bolt; an empty filter keeps every
        /// named block that is not a layout.
        /// </summary>
        public static List<string> GetAllBlock(string keypath, string kname, string defaultpath, string filter  = "")
        {
            List<string> lsret  = new List<string>();

            string filepath  = Regs.Get<string>(keypath, kname, defaultpath);
            if (!File.Exists(filepath))
                return lsret;
            Database cusdb  = new Database(false, true);
            string tmpfilepath  = cusdb.TryReadFile(filepath);
            using (Transaction traninsertd  = cusdb.TransactionManager.StartTransaction())
            {
                BlockTable dbbt  = traninsertd.GetObject(cusdb.BlockTableId, OpenMode.ForRead) as BlockTable;
                ObjectIdCollection ids  = new ObjectIdCollection();
                foreach (ObjectId id in dbbt)
                {
                    BlockTableRecord btr  = traninsertd.GetObject(id, OpenMode.ForRead) as BlockTableRecord;
                    // The conditional yields true when filter is empty, so the name test is
                    // skipped rather than matching on an empty substring.
                    if (!btr.IsLayout && !btr.IsAnonymous && (filter != "" ? btr.Name.ToUpper().Contains(filter.ToUpper()) : true))
                        lsret.Add(btr.Name);
                }
                lsret.Sort();
                traninsertd.Commit();
            }
            cusdb.CloseInput(true);
            // The side database is disposed after its input is closed and before the temporary
            // copy is deleted.
            cusdb.Dispose();
            if (File.Exists(tmpfilepath))
                File.Delete(tmpfilepath);
            return lsret;
        }

        /// <summary>
        /// Makes an unsaved BlockReference at the origin for blockName. When the working database
        /// lacks the definition, InitialBlockId clones it from filepath. No attribute references
        /// are built, and null is returned when the block is found nowhere.
        /// </summary>
        public static BlockReference InitialBlockFromFile(string blockName, string filepath)
        {
            ObjectId objId  = InitialBlockId(blockName, filepath);
            return objId == ObjectId.Null ? null : new BlockReference(Point3d.Origin, objId);
        }
        /// <summary>
        /// This overload and the five after it fill in the origin, angle 0, scale 1 and indb null
        /// as needed and all end in the Scale3d overload; this one drops the attribute list that
        /// overload builds.
        /// </summary>
        public static BlockReference InitialBlock(string blockName, string kpath, string kname)
        {
            List<AttributeReference> atrs  = new List<AttributeReference>();
            double angle  = 0;
            double scale  = 1;
            Point3d pto  = new Point3d(0, 0, 0);
            Database indb  = null;
            return InitialBlock(blockName, pto, ref atrs, kpath, kname, angle, scale, indb);
        }
        /// <summary>
        /// Behaves like the overload above; the full overload reads the file location itself from
        /// kpath and kname.
        /// </summary>
        public static BlockReference InitialBlock(string blockName, string kpath, string kname, string def)
        {
            string dwgpath  = Regs.Get<string>(kpath, kname, def);
            List<AttributeReference> atrs  = new List<AttributeReference>();
            double angle  = 0;
            double scale  = 1;
            Point3d pto  = new Point3d(0, 0, 0);
            Database indb  = null;
            return InitialBlock(blockName, pto, ref atrs, kpath, kname, angle, scale, indb);
        }
        /// <summary>
        /// Because atrs is passed by ref and the full overload assigns a new list, the caller's
        /// variable ends up pointing at a fresh list rather than having items added to the one it
        /// passed.
        /// </summary>
        public static BlockReference InitialBlock(string blockName, ref List<AttributeReference> atrs, string kpath, string kname)
        {
            double angle  = 0;
            double scale  = 1;
            Point3d pto  = new Point3d(0, 0, 0);
            Database indb  = null;
            return InitialBlock(blockName, pto, ref atrs, kpath, kname, angle, scale, indb);
        }

        /// <summary>
        /// Places the reference at p; the angle stays 0, the scale 1 and the target is the working
        /// database.
        /// </summary>
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs, string kpath, string kname)
        {
            double angle  = 0;
            double scale  = 1;
            Database indb  = null;
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, scale, indb);
        }
        /// <summary>
        /// Adds the rotation angle; the scale stays 1 and the target is the working database.
        /// </summary>
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs,  string kpath, string kname, double angle)
        {
            double scale  = 1;
            Database indb  = null;
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, scale, indb);
        }
        /// <summary>
        /// Adds a uniform scale; indb null makes the full overload use the working database.
        /// </summary>
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs, string kpath, string kname, double angle, double scale)
        {
            Database indb  = null;
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, scale, indb);
        }
        /// <summary>
        /// Turns the single factor into Scale3d(scale, scale, scale), so 2 gives (2, 2, 2), before
        /// delegating.
        /// </summary>
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs, string kpath, string kname, double angle, double scale, Database indb)
        {
            Scale3d s3d  = new Scale3d(scale, scale, scale);
            return InitialBlock(blockName, p, ref atrs, kpath, kname, angle, s3d, indb);
        }
        /// <summary>
        /// Tries each path in order and stops at the first one that yields a reference. With three
        /// paths where only the second holds the block, the first call gives null, i becomes 1, the
        /// second call succeeds and the third file is never read. An empty list returns null, and
        /// because InitialBlockFromFile checks the working database first, a block already defined
        /// there is used whichever path comes first.
        /// </summary>
        public static BlockReference InitialBlockFromFiles(string blockName, Point3d p, ref List<AttributeReference> atrs, List<string> filepaths, double angle, double scale)
        {
            BlockReference br  = null;
            if (filepaths.Count == 0)
                return null;
            int i  = 0;
            br = InitialBlockFromFile(blockName, ref atrs, filepaths[i], p, angle, scale);
            // The bound i < Count - 1 keeps i + 1 inside the list; with a single path the loop
            // body never runs.
            while (br == null && i < filepaths.Count - 1)
            {
                i++;
                br = InitialBlockFromFile(blockName, ref atrs, filepaths[i], p, angle, scale);
            }
            return br;
        }
        /// <summary>
        /// Adds attribute references to a block reference that already sits in a database, inside
        /// the caller's transaction tr, one for each non-constant attribute definition of its
        /// block, and returns them. The definition is looked up by br.RealName() in db, else
        /// br.Database, else the working database. Exceptions are printed, not thrown, and the list
        /// then holds only what was added before the failure.
        /// </summary>
        public static List<AttributeReference> Initial(this BlockReference br, Transaction tr, Database db = null)
        {
            if (db == null)
                db = br.Database;
            if (db == null)
                db = HostApplicationServices.WorkingDatabase;
            List<AttributeReference> atrfs  = new List<AttributeReference>();
            try
            {
                // Search opens and commits its own transaction, so this lookup does not depend on
                // tr; a name missing from the block table returns the empty list at once.
                ObjectId btrId  = db.Search(br.RealName(), Tbls.TBType.Block);
                if (btrId == ObjectId.Null)
                    return atrfs;
                BlockTableRecord btr  = tr.GetObject(btrId, OpenMode.ForRead) as BlockTableRecord;
                if (btr != null)
                {
                    foreach (ObjectId id in btr)
                    {
                        DBObject ent  = id.GetObject(OpenMode.ForRead);
                        AttributeDefinition attDef  = ent as AttributeDefinition;
                        if (attDef != null)
                        {
                            // Constant attributes live only in the definition and get no
                            // reference.
                            if (!attDef.Constant)
                            {
                                AttributeReference attRef  = new AttributeReference();
                                attRef.SetAttributeFromBlock(attDef, br.BlockTransform);
                                // Reading the text with its field codes keeps any fields intact.
                                // The ?BlockRefId placeholder is replaced by an _ObjId field code
                                // that carries this reference's numeric id, so a field in the
                                // attribute can point back at its own block reference. Each later
                                // call adds another set of references.
                                attRef.TextString = attRef.getTextWithFieldCodes().Replace("?BlockRefId", "%<\\_ObjId " + br.ObjectId.OldIdPtr + ">%");
                                // AppendAttribute works only on a reference that is in a database,
                                // which is why this overload needs a resident br and a live tr;
                                // AddNewlyCreatedDBObject then hands the attribute to tr.
                                br.AttributeCollection.AppendAttribute(attRef);
                                tr.AddNewlyCreatedDBObject(attRef, true);
                                atrfs.Add(attRef);
                            }
                        }
                    }
                }
            }
            catch(System.Exception ex)
            {
                EDs.Princ("BlockReference.Initial ee=" + ex);
            }
            return atrfs;
        }
        /// <summary>
        /// Builds the same attribute references in its own transaction on the database that holds
        /// the definition, but does not attach them to br or add them to any database; each gets
        /// the definition's default text. The caller has to append them itself once br is in a
        /// database.
        /// </summary>
        public static List<AttributeReference> Initial(this BlockReference br, Database db = null)
        {
            if (db == null)
                db = br.Database;
            if (db == null)
                db = HostApplicationServices.WorkingDatabase;
            List<AttributeReference> atrfs  = new List<AttributeReference>();
            ObjectId btrId  = db.Search(br.RealName(), Tbls.TBType.Block);
            if (btrId == ObjectId.Null)
                return atrfs;
            using (Transaction tr  =  btrId.Database.TransactionManager.StartTransaction())
            {
                BlockTableRecord btr  = tr.GetObject(btrId, OpenMode.ForRead) as BlockTableRecord;
                if (btr != null)
                {
                    foreach (ObjectId id in btr)
                    {
                        DBObject ent  = id.GetObject(OpenMode.ForRead);
                        AttributeDefinition attDef  = ent as AttributeDefinition;

                        if (attDef != null)
                        {
                            if (!attDef.Constant)
                            {
                                AttributeReference arf  = new AttributeReference();
                                arf.SetAttributeFromBlock(attDef, br.BlockTransform);
                                // The text is copied from the definition as it stands; no field
                                // placeholder is replaced in this overload.
                                arf.TextString = attDef.TextString;
                                atrfs.Add(arf);
                            }
                        }
                    }
                }
                tr.Commit();
            }
            return atrfs;
        }
        /// <summary>
        /// Wrapper that builds and then drops the attribute list, for callers that only need the
        /// reference.
        /// </summary>
        public static BlockReference InitialBlockFromFile(string blockName, string filepath, Point3d p, double angle  = 0, double scale  = 1)
        {
            List<AttributeReference> atrs  = new List<AttributeReference>();
            return InitialBlockFromFile(blockName, ref atrs, filepath, p, angle, scale);
        }
        /// <summary>
        /// Returns an unsaved BlockReference for blockName at p with the given angle and uniform
        /// scale, and puts in atrs a new attribute reference for each non-constant attribute
        /// definition. None of these objects is added to a database. An existing, non-erased
        /// definition in the working database is used as it is; otherwise the definition is cloned
        /// from filepath, and null comes back when the file is missing or lacks the block.
        /// </summary>
        public static BlockReference InitialBlockFromFile(string blockName, ref List<AttributeReference> atrs, string filepath, Point3d p, double angle  = 0, double scale  = 1)
        {
            atrs = new List<AttributeReference>();
            Database acurdb  = HostApplicationServices.WorkingDatabase;
            BlockReference br  = null;
            using (Transaction trandw  = acurdb.TransactionManager.StartTransaction())
            {

                BlockTable dtbl2  = acurdb.BlockTableId.GetObject(OpenMode.ForRead) as BlockTable;
                ObjectId insertedblockId  = ObjectId.Null;
                // The indexer can return the id of an erased record, hence the IsErased test; an
                // erased match falls through to loading from the file.
                if (dtbl2.Has(blockName) && !dtbl2[blockName].IsErased)
                    insertedblockId = dtbl2[blockName];
                else
                {
                    // Returning here disposes trandw without commit, which loses nothing because
                    // nothing has been written yet.
                    if (!File.Exists(filepath))
                        return br;
                    Database tmpdb  = new Database(false, true);

                    string tmpfile  = tmpdb.TryReadFile(filepath);
                    using (Transaction tranbt  = tmpdb.TransactionManager.StartTransaction())
                    {
                        BlockTable dtbl  = tranbt.GetObject(tmpdb.BlockTableId, OpenMode.ForRead) as BlockTable;
                        ObjectIdCollection objIds  = new ObjectIdCollection();
                        if (dtbl.Has(blockName))
                        {
                            insertedblockId = dtbl[blockName];
                            objIds.Add(insertedblockId);
                            IdMapping iMap  = new IdMapping();
                            // WblockCloneObjects copies the definition from tmpdb into acurdb's
                            // block table, and Replace lets the copy overwrite a record of the
                            // same name that is already there.
                            tmpdb.WblockCloneObjects(objIds, acurdb.BlockTableId, iMap, DuplicateRecordCloning.Replace, false);
                            // The IdMapping turns the source id into the id of the copy in acurdb;
                            // without this step the reference would point at a record in tmpdb,
                            // which is disposed below.
                            insertedblockId = iMap[insertedblockId].Value;
                        }
                    }
                    // Input is closed before Dispose and before the temporary copy is deleted, so
                    // the file is no longer held when File.Delete runs.
                    tmpdb.CloseInput(true);
                    tmpdb.Dispose();
                    if (File.Exists(tmpfile))
                        File.Delete(tmpfile);
                }
                if (insertedblockId != ObjectId.Null)
                {
                    br = new BlockReference(p, insertedblockId);
                    // Scale3d(scale) applies the same factor on all three axes.
                    br.ScaleFactors = new Scale3d(scale);
                    // The angle is used as given, in radians, unlike InitialBlock, which adds
                    // Coords.Rot0() to it.
                    br.Rotation = angle;
                    BlockTableRecord btr  = insertedblockId.GetObject(OpenMode.ForRead) as BlockTableRecord;
                    if (btr != null)
                    {
                        foreach (ObjectId id in btr)
                        {
                            DBObject ent  = id.GetObject(OpenMode.ForRead);
                            AttributeDefinition attDef  = ent as AttributeDefinition;
                            if (attDef != null)
                            {
                                if (!attDef.Constant)
                                {
                                    AttributeReference attRef  = new AttributeReference();
                                    // SetAttributeFromBlock copies the definition's properties
                                    // moved by br.BlockTransform, so position, scale and rotation
                                    // must already be set on br for the attribute to land next to
                                    // it.
                                    attRef.SetAttributeFromBlock(attDef, br.BlockTransform);
                                    atrs.Add(attRef);
                                }
                            }
                        }
                    }
                }
                trandw.Commit();
            }
            return br;
        }
        /// <summary>
        /// Works like InitialBlockFromFile but targets indb or the working database, takes a full
        /// Scale3d, gets the file path from Regs.Get with kpath and kname, and adds Coords.Rot0()
        /// to the angle. The returned reference and the references in atrs are not added to any
        /// database.
        /// </summary>
        public static BlockReference InitialBlock(string blockName, Point3d p, ref List<AttributeReference> atrs, string kpath, string kname, double angle, Scale3d scale, Database indb)
        {
            atrs = new List<AttributeReference>();
            Database insertdb  = indb == null ? HostApplicationServices.WorkingDatabase : indb;
            BlockReference br  = null;
            using (Transaction trandw  = insertdb.TransactionManager.StartTransaction())
            {
                BlockTable dtbl2  = insertdb.BlockTableId.GetObject(OpenMode.ForRead) as BlockTable;
                ObjectId insertedblockId  = ObjectId.Null;
                if (dtbl2.Has(blockName) && !dtbl2[blockName].IsErased)
                    insertedblockId = dtbl2[blockName];
                else
                {
                    // If the stored path is not an existing file, the user is prompted through
                    // Vars.GetPath, and any status other than OK returns null.
                    string filepath  = Regs.Get<string>(kpath, kname, "C:\\");
                    if (!File.Exists(filepath))
                    {
                        PromptStatus ps  = Vars.GetPath(kpath, kname, "", "C:\\", "Drawing (*.dwg)|*.dwg");
                        if (ps != PromptStatus.OK)
                            return br;
                    }
                    // The path is read again from Regs.Get rather than taken from the prompt, and
                    // it must name an existing file this time, or null is returned.
                    filepath = Regs.Get<string>(kpath, kname, "C:\\");
                    if (!File.Exists(filepath))
                        return br;
                    Database tmpdb  = new Database(false, true);
                    string tmpfile  = tmpdb.TryReadFile(filepath);
                    using (Transaction tranbt  = tmpdb.TransactionManager.StartTransaction())
                    {
                        BlockTable dtbl  = tranbt.GetObject(tmpdb.BlockTableId, OpenMode.ForRead) as BlockTable;
                        ObjectIdCollection objIds  = new ObjectIdCollection();
                        if (dtbl.Has(blockName))
                        {
                            insertedblockId = dtbl[blockName];
                            objIds.Add(insertedblockId);
                            IdMapping iMap  = new IdMapping();
                            // The copy goes into insertdb's block table, and Replace lets it
                            // overwrite a record of the same name there.
                            tmpdb.WblockCloneObjects(objIds, insertdb.BlockTableId, iMap, DuplicateRecordCloning.Replace, false);
                            insertedblockId = iMap[insertedblockId].Value;
                        }
                        tranbt.Commit();
                    }
                    tmpdb.CloseInput(true);
                    tmpdb.Dispose();
                    if (File.Exists(tmpfile))
                        File.Delete(tmpfile);
                }
                if (insertedblockId != ObjectId.Null)
                {
                    br = new BlockReference(p, insertedblockId);
                    br.ScaleFactors = scale;
                    // Coords.Rot0() is added to the given angle, so with angle 0 the reference is
                    // rotated by that value alone.
                    br.Rotation = angle + Coords.Rot0();
                    BlockTableRecord btr  = insertedblockId.GetObject(OpenMode.ForRead) as BlockTableRecord;
                    if (btr != null)
                    {
                        foreach (ObjectId id in btr)
                        {
                            DBObject ent  = id.GetObject(OpenMode.ForRead);
                            AttributeDefinition attDef  = ent as AttributeDefinition;
                            if (attDef != null)
                            {
                                if (!attDef.Constant)
                                {
                                    AttributeReference attRef  = new AttributeReference();
                                    attRef.SetAttributeFromBlock(attDef, br.BlockTransform);
                                    atrs.Add(attRef);
                                }
                            }
                        }
                    }
                }
                trandw.Commit();
            }
            return br;
        }
        /// <summary>
        /// Creates a reference to blkname at pt with the given rotation, cloning the definition
        /// from filepath when needed, and returns it, or null when the block is found nowhere. With
        /// at least two extra arguments in an even count, the reference is passed to iB.ToDatabase
        /// with the record from Curs.GetBlockTableRecord, and objs are applied as name and value
        /// pairs through Blocks.Property. Otherwise the pairs are not applied and the reference is
        /// returned as built.
        /// </summary>
        public static BlockReference NewBlock(string blkname, Point3d pt, string filepath, double angle, params object[] objs)
        {

            BlockReference iB  = null;
            using (Transaction acTrans  = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {
                // InitialBlockId starts its own transaction on the working database, nested in
                // acTrans, so a definition it clones is usable here.
                ObjectId blockid  = InitialBlockId(blkname, filepath);
                if (blockid != ObjectId.Null)
                {
                    iB = new BlockReference(pt, blockid);
                    iB.Rotation = angle;
                    // Length above 1 and even: four items give pairs (0, 1) and (2, 3); zero, one
                    // or three items skip this block entirely.
                    if (objs.Length > 1 && (objs.Length % 2) == 0)
                    {
                        BlockTableRecord btr  = Curs.GetBlockTableRecord(acTrans, OpenMode.ForWrite);
                        iB.ToDatabase(acTrans, btr);
                        for (int i  = 0; i < objs.Length; i += 2)
                            Blocks.Property(iB, objs[i] as string, objs[i + 1]);
                    }
                }
                else
                    EDs.WriteLine("Block: " + blkname + " was not found in " + filepath);
                acTrans.Commit();
            }
            return iB;
        }
        /// <summary>
        /// Returns the exploded pieces of a reference to blkname rather than the reference itself.
        /// Without property pairs, the reference is burst as built. With pairs, it is first passed
        /// to SS.ToDatabase so Blocks.Property can act on it, then burst, and then id.Delete is
        /// called on the id that was returned. An empty collection with a message comes back when
        /// the block is found nowhere.
        /// </summary>
        public static DBObjectCollection Initial(string blkname, Point3d pt, string filepath, double angle, params object[] objs)
        {
            DBObjectCollection dbs  = new DBObjectCollection();

            using (Transaction acTrans  = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
            {

                ObjectId blockid  = InitialBlockId(blkname, filepath);
                if (blockid != ObjectId.Null)
                {
                    BlockReference iB  = new BlockReference(pt, blockid);
                    iB.Rotation = angle;
                    if (objs.Length > 1 && (objs.Length % 2) == 0)
                    {
                        ObjectId id  = SS.ToDatabase(iB);
                        for (int i  = 0; i < objs.Length; i += 2)
                        {
                            Blocks.Property(iB, objs[i] as string, objs[i + 1]);
                        }

                        // Burst runs before Delete, while the reference still carries the
                        // properties just set.
                        dbs.Add(iB.Burst());
                        id.Delete();
                    }
                    else
                        dbs.Add(iB.Burst());
                }
                else
                    EDs.WriteLine("Block: " + blkname + " was not found in " + filepath);
                acTrans.Commit();
            }
            return dbs;
        }
        /// <summary>
        /// Copies into the working database the layers, dimension styles and named non-layout
        /// blocks of dwgpath whose names are not there yet, each part switched on by its flag. Each
        /// part has its own try, so a failure in one is shown in a MessageBox and the next part
        /// still runs. A missing file returns without any change.
        /// </summary>
        public static void InitialDWG(string dwgpath, bool dimstyle  = true, bool layer  = true, bool block  = true)
        {
            string tmpName = dwgpath;

            if (!File.Exists(tmpName))
                return;
            Database acurdb  = HostApplicationServices.WorkingDatabase;
            using (Transaction trandw  = acurdb.TransactionManager.StartTransaction())
            {
                Database tmpdb  = new Database(false, true);
                // The file is read directly with no temporary copy, unlike the loaders that use
                // TryReadFile, and a read error here leaves the method.
                tmpdb.ReadDwgFile(dwgpath, FileShare.Read, true, "");
               
                using (Transaction tranbt  = tmpdb.TransactionManager.StartTransaction())
                {
                    if (layer)
                    {
                        try
                        {
                            LayerTable drlt  = trandw.GetObject(acurdb.LayerTableId, OpenMode.ForRead) as LayerTable;
                            ObjectIdCollection objids  = new ObjectIdCollection();
                            LayerTable tmplt  = tranbt.GetObject(tmpdb.LayerTableId, OpenMode.ForRead) as LayerTable;
                            foreach (ObjectId id in tmplt)
                            {
                                LayerTableRecord cltr  = tranbt.GetObject(id, OpenMode.ForRead, false) as LayerTableRecord;

                                // Only names absent from the current drawing are cloned: if it has
                                // 0 and WALL and the file has 0, WALL and DOOR, only DOOR is
                                // copied and the other two are reported as existing.
                                if (!drlt.Has(cltr.Name))
                                {
                                    objids.Add(id);
                                    EDs.Princ("Layer is copied: " + cltr.Name);
                                }
                                else
                                    EDs.Princ("Layer is exists: " + cltr.Name);
                                cltr.Dispose();
                            }
                            IdMapping iMap  = new IdMapping();
                            // Since objids holds only missing names, the Replace option never
                            // meets a layer of this drawing with the same name.
                            tmpdb.WblockCloneObjects(objids, acurdb.LayerTableId, iMap, DuplicateRecordCloning.Replace, false);
                        }
                        catch(Autodesk.AutoCAD.Runtime.Exception ex)
                        {
                            MessageBox.Show("Error while open file:" + dwgpath + "\n" + ex.Message);
                        }
                    }
                    if (dimstyle)
                    {
                        try
                        {
                            DimStyleTable drlt  = trandw.GetObject(acurdb.DimStyleTableId, OpenMode.ForRead) as DimStyleTable;
                            ObjectIdCollection objids  = new ObjectIdCollection();
                            DimStyleTable tmplt  = tranbt.GetObject(tmpdb.DimStyleTableId, OpenMode.ForRead) as DimStyleTable;
                            foreach (ObjectId id in tmplt)
                            {
                                DimStyleTableRecord cltr  = tranbt.GetObject(id, OpenMode.ForRead, false) as DimStyleTableRecord;

                                // Existing dimension styles are skipped silently here, whereas the
                                // layer part prints one line for each skipped layer.
                                if (!drlt.Has(cltr.Name))
                                {
                                    objids.Add(id);
                                    EDs.Princ("DimStyle is copied: " + cltr.Name);
                                }
                                cltr.Dispose();
                            }
                            IdMapping iMap  = new IdMapping();
                            tmpdb.WblockCloneObjects(objids, acurdb.DimStyleTableId, iMap, DuplicateRecordCloning.Replace, false);
                        }
                        catch (Autodesk.AutoCAD.Runtime.Exception ex)
                        {
                            MessageBox.Show("Error while open file:" + dwgpath + "\n" + ex.Message);
                        }
                    }
                    if (block)
                    {
                        try
                        {
                            BlockTable drlt  = trandw.GetObject(acurdb.BlockTableId, OpenMode.ForRead) as BlockTable;
                            ObjectIdCollection objids  = new ObjectIdCollection();
                            BlockTable tmplt  = tranbt.GetObject(tmpdb.BlockTableId, OpenMode.ForRead) as BlockTable;
                            foreach (ObjectId id in tmplt)
                            {
                                BlockTableRecord cltr  = tranbt.GetObject(id, OpenMode.ForRead, false) as BlockTableRecord;
                                // The name is tested against the current table first and the
                                // layout and anonymous filter second; Ignore keeps the current
                                // drawing's record wherever a name clashes during the clone.
                                if (!drlt.Has(cltr.Name))
                                {
                                    if(!cltr.IsAnonymous && !cltr.IsLayout)
                                    {
                                        objids.Add(id);
                                    }
                                    
                                }
                            }
                            IdMapping iMap  = new IdMapping();
                            tmpdb.WblockCloneObjects(objids, acurdb.BlockTableId, iMap, DuplicateRecordCloning.Ignore, false);
                        }
                        catch (System.Exception ex)
                        {
                            MessageBox.Show("Error while open file:" + dwgpath + "\n" + ex.Message);
                        }
                    }
                    
                    tranbt.Commit();
                }
                // tranbt is committed and tmpdb's input closed before trandw commits.
                tmpdb.CloseInput(true);
                trandw.Commit();
            }
        }
        /// <summary>
        /// Copies every model-space entity of dwgpath into db's model space and returns
        /// the new ids in source order. Returns an empty collection when the file does not exist.
        /// </summary>
        public static ObjectIdCollection CloneDWG(this Database db, string dwgpath)
        {
            ObjectIdCollection ret  = new ObjectIdCollection();
            string tmpName  = dwgpath;

            if (!File.Exists(tmpName))
                return ret;
            using (Transaction tran  = db.TransactionManager.StartTransaction())
            {
                BlockTable drlt  = tran.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                using (Database tmpdb  = new Database(false, true))
                {
                    using (Transaction tranbt  = tmpdb.TransactionManager.StartTransaction())
                    {
                        tmpdb.ReadDwgFile(dwgpath, FileShare.Read, true, "");
                        BlockTableRecord tmpmodelSpace  = tranbt.GetObject(tmpdb.ModelSpaceId(), OpenMode.ForRead) as BlockTableRecord;
                        ObjectIdCollection objids  = new ObjectIdCollection();
                        // Every entity in the source model space is collected; paper space layouts
                        // are not read.
                        foreach (ObjectId e in tmpmodelSpace)
                            objids.Add(e);
                        IdMapping iMap  = new IdMapping();
                        // The destination owner is db's model space record, so the clones land in
                        // the model space of db. Ignore keeps db's existing symbol records,
                        // such as layers and styles of the same name.
                        tmpdb.WblockCloneObjects(objids, SymbolUtilityServices.GetBlockModelSpaceId(db), iMap, DuplicateRecordCloning.Ignore, false);
                        foreach (ObjectId id in objids)
                            ret.Add(iMap[id].Value);
                        tranbt.Commit();
                    }
                    // Input is closed inside the using block so the file is released before tmpdb
                    // is disposed.
                    tmpdb.CloseInput(true);
                }
                tran.Commit();
            }
            return ret;
        }
        /// <summary>
        /// Clones the model space of dwgpath into db's model space as CloneDWG does, then builds
        /// the result with objids.Clone, calls objids.Delete and commits. A missing file gives an
        /// empty collection.
        /// </summary>
        public static DBObjectCollection CloneFromDWG(this Database db, string dwgpath)
        {
            DBObjectCollection ret  = new DBObjectCollection();
            ObjectIdCollection objids  = new ObjectIdCollection();
            string tmpName  = dwgpath;

            if (!File.Exists(tmpName))
                return new DBObjectCollection();
            using (Transaction tran  = db.TransactionManager.StartTransaction())
            {
                BlockTable drlt  = tran.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                using (Database tmpdb  = new Database(false, true))
                {
                    using (Transaction tranbt  = tmpdb.TransactionManager.StartTransaction())
                    {
                        tmpdb.ReadDwgFile(dwgpath, FileShare.Read, true, "");
                        BlockTableRecord tmpmodelSpace  = tranbt.GetObject(tmpdb.ModelSpaceId(), OpenMode.ForRead) as BlockTableRecord;
                        ObjectIdCollection tmpobjids  = new ObjectIdCollection();
                        foreach (ObjectId e in tmpmodelSpace)
                            tmpobjids.Add(e);
                        IdMapping iMap  = new IdMapping();
                        tmpdb.WblockCloneObjects(tmpobjids, SymbolUtilityServices.GetBlockModelSpaceId(db), iMap, DuplicateRecordCloning.Ignore, false);
                        foreach (ObjectId id in tmpobjids)
                            objids.Add(iMap[id].Value);
                        tranbt.Commit();
                    }
                    tmpdb.CloseInput(true);

                }
                // Clone is called before Delete, while the copied entities are still in db.
                ret = objids.Clone();
                objids.Delete();
                tran.Commit();
            }
            return ret;
        }
        /// <summary>
        /// Returns the id of blockName's definition in indb or the working database, cloning it
        /// from dwgpath when the name is missing or erased. Ignore is used here, whereas the
        /// InitialBlock loaders use Replace. ObjectId.Null is returned when the file is missing,
        /// and it stays Null when the file lacks the block.
        /// </summary>
        public static ObjectId InitialBlockId(string blockName, string dwgpath, Database indb  = null)
        {
            Database insertdb  = indb ?? HostApplicationServices.WorkingDatabase;
            ObjectId insertedblockId  = ObjectId.Null;
            using (Transaction acTrans  = insertdb.TransactionManager.StartTransaction())
            {
                BlockTable dtbl2  = insertdb.BlockTableId.GetObject(OpenMode.ForRead) as BlockTable;
                ObjectId rid  = ObjectId.Null;
                // An erased record still answers to Has, so it is treated as missing and reloaded
                // from the file.
                if (dtbl2.Has(blockName) && !dtbl2[blockName].IsErased)
                {
                    insertedblockId = dtbl2[blockName];
                }
                else
                {
                    EDs.Princ("Not Found block ind database: " + blockName + ". Try to find in dwgpath");
                    string tmpName  = dwgpath;

                    // Returning here disposes acTrans without commit, which loses nothing because
                    // nothing has been written yet.
                    if (!File.Exists(tmpName))
                        return rid;
                    Database tmpdb  = new Database(false, true);
                    string tmpfile  = tmpdb.TryReadFile(tmpName);
                    using (Transaction tranbt  = tmpdb.TransactionManager.StartTransaction())
                    {
                        BlockTable bt  = tranbt.GetObject(tmpdb.BlockTableId, OpenMode.ForRead) as BlockTable;
                        ObjectIdCollection objids  = new ObjectIdCollection();
                        if (bt.Has(blockName))
                        {
                            insertedblockId = bt[blockName];
                            objids.Add(insertedblockId);
                            IdMapping iMap  = new IdMapping();
                            // The clone's owner is insertdb's block table, so the definition
                            // becomes an entry there, and the mapped id replaces the tmpdb id
                            // before it is returned.
                            tmpdb.WblockCloneObjects(objids, insertdb.BlockTableId, iMap, DuplicateRecordCloning.Ignore, false);
                            insertedblockId = iMap[insertedblockId].Value;
                            EDs.Princ("Found block ind dwgpath: " + blockName);
                        }
                        tranbt.Commit();
                    }
                    // Input is closed and the side database disposed before the temporary copy
                    // from TryReadFile is deleted.
                    tmpdb.CloseInput(true);
                    tmpdb.Dispose();
                    if (File.Exists(tmpfile))
                        File.Delete(tmpfile);
                }
                acTrans.Commit();
            }
            return insertedblockId;
        }
        /// <summary>
        /// Returns the exploded geometry of blockName placed at p with the given angle and uniform
        /// scale, plus a free-standing attribute reference for each non-constant attribute
        /// definition. None of these objects is in a database. The file path comes from Regs.Get
        /// with kpath and kname, and the prompt is shown when the path is not an existing file, as
        /// in InitialBlock.
        /// </summary>
        public static DBObjectCollection InitialBlockDBS(string blockName, Point3d p, string kpath, string kname, double angle, double scale, Database indb)
        {
            DBObjectCollection acDBObjColl  = new DBObjectCollection();
            Database insertdb  = indb == null ? HostApplicationServices.WorkingDatabase : indb;
            BlockReference br  = null;
            using (Transaction trandw  = insertdb.TransactionManager.StartTransaction())
            {
                BlockTable dtbl2  = insertdb.BlockTableId.GetObject(OpenMode.ForRead) as BlockTable;
                ObjectId insertedblockId  = ObjectId.Null;
                if (dtbl2.Has(blockName) && !dtbl2[blockName].IsErased)
                    insertedblockId = dtbl2[blockName];
                else
                {
                    string filepath  = Regs.Get<string>(kpath, kname, "C:\\");
                    if (!File.Exists(filepath))
                    {
                        PromptStatus ps  = Vars.GetPath(kpath, kname, "", "C:\\", "Drawing (*.dwg)|*.dwg");
                        if (ps != PromptStatus.OK)
                            return acDBObjColl;
                    }
                    filepath = Regs.Get<string>(kpath, kname, "C:\\");
                    if (!File.Exists(filepath))
                        return acDBObjColl;
                    Database tmpdb  = new Database(false, true);
                    string tmpfile  = tmpdb.TryReadFile(filepath);
                    using (Transaction tranbt  = tmpdb.TransactionManager.StartTransaction())
                    {
                        BlockTable dtbl  = tranbt.GetObject(tmpdb.BlockTableId, OpenMode.ForRead) as BlockTable;
                        ObjectIdCollection objIds  = new ObjectIdCollection();
                        if (dtbl.Has(blockName))
                        {
                            insertedblockId = dtbl[blockName];
                            objIds.Add(insertedblockId);
                            br = new BlockReference(p, insertedblockId);
                            br.ScaleFactors = new Scale3d(scale, scale, scale);
                            br.Rotation = angle;
                            // Explode fills the collection with transformed copies of the
                            // definition's entities; the loop below adds attribute references
                            // separately, built with the same transform.
                            br.Explode(acDBObjColl);
                            BlockTableRecord btr  = insertedblockId.GetObject(OpenMode.ForRead) as BlockTableRecord;
                            if (btr != null)
                            {
                                foreach (ObjectId id in btr)
                                {
                                    DBObject ent  = id.GetObject(OpenMode.ForRead);
                                    AttributeDefinition attDef  = ent as AttributeDefinition;

                                    if (attDef != null)
                                    {
                                        if (!attDef.Constant)
                                        {
                                            AttributeReference attRef  = new AttributeReference();
                                            attRef.SetAttributeFromBlock(attDef, br.BlockTransform);
                                            acDBObjColl.Add(attRef);
                                        }
                                    }
                                }
                            }
                        }
                    }
                    tmpdb.CloseInput(true);
                    tmpdb.Dispose();
                    if (File.Exists(tmpfile))
                        File.Delete(tmpfile);
                }
                trandw.Commit();
            }
            return acDBObjColl;
        }
        /// <summary>
        /// Gives the same kind of output for a block already defined in the working database, with
        /// a full Scale3d and the angle used as given. A missing or erased name gives an empty
        /// collection and no file is read.
        /// </summary>
        public static DBObjectCollection InitialBlockDBS(string blockName, Point3d p, double angle, Scale3d scale)
        {
            DBObjectCollection acDBObjColl  = new DBObjectCollection();
            Database insertdb  = HostApplicationServices.WorkingDatabase;
            BlockReference br  = null;
            using (Transaction trandw  = insertdb.TransactionManager.StartTransaction())
            {

                BlockTable dtbl2  = insertdb.BlockTableId.GetObject(OpenMode.ForRead) as BlockTable;
                ObjectId insertedblockId  = ObjectId.Null;
                if (dtbl2.Has(blockName) && !dtbl2[blockName].IsErased)
                {
                    insertedblockId = dtbl2[blockName];
                    br = new BlockReference(p, insertedblockId);
                    br.ScaleFactors = scale;
                    br.Rotation = angle;
                    // Position, scale and rotation are set before Explode and before the
                    // attributes are built, so both use the same BlockTransform.
                    br.Explode(acDBObjColl);
                    BlockTableRecord btr  = insertedblockId.GetObject(OpenMode.ForRead) as BlockTableRecord;
                    if (btr != null)
                    {
                        foreach (ObjectId id in btr)
                        {
                            DBObject ent  = id.GetObject(OpenMode.ForRead);
                            AttributeDefinition attDef  = ent as AttributeDefinition;
                            if (attDef != null)
                            {
                                if (!attDef.Constant)
                                {
                                    AttributeReference attRef  = new AttributeReference();
                                    attRef.SetAttributeFromBlock(attDef, br.BlockTransform);
                                    acDBObjColl.Add(attRef);
                                }
                            }
                        }
                    }
                }
                trandw.Commit();
            }
            return acDBObjColl;
        }
        /// <summary>
        /// Sets the editor's view centred on the X and Y of cen with the given height in drawing
        /// units; the Z value of cen is dropped.
        /// </summary>
        public static void ZoomCenter(Editor ed, Point3d cen, double height)
        {
            ViewTableRecord view  = new ViewTableRecord();
            view.CenterPoint = new Point2d(cen.X, cen.Y);
            view.Height = height;
            ed.SetCurrentView(view);
        }

        /// <summary>
        /// Looks entryname up in the table chosen by tp and returns its id, or ObjectId.Null when
        /// it is absent, with two exceptions. A missing dimension style returns the current one,
        /// and a missing linetype is first loaded from acad.lin. Has matches names regardless of
        /// case.
        /// </summary>
        public static ObjectId Search(this Database db, string entryname, TBType tp)
        {
            ObjectId objid   = ObjectId.Null;
            using (Transaction trans = db.TransactionManager.StartTransaction())
            {
                if (tp == TBType.Block)
                {
                    BlockTable bt = trans.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                    if (bt.Has(entryname))
                        objid = bt[entryname];
                }
                else if (tp == TBType.TextStyle)
                {
                    TextStyleTable bt = trans.GetObject(db.TextStyleTableId, OpenMode.ForRead) as TextStyleTable;
                    if (bt.Has(entryname))
                        objid = bt[entryname];
                }
                else if (tp == TBType.DimStyle)
                {
                    DimStyleTable bt = trans.GetObject(db.DimStyleTableId, OpenMode.ForRead) as DimStyleTable;
                    if (bt.Has(entryname))
                        objid = bt[entryname];
                    else
                        objid = db.Dimstyle;
                }
                else if (tp == TBType.Layer)
                {
                    LayerTable bt = trans.GetObject(db.LayerTableId, OpenMode.ForRead) as LayerTable;
                    if (bt.Has(entryname))
                        objid = bt[entryname];
                }
                else if (tp == TBType.LineType)
                {
                    LinetypeTable bt = trans.GetObject(db.LinetypeTableId, OpenMode.ForRead) as LinetypeTable;
                    if (bt.Has(entryname))
                        objid = bt[entryname];
                    else
                    {
                        try
                        {
                            // LoadLineTypeFile throws when the name is not defined in acad.lin;
                            // the catch then leaves objid as Null.
                            db.LoadLineTypeFile(entryname, "acad.lin");
                            if (bt.Has(entryname))
                            {
                                objid = bt[entryname];
                            }
                        }
                        catch { }
                    }
                }
                trans.Commit();
            }
            return objid;
        }
        /// <summary>
        /// Registers appname in the RegApp table of db or the working database unless it is already
        /// there; extended data under a name needs that registration first. The lock from
        /// Curs.Document is held for the whole transaction.
        /// </summary>
        public static void AddRegApp(string appname, Database db = null)
        {
            using (Curs.Document.LockDocument())
            {
                using (Transaction tran = (db ?? HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction())
                {
                    RegAppTable regApId = (RegAppTable)tran.GetObject((db ?? HostApplicationServices.WorkingDatabase).RegAppTableId, OpenMode.ForRead, false);
                    if (!regApId.Has(appname))
                    {
                        // The table is upgraded to write only when a record is added, so an
                        // existing name leaves the drawing untouched.
                        regApId.UpgradeOpen();
                        RegAppTableRecord regAppTableRecord = new RegAppTableRecord();
                        regAppTableRecord.Name = appname;
                        regApId.Add(regAppTableRecord);
                        tran.AddNewlyCreatedDBObject(regAppTableRecord, true);
                    }
                    tran.Commit();
                }
            }
        }
        
        /// <summary>
        /// Tries to purge BlockName from the active drawing. It returns true when the block was
        /// erased, when it was renamed after the user agreed, or when no such block exists. It
        /// returns false when the block is still in use and no rename took place. eng chooses
        /// English or Vietnamese messages.
        /// </summary>
        public static bool PurgeBlock(string BlockName, bool RenameIfUnSuccess  = false, bool eng  = true)
        {
            bool ret  = false;
            Document acadDoc  = Application.DocumentManager.MdiActiveDocument;
            Database acCurDb  = acadDoc.Database;
            using (Transaction trans  = acCurDb.TransactionManager.StartTransaction())
            {
                BlockTable bt  = trans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite) as BlockTable;
                if (bt.Has(BlockName))
                {
                    ObjectIdCollection ids  = new ObjectIdCollection();
                    ids.Add(bt[BlockName]);
                    // Purge removes every id that is still referenced, so a non-empty collection
                    // afterwards means the block is unused and can be erased.
                    acCurDb.Purge(ids);
                    if (ids.Count > 0)
                    {
                        foreach (ObjectId id in ids)
                        {
                            DBObject ent  = trans.GetObject(id, OpenMode.ForWrite);
                            ent.Erase();
                        }
                        ret = true;
                    }
                    else if (RenameIfUnSuccess)
                    {
                        // The new name appends an underscore and a random file name with its dot
                        // removed, so Door becomes Door_ followed by eleven random letters and
                        // digits.
                        string newname  = BlockName + "_" + Path.GetRandomFileName().Replace(".", "");
                        // Cancel leaves the name unchanged and the method returns false.
                        if (MessageBox.Show(eng ? "Do you want to rename Block \"" + BlockName + "\" to \"" + newname + "\"?" : "Bạn có muốn đổi tên Block \"" + BlockName + "\" thành \"" + newname + "\"?", eng ? "Can not purge that item - Tbls" : "Không thể dọn dẹp được Block - Tbls", MessageBoxButton.OKCancel) == MessageBoxResult.OK)
                        {
                            BlockTableRecord btr  = trans.GetObject(bt[BlockName], OpenMode.ForWrite) as BlockTableRecord;
                            btr.Name = newname;
                            EDs.WriteLine("Block \"" + BlockName + (eng ? "\" was renamed to \"" : "\" đã được đổi thành \"") + newname + "\"");
                            ret = true;
                        }
                    }
                }
                else
                    ret = true;
                trans.Commit();
            }
            return ret;
        }
        /// <summary>
        /// Returns the id of layername in db, creating the layer with the given plot flag, ACI
        /// color and linetype when it is missing; the default color 0 is ByBlock in ACI terms. An
        /// existing layer is returned unchanged, so the other arguments apply only when the layer
        /// is created. An invalid name, or any other exception, returns ObjectId.Null and the
        /// transaction is disposed without commit.
        /// </summary>
        public static ObjectId AddLayer(this Database db, string layername, bool isplottable = true, short colorIndex = 0, string line = "CONTINUOUS", bool cmdecho = false)
        {
            Editor ed  = Application.DocumentManager.MdiActiveDocument.Editor;
            ObjectId rid  = ObjectId.Null;
            using (Transaction acTrans  = db.TransactionManager.StartTransaction())
            {
                LayerTable acLyrTbl  = (LayerTable)acTrans.GetObject(db.LayerTableId, OpenMode.ForRead);
                try
                {
                    // ValidateSymbolName throws for a name with forbidden characters, which sends
                    // control to the catch below.
                    SymbolUtilityServices.ValidateSymbolName(layername, false);
                    if (acLyrTbl.Has(layername))
                    {
                        if (cmdecho)
                            ed.WriteMessage("\nLayer \"{0}\" already exists.", layername);
                        rid = acLyrTbl[layername];
                    }
                    else
                    {
                        LayerTableRecord acLyrTblRec  = new LayerTableRecord();
                        acLyrTblRec.Name = layername;
                        acLyrTblRec.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, colorIndex);
                        acLyrTblRec.IsPlottable = isplottable;
                        // The linetype goes through Search, which may load it from acad.lin; if it
                        // still cannot be found, the new layer keeps its default linetype.
                        ObjectId lt  = Tbls.Search(db, line, TBType.LineType);
                        EDs.Princ("id=" + lt.OldIdPtr);
                        if (lt != ObjectId.Null)
                            acLyrTblRec.LinetypeObjectId = lt;
                        // The table is upgraded to write only now, after the name has been checked
                        // and found missing.
                        acLyrTbl.UpgradeOpen();
                        rid = acLyrTbl.Add(acLyrTblRec);
                        acTrans.AddNewlyCreatedDBObject(acLyrTblRec, true);
                        if (cmdecho)
                            ed.WriteMessage("\nLayer \"{0}\" added.", layername);
                    }
                }
                catch
                {
                    if (cmdecho)
                        ed.WriteMessage("\nInvalid layer name.");
                    return ObjectId.Null;
                }
                acTrans.Commit();
            }
            return rid;
        }
        /// <summary>
        /// Adds or finds the layer in the working database.
        /// </summary>
        public static ObjectId AddLayer(string layername, bool isplottable = true, short colorIndex = 0, string line = "CONTINUOUS", bool cmdecho = false)
        {
            Database db  = HostApplicationServices.WorkingDatabase;
            return AddLayer(db, layername, isplottable, colorIndex, line, cmdecho);
        }
        /// <summary>
        /// These three read the current layer, text style and dimension style straight from the
        /// working database's header values, without a transaction.
        /// </summary>
        public static ObjectId CurrentLayerId()
        {
            Database db  = HostApplicationServices.WorkingDatabase;
            return db.Clayer;
        }
        public static ObjectId CurrentTextStyleId()
        {
            Database db  = HostApplicationServices.WorkingDatabase;
            return db.Textstyle;
        }
        public static ObjectId CurrentDimStyleId()
        {
            Database db  = HostApplicationServices.WorkingDatabase;
            return db.Dimstyle;
        }
        /// <summary>
        /// Returns the id of textstylename in the active document, creating it with font as its
        /// font file when it is missing; an existing style keeps its own font. An invalid name
        /// returns ObjectId.Null.
        /// </summary>
        public static ObjectId AddTextStyle(string textstylename, string font = "Arial.ttf", bool cmdecho = false)
        {
            Document adoc  = Application.DocumentManager.MdiActiveDocument;
            Database acCurDb  = adoc.Database;
            Editor ed  = adoc.Editor;
            Transaction acTrans  = acCurDb.TransactionManager.StartTransaction();
            using (acTrans)
            {
                TextStyleTable acLyrTbl  = (TextStyleTable)acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead);
                try
                {
                    SymbolUtilityServices.ValidateSymbolName(textstylename, false);
                    if (acLyrTbl.Has(textstylename))
                    {
                        if (cmdecho)
                            ed.WriteMessage("\nTextsyle \"{0}\" already exists.", textstylename);
                        // Returning from inside the using block disposes acTrans without commit,
                        // which is harmless because nothing has been written.
                        return acLyrTbl[textstylename];
                    }
                }
                catch
                {
                    if (cmdecho)
                        ed.WriteMessage("\nInvalid layer name.");
                    return ObjectId.Null;
                }
                TextStyleTableRecord acLyrTblRec  = new TextStyleTableRecord();
                acLyrTblRec.Name = textstylename;
                // FileName is set to font as given; nothing here checks that such a font file
                // exists.
                acLyrTblRec.FileName = font;
                acLyrTbl.UpgradeOpen();
                ObjectId lytId  = acLyrTbl.Add(acLyrTblRec);
                acTrans.AddNewlyCreatedDBObject(acLyrTblRec, true);
                if (cmdecho)
                    ed.WriteMessage("\nTextsyle \"{0}\" added.", textstylename);
                acTrans.Commit();
                return lytId;
            }
        }
        /// <summary>
        /// Chooses which table Search looks in; each of the five values has its own branch there.
        /// </summary>
        public enum TBType
        {
            Block,
            TextStyle,
            DimStyle,
            Layer,
            LineType
        }

    }
}
