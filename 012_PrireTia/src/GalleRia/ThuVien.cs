/*
 * Static helpers that act on the drawing that is active in AutoCAD. They turn selected lines and
 * polylines into multilines whose style is named after a width, and store wall data on an entity
 * in an Xrecord kept under the key "WallInf" in its extension dictionary. Other helpers import a
 * block definition from another drawing file, read an Excel sheet into a DataTable, drop
 * near-duplicate points and set dynamic block properties. AddMline calls Createmlinestyle first,
 * then builds one Mline for each selected entity, then calls SetXrecord for each new Mline.
 * Methods that write lock the document themselves, except SetXrecord and DrawMline's callers'
 * entities. SetXrecord and GetXrecord only open their own transaction.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.GraphicsInterface;
using System.Data;
using System.Linq;
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.GraphicsSystem;
using System.Windows.Controls;
using Autodesk.AutoCAD.Windows;
using ACW_App = Autodesk.AutoCAD.Windows.Window;
using System.IO;
using ExcelDataReader;
using PaletteSet = Autodesk.AutoCAD.Windows.PaletteSet;
using Autodesk.AutoCAD.Internal;

namespace GalleRia
{
    public static class ThuVien
    {
        /// <summary>
        /// Returns the ID of the multiline style named ml_name, creating it if it is missing. A new
        /// style gets two white elements at offsets +w1 and -w1 in the current linetype, so its
        /// total width is 2*w1. If a style with that name already exists, it is returned unchanged,
        /// whatever w1 is.
        /// </summary>
        public static ObjectId Createmlinestyle(string ml_name, double w1)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            Database db = doc.Database;
            ObjectId mlst = ObjectId.Null;
            // Locking the document lets this run from modeless UI such as a palette as well as
            // from a command.
            using (doc.LockDocument())
            {
                using (Autodesk.AutoCAD.DatabaseServices.Transaction Tr = db.TransactionManager.StartTransaction())
                {
                    DBDictionary mlDict = (DBDictionary)Tr.GetObject(db.MLStyleDictionaryId, OpenMode.ForRead);
                    if (mlDict.Contains(ml_name))
                    {
                        mlst = (ObjectId)mlDict[ml_name];
                    }
                    else
                    {
                        // The dictionary was opened for read to allow the lookup, so it must be
                        // upgraded to write before the new style can be added.
                        mlDict.UpgradeOpen();
                        Autodesk.AutoCAD.DatabaseServices.MlineStyle mlStyle = new Autodesk.AutoCAD.DatabaseServices.MlineStyle();
                        // The style is registered in the dictionary and in the transaction before
                        // its properties are set. That gives it a valid ObjectId, which is read
                        // back at the end of this branch.
                        mlDict.SetAt(ml_name, mlStyle);
                        Tr.AddNewlyCreatedDBObject(mlStyle, true);
                        mlStyle.EndAngle = 1.570795; mlStyle.StartAngle = 1.570795; mlStyle.Name = ml_name;
                        mlStyle.StartSquareCap = true; mlStyle.EndSquareCap = true;
                        Color cl = Color.FromRgb(255, 255, 255);
                        MlineStyleElement elm = new MlineStyleElement(w1, cl, db.Celtype);
                        mlStyle.Elements.Add(elm, true);
                        // The mirrored element at -w1 puts the two lines symmetrically about the
                        // multiline's axis.
                        elm = new MlineStyleElement(-w1, cl, db.Celtype);
                        mlStyle.Elements.Add(elm, false);
                        mlst = mlStyle.ObjectId;
                    }
                    Tr.Commit();
                }
            }
            return mlst;

        }
        /// <summary>
        /// Writes the four wall values onto an existing entity in the same layout AddMline uses:
        /// family, level, height and width under group codes 1 to 4. Any earlier "WallInf" data on
        /// the entity is overwritten.
        /// </summary>
        public static void CapNhat_OBJ(ObjectId id, string family, string level, double height, double width)
        {
            ResultBuffer rb = new ResultBuffer(
                new TypedValue(1, family),
                new TypedValue(2, level),
                new TypedValue(3, height),
                new TypedValue(4, width));
            SetXrecord(id, "WallInf", rb);

        }
        /// <summary>
        /// Asks the user to select objects, then draws one multiline over each selected Line or
        /// Polyline in model space. Each new multiline is tagged with the wall data. The source
        /// entity is kept and recoloured to index 251.
        /// </summary>
        public static void AddMline(string family, string level, double height, double width)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            // The wildcard on entity type lets the selection include every type whose name ends in
            // LINE. The loop below then keeps only exact Line objects and Polylines and skips the
            // rest.
            var acTypValAr = new TypedValue[1] { new TypedValue(0, "*LINE") };
            var acSelFtr = new SelectionFilter(acTypValAr);
            var consOps = new PromptSelectionOptions();
            consOps.MessageForAdding = "\nChọn đường line hoặc polyline: ";
            PromptSelectionResult prSelRes = ed.GetSelection(consOps, acSelFtr);
            if (prSelRes.Status != PromptStatus.OK)
                return;
            // The style name carries the full width while the element offset is half of it. For
            // example, width 200 gives style "W200" with elements at +100 and -100, so the
            // multiline is 200 wide.
            ObjectId mlineStyle = Createmlinestyle("W" + width.ToString(), width / 2);
            using (doc.LockDocument())
                using (Autodesk.AutoCAD.DatabaseServices.Transaction Tr = db.TransactionManager.StartTransaction())
                {
                    foreach (ObjectId x in prSelRes.Value.GetObjectIds())
                    {
                        // Opened for write because the source entity's colour is changed once its
                        // geometry has been copied.
                        DBObject ent = Tr.GetObject(x, OpenMode.ForWrite);
                        Autodesk.AutoCAD.DatabaseServices.Mline ml = new Autodesk.AutoCAD.DatabaseServices.Mline();
                        // An exact type match is used, so classes derived from Line fall through
                        // to the Polyline branch and are skipped there.
                        if (ent.GetType().Equals(typeof(Autodesk.AutoCAD.DatabaseServices.Line)))
                        {
                            Autodesk.AutoCAD.DatabaseServices.Line line = ent as Autodesk.AutoCAD.DatabaseServices.Line;
                            Point3d start = line.StartPoint;//<Point before>
                            Point3d end = line.EndPoint;//<Point after>

                            ml.Style = mlineStyle;//ID che độ                        
                            ml.Normal = Vector3d.ZAxis;//Normal
                            ml.Justification = MlineJustification.Zero;//Zero Justification
                            ml.AppendSegment(start);
                            ml.AppendSegment(end);
                            ((Autodesk.AutoCAD.DatabaseServices.Entity)line).ColorIndex = 251;
                        }
                        else
                        {
                            Autodesk.AutoCAD.DatabaseServices.Polyline pl = ent as Autodesk.AutoCAD.DatabaseServices.Polyline;
                            // Objects that passed the wildcard filter but are not Polylines are
                            // skipped here. Their unused Mline is disposed, because it was never
                            // added to the database.
                            if (pl == null)
                            {
                                ml.Dispose();
                                continue;
                            }
                            int nVertices = pl.NumberOfVertices;
                            Point3dCollection lstall = new Point3dCollection();
                            for (int i = 0; i < nVertices; i++)
                            {
                                var pt = pl.GetPoint3dAt(i);
                                lstall.Add(pt);
                            }
                            // For a closed polyline the first vertex is appended again, so the
                            // multiline also covers the closing segment. For example, a closed
                            // rectangle with four vertices gives five points and four segments.
                            if (pl.Closed.Equals(true))
                            {
                                lstall.Add(pl.GetPoint3dAt(0));
                            }
                            ml.Style = mlineStyle;//ID che độ                        
                            ml.Normal = Vector3d.ZAxis;//Normal
                            ml.Justification = MlineJustification.Zero;//Zero Justification
                            foreach (Point3d x1 in lstall)
                            {
                                ml.AppendSegment(x1);
                            }
                            ((Autodesk.AutoCAD.DatabaseServices.Entity)pl).ColorIndex = 251;

                        }
                        ObjectId btrId = SymbolUtilityServices.GetBlockModelSpaceId(db);
                        BlockTableRecord btr = Tr.GetObject(btrId, OpenMode.ForWrite) as BlockTableRecord;

                        // The Mline must be appended to model space and registered with the
                        // transaction before its Id is valid. SetXrecord below depends on that Id.
                        btr.AppendEntity(ml);
                        Tr.AddNewlyCreatedDBObject(ml, true);
                        ResultBuffer rb = new ResultBuffer(
                            new TypedValue(1, family),
                            new TypedValue(2, level),
                            new TypedValue(3, height),
                            new TypedValue(4, width));
                        // SetXrecord starts its own transaction while Tr is still open, so its
                        // changes become part of Tr. They are kept only when Tr commits.
                        SetXrecord(ml.Id, "WallInf", rb);
                    }
                    Tr.Commit();
                }
        }
        /// <summary>
        /// Builds a multiline over the vertices of ent, which must be a Polyline, and adds it to
        /// model space. No wall data is attached. The source entity is not changed.
        /// </summary>
        public static Autodesk.AutoCAD.DatabaseServices.Mline DrawMline(Autodesk.AutoCAD.ApplicationServices.Document doc, Entity ent, ObjectId mlineStyle)
        {
            Database db = doc.Database;
            Editor ed = doc.Editor;
            
            var mlv= new Autodesk.AutoCAD.DatabaseServices.Mline();
            using (doc.LockDocument()) // Start a transaction
                using (Autodesk.AutoCAD.DatabaseServices.Transaction Tr = db.TransactionManager.StartTransaction())
                {

                    Autodesk.AutoCAD.DatabaseServices.Polyline pl = ent as Autodesk.AutoCAD.DatabaseServices.Polyline;
                    int nVertices = pl.NumberOfVertices;
                    Point3dCollection lstall = new Point3dCollection();
                    for (int i = 0; i < nVertices; i++)
                    {
                        var pt = pl.GetPoint3dAt(i);
                        lstall.Add(pt);
                    }
                    // As in AddMline, a closed polyline repeats its first vertex so that the
                    // closing segment is drawn.
                    if (pl.Closed.Equals(true))
                    {
                        lstall.Add(pl.GetPoint3dAt(0));
                    }
                    mlv.Style = mlineStyle;//ID che độ                        
                    mlv.Normal = Vector3d.ZAxis;//Normal
                    mlv.Justification = MlineJustification.Zero;//Zero Justification
                    foreach (Point3d x in lstall)
                    {
                        mlv.AppendSegment(x);
                    }
                     ObjectId btrId = SymbolUtilityServices.GetBlockModelSpaceId(db);
                     BlockTableRecord btr = Tr.GetObject(btrId, OpenMode.ForWrite) as BlockTableRecord;

                     btr.AppendEntity(mlv);
                     Tr.AddNewlyCreatedDBObject(mlv, true);
                    Tr.Commit();
                }
            return mlv;
        }
        /// <summary>
        /// Adds a multiline through lst_pt in list order with the given style. No closing point is
        /// added, so a closed shape needs its first point repeated at the end of the list.
        /// </summary>
        public static Autodesk.AutoCAD.DatabaseServices.Mline DrawMlineList(Autodesk.AutoCAD.ApplicationServices.Document doc, List<Point3d> lst_pt, ObjectId mlineStyle)
        {
            Database db = doc.Database;
            Editor ed = doc.Editor;


            var mlv = new Autodesk.AutoCAD.DatabaseServices.Mline();
            using (doc.LockDocument()) // Start a transaction
                using (Autodesk.AutoCAD.DatabaseServices.Transaction Tr = db.TransactionManager.StartTransaction())
                {

                    mlv.Style = mlineStyle;//ID che độ                        
                    mlv.Normal = Vector3d.ZAxis;//Normal
                    mlv.Justification = MlineJustification.Zero;//Zero Justification
                    foreach (Point3d x in lst_pt)
                    {
                        mlv.AppendSegment(x);
                    }
                    ObjectId btrId = SymbolUtilityServices.GetBlockModelSpaceId(db);
                    BlockTableRecord btr = Tr.GetObject(btrId, OpenMode.ForWrite) as BlockTableRecord;

                    btr.AppendEntity(mlv);
                    Tr.AddNewlyCreatedDBObject(mlv, true);
                    Tr.Commit();
                }
            return mlv;
        }
        /// <summary>
        /// Stores resbuf under key in the extension dictionary of the entity id, either replacing
        /// the data of an existing Xrecord or creating a new one. If id is not an Entity, nothing
        /// is written but the transaction still commits.
        /// </summary>
        public static void SetXrecord(ObjectId id, string key, ResultBuffer resbuf)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = db.TransactionManager.StartTransaction())
            {
                Autodesk.AutoCAD.DatabaseServices.Entity ent = tr.GetObject(id, OpenMode.ForRead) as Autodesk.AutoCAD.DatabaseServices.Entity;//Tra ve xem day co phai doi tuong khong
                if (ent is Autodesk.AutoCAD.DatabaseServices.Entity)
                {

                    // The update path needs both an existing extension dictionary and an Xrecord
                    // under key. If either lookup throws, the catch builds the dictionary and
                    // record instead.
                    try
                    {
                        DBDictionary extdict = (DBDictionary)tr.GetObject(ent.ExtensionDictionary, OpenMode.ForRead);
                        Autodesk.AutoCAD.DatabaseServices.Xrecord xrec = (Xrecord)tr.GetObject(extdict.GetAt(key), OpenMode.ForWrite);
                        xrec.Data = resbuf;
                    }
                    catch
                    {
                        // The entity was opened for read, and creating an extension dictionary
                        // requires write access.
                        ent.UpgradeOpen();
                        ent.CreateExtensionDictionary();

                        DBDictionary extdict = (DBDictionary)tr.GetObject(ent.ExtensionDictionary, OpenMode.ForWrite);

                        Autodesk.AutoCAD.DatabaseServices.Xrecord xrec = new Autodesk.AutoCAD.DatabaseServices.Xrecord();

                        xrec.Data = resbuf;
                        extdict.SetAt(key, xrec);
                        tr.AddNewlyCreatedDBObject(xrec, true);
                    }

                }
                tr.Commit();
            }
        }
        /// <summary>
        /// Reads back the data stored by SetXrecord. It returns null if id is not an Entity, or if
        /// the entity has no extension dictionary or no Xrecord under key, because any failed
        /// lookup lands in the catch.
        /// </summary>
        public static ResultBuffer GetXrecord(ObjectId id, string key)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            ResultBuffer rb = new ResultBuffer();
            using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = db.TransactionManager.StartTransaction())
            {
                Autodesk.AutoCAD.DatabaseServices.Xrecord xrec = new Autodesk.AutoCAD.DatabaseServices.Xrecord();
                // The false argument makes GetObject refuse erased objects, so an erased entity is
                // handled through the catch or the null path.
                Autodesk.AutoCAD.DatabaseServices.Entity ent = tr.GetObject(id, OpenMode.ForRead, false) as Autodesk.AutoCAD.DatabaseServices.Entity;//Tra ve xem day co phai doi tuong khong
                if (ent != null)
                {

                    try
                    {

                        DBDictionary extdict = (DBDictionary)tr.GetObject(ent.ExtensionDictionary, OpenMode.ForRead, false);
                        xrec = (Xrecord)tr.GetObject(extdict.GetAt(key), OpenMode.ForRead, false);

                        return xrec.Data;
                    }
                    catch
                    {
                        return null;
                    }

                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Copies the definition of block blkname from the drawing file filedwg into the current
        /// drawing's block table. Only the definition is imported; no block reference is placed.
        /// Nothing happens if the file has no such block.
        /// </summary>
        public static void InsertBlock(String filedwg, String blkname)
        {
            Autodesk.AutoCAD.ApplicationServices.Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            using (doc.LockDocument())
            {
                // Get objectId of block name
                using (Autodesk.AutoCAD.DatabaseServices.Database source = new Autodesk.AutoCAD.DatabaseServices.Database(false, true))
                {
                    // The side database is built without a default drawing and without a document,
                    // so ReadDwgFile can load the file into it. FileShare.ReadWrite lets the file
                    // be read while another process has it open.
                    source.ReadDwgFile(filedwg, FileShare.ReadWrite, true, "");

                    ObjectIdCollection sourceIds = new ObjectIdCollection();
                    using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = source.TransactionManager.StartTransaction())
                    {

                        BlockTable bt = (BlockTable)tr.GetObject(source.BlockTableId, OpenMode.ForRead, false);
                        if (bt.Has(blkname))
                        {
                            sourceIds.Add(bt[blkname]);
                        }
                        tr.Commit();
                    }
                    // Copy block from source dwg to current
                    if (sourceIds.Count != 0)
                    {
                        Autodesk.AutoCAD.DatabaseServices.Database destDb = doc.Database;
                        IdMapping mapping = new IdMapping();
                        // DuplicateRecordCloning.Ignore keeps any block of the same name that
                        // already exists in the current drawing, rather than redefining it.
                        destDb.WblockCloneObjects(sourceIds,
                                                    destDb.BlockTableId,
                                                    mapping,
                                                    DuplicateRecordCloning.Ignore,
                                                    false);
                    }
                }
            }
        }
        /// <summary>
        /// Loads the whole workbook with ExcelDataReader and returns the sheet named sheet_name.
        /// The first row supplies the column names. DataSet.Tables returns null for a sheet name
        /// that is not present.
        /// </summary>
        public static System.Data.DataTable ReadExcel_API(string filename, string sheet_name)
        {
            // Mở file Excel
            using (var stream = System.IO.File.Open(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read))
            {
                var reader = ExcelReaderFactory.CreateReader(stream);
                var conf = new ExcelDataSetConfiguration()
                {
                    ConfigureDataTable = _ => new ExcelDataTableConfiguration()
                    {
                        UseHeaderRow = true
                    }
                };
                // AsDataSet reads every sheet into memory. The returned DataTable therefore stays
                // usable after the file stream is closed.
                DataSet dirtyData = reader.AsDataSet(conf);

                // Lấy bảng tính theo tên
                return dirtyData.Tables[sheet_name];

            }
        }
        /// <summary>
        /// Returns a new collection that keeps, out of each group of points matching within
        /// tolerance on every axis, only the first point seen. For example, with tolerance 0.001,
        /// (0,0,0) followed by (0.0005,0,0) keeps only (0,0,0).
        /// </summary>
        public static Point3dCollection RemoveDuplicatePoints(Point3dCollection points, double tolerance = 0.001)
        {
            // Khai báo HashSet để lưu trữ các Point3d duy nhất
            HashSet<Point3d> uniquePoints = new HashSet<Point3d>(new Point3dComparer(tolerance));

            // Duyệt qua từng điểm trong Point3dCollection
            foreach (Point3d point in points)
            {
                // Thêm điểm vào HashSet (nếu chưa tồn tại)
                uniquePoints.Add(point);
            }

            // Tạo một Point3dCollection mới từ HashSet
            Point3dCollection uniquePointCollection = new Point3dCollection();
            foreach (Point3d uniquePoint in uniquePoints)
            {
                uniquePointCollection.Add(uniquePoint);
            }

            return uniquePointCollection;
        }

        // EqualityComparer tùy chỉnh để so sánh Point3d với sai số
        public class Point3dComparer : IEqualityComparer<Point3d>
        {
            /// <summary>
            /// The largest difference allowed on each of X, Y and Z for two points to count as
            /// equal.
            /// </summary>
            private double tolerance;

            public Point3dComparer(double tolerance)
            {
                this.tolerance = tolerance;
            }

            // So sánh hai Point3d có tương đương trong sai số cho trước hay không
            public bool Equals(Point3d p1, Point3d p2)
            {
                return Math.Abs(p1.X - p2.X) <= tolerance &&
                       Math.Abs(p1.Y - p2.Y) <= tolerance &&
                       Math.Abs(p1.Z - p2.Z) <= tolerance;
            }

            // Tính toán hashcode cho Point3d
            public int GetHashCode(Point3d pt)
            {
                // Every point gets the same hash code, so the HashSet decides membership through
                // Equals alone, comparing the new point against the points already stored.
                return 0;
            }
        }
        /// <summary>
        /// Sets the first dynamic property of block whose name matches propName exactly, including
        /// case. A block that is not dynamic is left as it is.
        /// </summary>
        public static void SetDynamicPropertyValue(BlockReference block, string propName, object value)
        {
            if (block.IsDynamicBlock)  // check if it's really a dynamic block
            {
                // Get the dynamic block's property collection
                DynamicBlockReferencePropertyCollection pc = block.DynamicBlockReferencePropertyCollection;
                foreach (DynamicBlockReferenceProperty prop in pc)
                {
                    if (prop.PropertyName.Equals(propName))
                    {
                        // Check to see if the value is read only
                        try
                        {
                            // Assigning can throw, for example for a read-only property or a value
                            // that is out of range. The message is then printed to the command
                            // line instead of propagating.
                            prop.Value = value;
                        }
                        catch (System.Exception e)
                        {
                            Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
                            ed.WriteMessage("\n" + e.Message);
                        }
                        // Stops after the first property with a matching name, whether or not the
                        // assignment succeeded.
                        break;
                    }
                }
            }
        }

    }

}
