/*
 * Extension helpers for an AutoCAD database and document collection: they fetch the model space
 * id, list layout names in tab order, and get a drawing from an already open document or by
 * loading it. Both open helpers first scan the open documents for an exact Name match. They report
 * through wasOpened whether the result came from that scan, so a caller can tell an open document
 * from a newly loaded database.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;
using System.Linq;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace lorlaVik
{
    public static class DatabaseExtentstions
    {
        public static ObjectId ModelSpaceId(this Database Db)
        {
            return SymbolUtilityServices.GetBlockModelSpaceId(Db);
        }

        /// <summary>
        /// Layout names go into a dictionary keyed by name and are then ordered by TabOrder, so
        /// Layout1 at tab 1 and Model at tab 0 come back as Model, Layout1.
        /// </summary>
        public static List<string> GetLayoutName(this Database db)
        {
            Dictionary<string, int> layout = new Dictionary<string, int>();
            using (Transaction Tx = db.TransactionManager.StartTransaction())
            {
                DBDictionary d = Tx.GetObject(db.LayoutDictionaryId, OpenMode.ForRead, false) as DBDictionary;
                foreach (DBDictionaryEntry entry in d)
                {
                    ObjectId id = entry.Value;
                    Layout lay = Tx.GetObject(id, OpenMode.ForRead) as Layout;
                    layout.Add(lay.LayoutName, lay.TabOrder);
                }
                Tx.Commit();
            }

            var sortedLayout = from entry in layout orderby entry.Value ascending select entry;
            List<string> finlist = sortedLayout.Select(x => x.Key).ToList();
            return finlist;
        }

        public static Database OpenDwgFile(this Autodesk.AutoCAD.ApplicationServices.DocumentCollection dc, string filename, out bool wasOpened)
        {
            Database db;
            // Names are compared with exact, case-sensitive string equality, so a path differing
            // only in letter case or separators counts as not open.
            foreach (Document doc in Application.DocumentManager)
            {
                if (doc.Name == filename)
                {
                    wasOpened = true;
                    return doc.Database;
                }
            }
            // This is only reached when no open document matched. The database is built without
            // default objects and without a document, then filled from the file on disk.
            db = new Database(false, true);
            db.ReadDwgFile(filename, FileOpenMode.OpenForReadAndAllShare, true, null);
            wasOpened = false;
            return db;
        }

        public static Document OpenFile(this Autodesk.AutoCAD.ApplicationServices.DocumentCollection dc, string filename, out bool wasOpened)
        {
            foreach (Document doc in Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager)
            {
                if (doc.Name == filename)
                {
                    wasOpened = true;
                    return doc;
                }
            }
            wasOpened = false;
            // When no open document's Name equals filename, the file is opened as a new document
            // by the document manager and wasOpened is false.
            return Application.DocumentManager.Open(filename, false);
            
        }
    }
}
