/*
 * Extension helpers for AutoCAD block references. They measure a reference's geometry, read and
 * write its attribute values, copy named block definitions into another drawing file, flip text
 * and references whose rotation falls in a set band, and resolve the definition name behind a
 * dynamic block. The bursting helpers replace a reference with plain entities. The lowest-level
 * Burst builds the loose objects in memory, and the overloads taking a transaction and container
 * pass them to ToDatabase and erase the original reference. Most helpers open and commit their own
 * transaction; the overloads that take a Transaction run inside the caller's instead.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.IO;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public static class BlockReferenceExtensions
    {
        /// <summary>
        /// Explodes the reference without adding anything to the database and merges the bounds of
        /// every part that reports bounds, skipping MText. The first part seeds the extents and
        /// later parts widen them. If no part qualifies, the default Extents3d is returned as it
        /// is.
        /// </summary>
        public static Extents3d RealBounds(this BlockReference br)
        {
            Extents3d result = new Extents3d();
            bool found = false;
            foreach (Entity ent in br.Explode((x) => x.Bounds.HasValue && x.GetType() != typeof(MText)))
            {
                if (found) result.AddExtents(ent.Bounds.Value);
                else result = ent.Bounds.Value;
                found = true;
            }
            return result;
        }
        /// <summary>
        /// Gets the real dimensions 'exclude' the specified types.
        /// </summary>
        /// <param name="br">This</param>
        /// <param name="tps">The types to exclude</param>
        /// <returns>Extents3d</returns>
        public static Extents3d RealBounds(this BlockReference br, params Type[] tps)
        {
            Extents3d result = new Extents3d();
            bool found = false;
            // Same merge as the parameterless overload, but the caller chooses the excluded types.
            // The check compares exact runtime types, so a subclass of an excluded type is still
            // measured.
            foreach (Entity ent in br.Explode((x) => x.Bounds.HasValue && !tps.Contains(x.GetType())))
            {
                if (found) result.AddExtents(ent.Bounds.Value);
                else result = ent.Bounds.Value;
                found = true;
            }
            return result;
        }
        
        // Attributes
        public static Dictionary<string, string> GetAttributes(this BlockReference br)
        {
            // Keys are compared ignoring case, so tags that differ only in case share one entry.
            // When tags repeat, the first attribute in collection order keeps its value and later
            // ones are dropped.
            Dictionary<string, string> atrs
                = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            // Runs in its own transaction on the reference's database, so the reference must be
            // database-resident for the attribute ids to resolve.
            using (Transaction tr = br.Database.TransactionManager.StartTransaction())
            {
                foreach (ObjectId attId in br.AttributeCollection)
                {
                    AttributeReference atr = tr.GetObject(attId, OpenMode.ForRead) as AttributeReference;
                    if (!atrs.ContainsKey(atr.Tag))
                        atrs.Add(atr.Tag, atr.TextString);
                }
                tr.Commit();
            }
            return atrs;
        }
        /// <summary>
        /// Gets all attributes with a Transaction object.
        /// </summary>
        /// <param name="br">This</param>
        /// <returns>Dictionary<string, string></returns>
        public static Dictionary<string, string> GetAttributes(this BlockReference br, Transaction tr)
        {
            Dictionary<string, string> atrs
                = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            // Reads through the caller's transaction, so the returned strings stay valid only
            // while the caller decides; duplicate handling matches the other overload.
            foreach (ObjectId attId in br.AttributeCollection)
            {
                AttributeReference atr = tr.GetObject(attId, OpenMode.ForRead) as AttributeReference;
                if (!atrs.ContainsKey(atr.Tag))
                    atrs.Add(atr.Tag, atr.TextString);
            }
            return atrs;
        }
        /// <summary>
        /// Set possible attributes
        /// </summary>
        /// <param name="blids">blocks</param>
        /// <param name="str">Value</param>
        /// <param name="posibble">Posibble Tags</param>
        public static void SetPosibleAttribute(this ObjectIdCollection blids, string str, params string[] posibble)
        {
            // The active document is locked because attributes are opened for write from outside a
            // command context. The transaction is started on the working database, which is
            // expected to be that document's database.
            Autodesk.AutoCAD.ApplicationServices.Document doc = Application.DocumentManager.MdiActiveDocument;
            using (doc.LockDocument())
            {
                using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    foreach (ObjectId blid in blids)
                    {
                        // Opening with the erased flag set lets erased ids through as well. Ids
                        // that are not block references are skipped.
                        BlockReference br = tr.GetObject(blid, OpenMode.ForWrite, false, true) as BlockReference;
                        if (br == null)
                            continue;
                        foreach (ObjectId attid in br.AttributeCollection)
                        {
                            AttributeReference att = tr.GetObject(attid, OpenMode.ForWrite, false, true) as AttributeReference;
                            // Tags are matched by upper-casing both sides, so 'Name' in posibble
                            // matches tag 'NAME'. Every matching attribute on every block gets the
                            // same string.
                            string TAG = att.Tag.ToUpper();
                            if (posibble.Any(x => x.ToUpper() == TAG))
                                att.TextString = str;
                        }
                    }
                    tr.Commit();
                }
            }
        }
        /// <summary>
        /// Clone the blocks from current database to an existing dwg file.
        /// </summary>
        /// <param name="targetDWGPath">Target Drawing path to copy</param>
        /// <param name="blks">The blocks to clone</param>
        public static void CloneBlock(string targetDWGPath,params string[] blks)
        {
            // Definitions come from the working database, and only names that exist and are not
            // erased are collected.
            var db = HostApplicationServices.WorkingDatabase;
            // Create a variable to store the list of block identifiers
            ObjectIdCollection blockIds = new ObjectIdCollection();
            ObjectIdCollection LayerIds = new ObjectIdCollection();
            List<string> blHs = new List<string>();
            using (Transaction tr =
              db.TransactionManager.StartTransaction())
            {
                
                BlockTable bt =
                  tr.GetObject(db.BlockTableId,
                    OpenMode.ForRead) as BlockTable;
                foreach (string blk in blks)
                if (bt.Has(blk) && !bt[blk].IsErased)
                {
                    blHs.Add(blk);
                    blockIds.Add(bt[blk]);
                    // Append the ID of the object to our collection
                    BlockTableRecord bl= (tr.GetObject(bt[blk],OpenMode.ForRead) as BlockTableRecord);
                    // Layer ids of every entity in each collected definition are gathered while
                    // the definition is open.
                    foreach(ObjectId id in bl)
                    {
                        var obj = tr.GetObject(id,OpenMode.ForRead);
                        if(obj is Entity ent)
                            LayerIds.Add(ent.LayerId);
                    }
                }
                
                tr.Commit();
            }
            // Cloning runs only if at least one definition was found, the target file exists and
            // IsFileLocked reports it free. If any of these fails, the message box below is shown,
            // including when no requested block name matched.
            if (blockIds.Count > 0&&System.IO.File.Exists(targetDWGPath) && !targetDWGPath.IsFileLocked())
            {
                // The target drawing is read into a side database that is not opened in the
                // editor; FileShare.ReadWrite allows reading while others have the file open.
                using (Database destDb =
                    new Database(true, true))
                {
                    destDb.ReadDwgFile(targetDWGPath,
                      System.IO.FileShare.ReadWrite,
                      true, "");

                    using (Transaction tr =
                      db.TransactionManager.StartTransaction())
                    {
                        // Create our IdMapping variable to store the results of clone operation
                        IdMapping iMap = new IdMapping();
                        // Clone the objects to the target database
                        db.WblockCloneObjects(
                          blockIds,//Entities
                          destDb.BlockTableId,// Target CONTAINER
                          iMap, //Map of cloned objects to their source variants
                          DuplicateRecordCloning.Replace,
                          false );
                        tr.Commit();
                    }
                    // Saves over the same path in the current DWG format. CloseInput then releases
                    // the file read by ReadDwgFile.
                    destDb.SaveAs(targetDWGPath, DwgVersion.Current);
                    destDb.CloseInput(true);
                    ("Block(s):" + string.Join(", ",blks) + "\nwas saved:\n" + targetDWGPath).WriteLine();
                }
            }
            else
                System.Windows.MessageBox.Show("File is currently using:\n" + targetDWGPath);
        }

        /// <summary>
        /// Burst a BlockReference.
        /// </summary>
        /// <param name="id">The Block Reference ObjectId</param>
        /// <returns>DBObjectCollection with exploded and burst entities</returns>
        public static DBObjectCollection Burst(this ObjectId id)
        {
            // Returns an empty collection when the id is not a block reference. The burst objects
            // are in-memory only and are not added to any database here.
            DBObjectCollection result = new DBObjectCollection();
            Database db = id.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockReference br = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                if (br != null)
                {
                    result = br.Burst();
                }
                tr.Commit();
            }
            return result;
        }

        /// <summary>
        /// Burts the objectIds with blockreference.
        /// </summary>
        /// <param name="ids">The object ids.</param>
        /// <returns></returns>
        public static ObjectIdCollection Burst(this ObjectIdCollection ids)
        {
            ObjectIdCollection ids2 = new ObjectIdCollection();
            Database db = HostApplicationServices.WorkingDatabase;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                // Burst entities go to the current space (model or the active layout), opened for
                // write once and shared by every reference in the loop.
                var target = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                foreach (ObjectId id in ids)
                {
                    BlockReference br = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                    if (br == null)
                        continue;
                    // Each reference is burst and erased inside this one transaction, so if the
                    // transaction is not committed the erasures are not kept.
                    ObjectIdCollection idb = br.Burst(tr, target);
                    if (idb.Count > 0)
                        ids2.Add(idb);
                }
                tr.Commit();
            }
            return ids2;
        }
        /// <summary>
        /// Burst a BlockReference.
        /// </summary>
        /// <param name="br">The Blockreference</param>
        /// <param name="tr">Transaction</param>
        /// <param name="btr">New container for burst entities</param>
        /// <returns>ObjectIdCollection with exploded and burst entities</returns>
        public static ObjectIdCollection Burst(this BlockReference br, Transaction tr, BlockTableRecord btr)
        {
            ObjectIdCollection ent_ids = new ObjectIdCollection();
            if (br == null) return ent_ids;
            DBObjectCollection dbs = br.Burst();
            ent_ids=dbs.ToDatabase(tr, btr);
            // The reference may have been opened for read, and erasing needs write access, hence
            // UpgradeOpen before Erase.
            br.UpgradeOpen();
            br.Erase();
            return ent_ids;
        }
        public static DBObjectCollection BurstDBS(this BlockReference br, Transaction tr, BlockTableRecord btr)
        {
            // Same as the overload above, but the in-memory objects are returned instead of the
            // ids produced by ToDatabase.
            if (br == null) return new();
            DBObjectCollection dbs = br.Burst();
            ObjectIdCollection ent_ids = dbs.ToDatabase(tr, btr);
            
            br.UpgradeOpen();
            br.Erase();
            
            return dbs;
        }
        /// <summary>
        /// Burst a BlockReference.
        /// </summary>
        /// <param name="br">The Blockreference</param>
        /// <returns>DBObjectCollection with exploded and burst entities</returns>
        public static DBObjectCollection Burst(this BlockReference br)
        {
            DBObjectCollection result = new DBObjectCollection();
            if (br == null) return result;
            DBObjectCollection dbsr = new DBObjectCollection();
            // The transaction is on the working database and is used to read the block definition
            // and attribute ids, so the reference should belong to that database.
            Database db = HostApplicationServices.WorkingDatabase;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                Matrix3d mat = br.BlockTransform;
                // Records whether the reference was moved to block space; this decides below which
                // objects get the stored matrix applied.
                bool invetred = false;
                try
                {
                    // The reference is moved back to the identity transform so the exploded parts
                    // and copied attribute texts are built in block space; the stored matrix is
                    // reapplied to both afterwards. If the inverse fails, the parts stay where the
                    // explode put them and only the constant attribute texts are placed by the matrix.
                    br.TransformBy(br.BlockTransform.Inverse());
                    invetred = true;
                }
                catch { }
                var bt = tr.GetObject(br.BlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
                //Burst AttributeDefinitions
                foreach (var id in bt)
                {
                    // The object class is tested by name before opening, so other entities in the
                    // definition are never opened here.
                    if (id.ObjectClass.Name == "AcDbAttributeDefinition")
                    {
                        var ad = tr.GetObject(id, OpenMode.ForRead) as AttributeDefinition;
                        // Only constant, visible definitions become text: constant attributes have
                        // no AttributeReference on the insert, so without this step their text
                        // would be lost when the definition is exploded.
                        if (ad.Constant && !ad.Invisible)
                        {
                            DBText txt = new();
                            ad.CopyPropertiesTo(txt);
                            txt.TextString = ad.TextString;
                            if (!invetred)
                                txt.TransformBy(mat);
                            dbsr.Add(txt);
                        }
                    }
                }

                //Burst AttributeReferences
                foreach (object id in br.AttributeCollection)
                {
                    AttributeReference ar = null!;
                    ObjectId _id_ = default;
                    if (id is ObjectId)
                    {
                        _id_ = (ObjectId)id;
                        ar = tr.GetObject(_id_, OpenMode.ForRead) as AttributeReference;
                    }
                    else if (id is AttributeReference)
                        ar = id as AttributeReference;
                    // Visible attribute references become DBText with the same properties and
                    // string. They are not transformed here, so they receive the matrix only
                    // through the final TransformBy when the inverse succeeded.
                    if (ar != null && !ar.Invisible)
                    {
                        DBText txt = new DBText();
                        ar.CopyPropertiesTo(txt);
                        txt.TextString = ar.TextString;
                        dbsr.Add(txt);
                    }
                }
                // Explode output keeps all visible entities except AttributeDefinitions, which are
                // already covered by the loop above.
                foreach (var obj in br.Explode())
                {
                    if (!(obj is AttributeDefinition) && obj is Entity ent && ent.Visible)
                        dbsr.Add(obj);
                }
                if (invetred)
                {
                    // Puts the parts and texts back at the reference's insertion pose and also
                    // restores the reference itself to its original transform.
                    dbsr.TransformBy(mat);
                    br.TransformBy(mat);
                }
                tr.Commit();
            }
            return dbsr;
        }
        /// <summary>
        /// Set attributes in blockReference and return the real value (when empty string and set)
        /// </summary>
        /// <param name="br">This Blockreference</param>
        /// <param name="TAG">The Attribute TAG</param>
        /// <param name="def">Default attribute value when String.Empty</param>
        /// <returns>The real inserted value</returns>
        public static string SetAttribute(this BlockReference br, string TAG, string def)
        {
            // The result comes from Blocks.Attribute; the assignment from def is replaced
            // immediately by that call's return value.
            string val = def;
            val = Blocks.Attribute(br, TAG, def);
            return val;
        }

        /// <summary>
        /// Rotations strictly between the two bounds are turned by half a turn. For example, 3.0
        /// lies inside the band and becomes 3.0 + PI, about 6.14, while 1.0 is left unchanged.
        /// Returns whether the flip happened, judged on the original angle.
        /// </summary>
        public static bool ToNorth(this DBText atr)
        {
            double a = atr.Rotation;
            if (a > 1.5739379194484864 && a < 4.715530573038279)
                atr.Rotation += Math.PI;

            return a > 1.5739379194484864 && a < 4.715530573038279;
        }
        public static bool ToNorth(this AttributeReference atr)
        {
            // Same band and half-turn as the DBText overload, applied to an attribute reference.
            double a = atr.Rotation;
            if (a > 1.5739379194484864 && a < 4.715530573038279)
                atr.Rotation += Math.PI;

            return a > 1.5739379194484864 && a < 4.715530573038279;
        }
        public static bool ToNorth(this BlockReference br)
        {
            // Uses the same band, but this overload subtracts PI: 3.0 becomes about -0.14 rather
            // than 6.14.
            double a = br.Rotation;
            if (a > 1.5739379194484864 && a < 4.715530573038279)
                br.Rotation -= Math.PI;

            return a > 1.5739379194484864 && a < 4.715530573038279;
        }
        /// <summary>
        /// Matches the text overloads by adding PI; the string parameter is not read and only
        /// selects this overload.
        /// </summary>
        public static bool ToNorth(this BlockReference br, string BlockProperties)
        {
            double a = br.Rotation;
            if (a > 1.5739379194484864 && a < 4.715530573038279)
                br.Rotation += Math.PI;

            return a > 1.5739379194484864 && a < 4.715530573038279;
        }
        public static string REALNAME(this BlockReference br)
        {
            // Upper-cased form of RealName, so it returns an empty string for a null reference.
            return br.RealName().ToUpper();
        }
        public static string RealName(this BlockReference br)
        {
            string result = "";
            if (br != null)
            {
                // A dynamic block reference can point at an anonymous block table record, so the
                // name is read from DynamicBlockTableRecord to get the definition the user
                // inserted.
                if (br.IsDynamicBlock)
                {
                    // A reference with no database falls back to the working database for the
                    // transaction.
                    using (Transaction tr = (br.Database ?? HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction())
                    {
                        BlockTableRecord btr = tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
                        result = btr.Name;
                        tr.Commit();
                    }
                }
                else
                    result = br.Name;
            }
            return result;
        }
        public static string RealName(this ObjectId id)
        {
            string result = "";
            // Returns an empty string for a null id or for an id that is not a block reference.
            if (id != ObjectId.Null)
            {
                using (Transaction tr = id.Database.TransactionManager.StartTransaction())
                {
                    BlockReference br = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                    if (br != null)
                        result = br.RealName();
                    tr.Commit();
                }
            }
            return result;
        }
    }
}
