/*
 * Read-only queries over open documents and drawing databases. They list open document names,
 * gather every object id reachable by handle, and list names from the block, layer, text style and
 * dimension style tables. Each name query opens its own transaction on the document's database and
 * reads records for read only. All name queries apply the same optional case-insensitive substring
 * filter, where an empty filter keeps every name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace lorlaVik
{
    public static class DocumentExtensions
    {
        public static List<string> GetOpenedFiles(this DocumentCollection dc)
        {
            List<string> openFiles = new List<string>();

            // Names are gathered in the collection's enumeration order.
            foreach (Document doc in dc)
                openFiles.Add(doc.Name);

            return openFiles;
        }
       
        public static ObjectIdCollection GetAllObjects(this Database db)
        {
            ObjectIdCollection objIds = new ObjectIdCollection();
            long i = 0;
            ObjectId ok;
            // Handseed is the next handle the database will assign, so every assigned handle lies
            // below it. Each value from 0 upward is tried, and only handles that resolve to an id
            // are kept. The cost is one probe per handle ever issued.
            while (i < db.Handseed.Value)
            {
                if (db.TryGetObjectId(new Handle(i), out ok))
                    objIds.Add(ok);
                i++;
            }
            return objIds;
        }
        
        public static List<string> GetBlockNames(this Document doc, string filter = "")
        {

            List<string> names = new List<string>();
            Database db = doc.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                foreach (ObjectId id in bt)
                {
                    var br = tr.GetObject(id, OpenMode.ForRead) as BlockTableRecord;
                    if (br == null) continue;
                    // Layout records (model and paper space) and anonymous blocks are left out.
                    // The filter compares upper-cased text, so "door" matches "DOOR_01".
                    if (!br.IsLayout && !br.IsAnonymous && (filter != "" ? br.Name.ToUpper().Contains(filter.ToUpper()) : true))
                        names.Add(br.Name);
                }
                // Records are only read, so committing just ends the transaction.
                tr.Commit();
            }
            return names;
        }
        public static List<string> GetLayerNames(this Document doc, string filter = "")
        {

            List<string> names = new List<string>();
            Database db = doc.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                LayerTable bt = tr.GetObject(db.LayerTableId, OpenMode.ForRead) as LayerTable;
                foreach (ObjectId id in bt)
                {
                    var br = tr.GetObject(id, OpenMode.ForRead) as LayerTableRecord;
                    if (br == null) continue;
                    // Unlike block names, no kind of record is excluded here.
                    if (filter == "" || br.Name.ToUpper().Contains(filter.ToUpper()))
                        names.Add(br.Name);
                }
                tr.Commit();
            }
            return names;
        }
        public static List<string> GetTextStyleNames(this Document doc, string filter = "")
        {

            List<string> names = new List<string>();
            Database db = doc.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                TextStyleTable bt = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead) as TextStyleTable;
                foreach (ObjectId id in bt)
                {
                    var br = tr.GetObject(id, OpenMode.ForRead) as TextStyleTableRecord;
                    if (br == null) continue;
                    if (filter == "" || br.Name.ToUpper().Contains(filter.ToUpper()))
                        names.Add(br.Name);
                }
                tr.Commit();
            }
            return names;
        }
        public static List<string> GetDimStyleNames(this Document doc, string filter = "")
        {

            List<string> names = new List<string>();
            Database db = doc.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                DimStyleTable bt = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead) as DimStyleTable;
                foreach (ObjectId id in bt)
                {
                    var br = tr.GetObject(id, OpenMode.ForRead) as DimStyleTableRecord;
                    if (br == null) continue;
                    if (filter == "" || br.Name.ToUpper().Contains(filter.ToUpper()))
                        names.Add(br.Name);
                }
                tr.Commit();
            }
            return names;
        }
    }
}
