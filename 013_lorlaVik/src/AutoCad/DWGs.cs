using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows.Data;

namespace lorlaVik.AutoCad
{
    using System.Windows.Forms;

    /// <summary>
    /// providing static methods
    /// </summary>
    public class DWGs
    {
        /// <summary>
        /// retrieves a list of the names of all files currently open in the document manager
        /// </summary>
        /// <returns>Return a list of file names currently open</returns>
        public static List<string> GetOpenFiles()
        {
            List<string> list = new List<string>();
            foreach (Document doc in Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager)
                list.Add(doc.Name);
            return list;
        }
        /// <summary>
        /// Opens a My assigned DWG file.
        /// If the indicated DWG file is the currently active file, nothing is done.
        /// If the DWG file is already open,
        /// the currently active document becomes the indicated DWG.
        /// Otherwise, a new document is created and opened with Indicated DWG.
        /// </summary>
        /// <param name="DWG">File path to open</param>
        /// <returns>Document</returns>
        public static Document Open(string DWG, bool silent = true)
        {
            DocumentCollection docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
            HostApplicationServices app = HostApplicationServices.Current;
            foreach (Document doc in docs)
            {
                try
                {
                    // The document name is resolved through FindFile, so DWG must match the
                    // resolved full path exactly.
                    if (DWG == app.FindFile(doc.Name, doc.Database, FindFileHint.Default))
                    {
                        EDs.WriteLine("The file was opened\n   " + DWG, "Open DWG file");
                        // An already-active document is not switched; a message box shows only
                        // when silent is false.
                        if (docs.MdiActiveDocument == doc)
                        {
                            if (!silent)
                                MessageBox.Show("The file was opened\n   " + DWG, "Open DWG file");
                        }
                        else
                        {
                            docs.MdiActiveDocument = doc;
                        }
                        return doc;
                    }
                }
                catch (System.Exception ex)
                {
                    EDs.Princ("DWGs.Open: " + ex.Message + "\t" + DWG);
                }
            }
            try
            {
                // The false argument opens the file for writing. If opening fails, null is
                // returned after logging.
                Document doc = docs.Open(DWG, false);
                docs.MdiActiveDocument = doc;
                return doc;
            }
            catch (System.Exception ex)
            {
                EDs.Princ("Error while set MdiActiveDocument: " + ex.Message);
            }
            return null;
        }
        /// <summary>
        /// Extracts thumbnail images of each block in the drawing from the blockrecords stored in the blocktable.
        /// and saves them as bitmap images.
        /// </summary>
        /// <param name="keypath">The key path for the collection of regions.</param>
        /// <param name="kname">Field Name Containing File Path</param>
        /// <param name="bmpPath">The file path of the bitmap image to be cleated.</param>
        /// <param name="filter">Name filter used when extracting icons</param>
        /// <returns>A List of file paths for the saved thumbnail files.</returns>
        public static List<string> CrateThumbnail(string keypath, string kname, string defaultpath, string bmpPath, string filter = "")
        {
            List<string> res = new List<string>();
            // The source drawing path is read from the registry value, falling back to
            // defaultpath.
            var FileIn = Regs.Get<string>(keypath, kname, defaultpath);

            // A missing source file returns an empty list without creating a database.
            if (!System.IO.File.Exists(FileIn)) return res;

            Database db = new Database(false, true);
            // TryReadFile returns a path that is deleted after the database is disposed.
            var filepath = db.TryReadFile(FileIn);

            using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
                ObjectIdCollection ids = new ObjectIdCollection();
                // list the block definitions
                foreach (ObjectId id in bt)
                {
                    BlockTableRecord btr
                    = (BlockTableRecord)tr.GetObject(id, OpenMode.ForRead);
                    // check every non-anonymous, non-layout block in the drawing
                    if (!btr.IsLayout && !btr.IsAnonymous && (filter != "" ? btr.Name.ToUpper().Contains(filter.ToUpper()) : true))
                    {
                        var refpath = Tbls.ExtractBlockThumbnail(btr.Name, bmpPath, tr, bt);
                        // Only thumbnails that were actually written to disk are reported.
                        if (System.IO.File.Exists(refpath)) res.Add(refpath);
                    }
                }
                tr.Commit();
            }
            // The database is disposed before the file is deleted, so the file is no longer held
            // open.
            db.Dispose();
            if (System.IO.File.Exists(filepath)) System.IO.File.Delete(filepath);
            return res;
        }
        /// <summary>
        /// Extracts thumbnail images of each block in the drawing from the blockrecords stored in the blocktable.
        /// and saves them as bitmap images.
        /// </summary>
        /// <param name="blocknames">The block names for the collection of blocks to be extracted.</param>
        /// <param name="filepath">The file path of the dwg file containing the drawing.</param>
        /// <param name="bmpPath">The file path of the bitmap image to be cleated.</param>
        /// <returns>A List of file paths for the saved thumbnail files.</returns>
        public static List<string> CrateThumbnail(List<string> blocknames, string filepath, string bmpPath)
        {
            List<string> res = new List<string>();
            // The blocks are read from the active working database, not from the file given by
            // filepath.
            Database db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase;
            using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
                ObjectIdCollection ids = new ObjectIdCollection();
                // list the block definitions
                foreach (ObjectId id in bt)
                {
                    BlockTableRecord btr
                    = (BlockTableRecord)tr.GetObject(id, OpenMode.ForRead);
                    // check every non-anonymous, non-layout block in the drawing
                    if (!btr.IsLayout && !btr.IsAnonymous && blocknames.Contains(btr.Name))
                    {
                        var refpath = Tbls.ExtractBlockThumbnail(btr.Name, bmpPath, tr, bt);
                        if (System.IO.File.Exists(refpath)) res.Add(refpath);
                    }
                }
                tr.Commit();
            }
            return res;
        }
        /// <summary>
        /// Extracts thumbnail images of each block in the drawing from the blockrecords stored in the blocktable.
        /// and saves them as bitmap images.
        /// </summary>
        /// <param name="blocknames">The block names for the collection of blocks to be extracted.</param>
        /// <param name="filepath">The file path of the dwg file containing the drawing.</param>
        /// <param name="bmpPath">The file path of the bitmap image to be cleated.</param>
        /// <returns>A List of file paths for the saved thumbnail files.</returns>
        public static List<string> CratePreview(List<string> blocknames, string filepath, string bmpPath)
        {
            List<string> res = new List<string>();
            Database db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase;
            using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
                ObjectIdCollection ids = new ObjectIdCollection();
                // list the block definitions
                foreach (ObjectId id in bt)
                {
                    BlockTableRecord btr
                    = (BlockTableRecord)tr.GetObject(id, OpenMode.ForRead);
                    // check every non-anonymous, non-layout block in the drawing
                    if (!btr.IsLayout && !btr.IsAnonymous && blocknames.Contains(btr.Name))
                    {
                        // Same as CrateThumbnail(List<string>, ...) but saves preview icons from
                        // the working database.
                        var refpath = Tbls.ExtractPreviewIcon(btr.Name, bmpPath, tr, bt);
                        if (System.IO.File.Exists(refpath)) res.Add(refpath);
                    }
                }
                tr.Commit();
            }
            return res;
        }
    }
}
