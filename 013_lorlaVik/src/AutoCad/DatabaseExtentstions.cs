namespace lorlaVik.AutoCad
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Controls;
    using System.Windows.Forms;
    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.AutoCAD.ApplicationServices.Core;
    using Autodesk.AutoCAD.Colors;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.EditorInput;
    using Autodesk.AutoCAD.Geometry;
    using Autodesk.AutoCAD.GraphicsInterface;
    using Autodesk.AutoCAD.PlottingServices;
    using Autodesk.AutoCAD.Runtime;
    using Autodesk.AutoCAD.Windows;

    /// <summary>
    /// A extension class to manage functions related to database objects.
    /// </summary>
    public static class DatabaseExtentstions
    {
        /// <summary>
        /// Clones the specified collection into the specified destination database.
        /// </summary>
        /// <param name="cids">The collection to be cloned.</param>
        /// <param name="source">The source database containing the collection to be cloned.</param>
        /// <param name="db">The destination database where the collection will be copied to.
        /// If you want to clone the collection to the same database containing the collection,
        /// simply pass in the same database object as the source param.</param>
        /// <param name="m3ds">Optional array of Matrix3d transformations to apply to the cloned objects.</param>
        /// <returns>An ObjectIdCollection containing the cloned object ids.</returns>
        public static ObjectIdCollection Clone(this ObjectIdCollection cids,
                                               Database source,
                                               Database db,
                                               params Matrix3d[] m3ds
                                              )
        {
            // Only ids whose clone resolves to an Entity are collected here, so the result can
            // hold fewer ids than the input.
            ObjectIdCollection ids = new ObjectIdCollection();
            // Reference equality decides the path: the same database uses DeepCloneObjects,
            // anything else uses WblockCloneObjects.
            bool sameDatabase = db == source;
            IdMapping map = new IdMapping();
            // Clones are owned by the destination's current space, whichever of model or paper
            // space is active there.
            ObjectId currentId = db.CurrentSpaceId;
            using (Transaction trans = db.TransactionManager.StartTransaction())
            {
                // Cross-database cloning uses Ignore, so symbol table records (layers, styles,
                // blocks) that already exist in the destination keep their destination
                // definitions.
                if (sameDatabase) db.DeepCloneObjects(cids, currentId, map, false);
                else source.WblockCloneObjects(cids, currentId, map, DuplicateRecordCloning.Ignore, false);
                foreach (ObjectId cid in cids)
                {
                    // Skips source ids that the cloner did not map, instead of letting the map
                    // indexer fail on them.
                    if (!map.Contains(cid)) continue;
                    // The final argument opens the clone even when it sits on a locked layer, so
                    // the transforms below can still be applied.
                    Entity ent = trans.GetObject(map[cid].Value, OpenMode.ForWrite, false, true) as Entity;

                    if (ent != null)
                    {
                        // Every matrix in m3ds goes to each cloned entity, so an empty array
                        // leaves the clones where the source objects were.
                        ent.Transforms(m3ds);
                        ids.Add(map[cid].Value);
                    }
                }

                // Without the commit the clones stay in the destination but the transforms are
                // rolled back.
                trans.Commit();
            }
            return ids;
        }
        /// <summary>
        /// starts a new transaction using the provided database.
        /// </summary>
        /// <param name="db">The database in which the transaction is started.</param>
        /// <returns>The new Transaction object representing the started transaction.</returns>

        public static Transaction Start(this Database db) => db.TransactionManager.StartTransaction();
        /// <summary>
        /// retrieves the ObjectId of the ModelSpace block.
        /// </summary>
        /// <param name="Db">The Database in which to retrieve the ObjectId from.</param>
        /// <returns>The ObjectId of the ModelSpace block.</returns>

        public static ObjectId ModelSpaceId(this Database Db)
        {
            return SymbolUtilityServices.GetBlockModelSpaceId(Db);
        }
        /// <summary>
        /// Retrieves the names of all layouts in the database.
        /// </summary>
        /// <param name="db">The database to retrieve the layout names from.</param>
        /// <returns>A list of layout names in the database.</returns>

        public static List<string> GetLayoutName(this Database db)
        {
            // Keyed by layout name; a repeated name would throw in Add.
            Dictionary<string, int> dic = new Dictionary<string, int>();
            using (Transaction transaction = db.TransactionManager.StartTransaction())
            {
                DBDictionary dBDictionary = (DBDictionary)transaction.GetObject(db.LayoutDictionaryId, OpenMode.ForRead);
                foreach (DBDictionaryEntry dBDictionaryEntry in dBDictionary)
                {
                    ObjectId value = dBDictionaryEntry.Value;
                    Layout layout = (Layout)transaction.GetObject(value, OpenMode.ForRead);
                    // TabOrder is kept so the names can be sorted the way the tabs appear, with
                    // Model at 0 first.
                    dic.Add(layout.LayoutName, layout.TabOrder);
                }
                transaction.Commit();
            }
            // Sorts ascending by tab order, not by name or by dictionary order.
            var sortedDict = from pair in dic orderby pair.Value select pair;
            return sortedDict.Select(x => x.Key).ToList();
        }
        /// <summary>
        /// Open your dwg file.
        /// If the file has already been opened, 
        /// it will not be opened again.
        /// </summary>
        /// <param name="dc">Document Collection of AutoCAD</param>
        /// <param name="filename">Dwg file name</param>
        /// <param name="wasOpened">Already opened in AutoCAD</param>
        /// <returns>Database</returns>
        public static Database OpenDwgFile(this DocumentCollection dc, string filename,out bool wasOpened)
        {
            foreach (Autodesk.AutoCAD.ApplicationServices.Document doc in Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager)
            {
                // Matches only when Name is exactly equal to filename, so a different case or path
                // form leaves the loop and reads the file again.
                if (doc.Name == filename)
                {
                    wasOpened = true;
                    return doc.Database;
                }
            }
            // Side-database reading: with no document created, the caller must dispose the
            // returned Database when wasOpened is false.
            Database db = new Database(false, true);
            // The share mode lets other processes keep the file open while it is read; true
            // permits opening through conversion.
            db.ReadDwgFile(filename, FileOpenMode.OpenForReadAndAllShare, true, null);
            wasOpened = false;
            return db;
        }
        /// <summary>
        /// Open your dwg file.
        /// If the file has already been opened, 
        /// it will not be opened again.
        /// </summary>
        /// <param name="dc">Document Collection of AutoCAD</param>
        /// <param name="filename">Dwg file name</param>
        /// <param name="wasOpened">Already opened in AutoCAD</param>
        /// <returns>Document</returns>
        public static Autodesk.AutoCAD.ApplicationServices.Document OpenFile(this DocumentCollection dc, string filename, out bool wasOpened)
        {
            foreach (Autodesk.AutoCAD.ApplicationServices.Document doc in Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager)
            {
                if (doc.Name == filename)
                {
                    wasOpened = true;
                    return doc;
                }
            }
            wasOpened = false;
            // The false argument opens the drawing for writing, not read-only.
            return Autodesk.AutoCAD.ApplicationServices.DocumentCollectionExtension.Open(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager, filename, false);
        }
    }
}
