/*
 * AutoCAD commands for a wall and block tool. BKT opens the palette set and hooks the active
 * document's pickfirst selection. pl2ml and Ts3 turn lines or polylines into multilines. Ts1, ts2
 * and the selection handler write and read a "WallInf" xrecord through ThuVien. ts4, EditBlockAtt
 * and IB insert, edit and import blocks. The static palette field is the shared state: Ts3 reads
 * wall settings from it and the selection handler writes xrecord values back into it, so BKT must
 * run first in a session.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using System.Windows.Controls;
using System.Windows.Media;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Text;
using System.Windows;
using Autodesk.AutoCAD.Windows;
using System.Data.SqlClient;
using lorlaVik;
using System;
using Autodesk.AutoCAD.EditorInput;
using System.Windows.Interop;
using Autodesk.AutoCAD.Geometry;
using System.Windows.Media.Media3D;
using System.Windows.Media.Animation;
using System.Resources;
using Color = System.Windows.Media.Color;
using Rectangle = System.Windows.Shapes.Rectangle;
using FontFamily = System.Windows.Media.FontFamily;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
namespace GalleRia
{
    public class MyCommands
    {
        /// <summary>
        /// Created by BKT on first use and reused after that; it stays null until then, which Ts3
        /// checks before reading wall settings.
        /// </summary>
        static CustomPaletteSet palette;
        //Thử nghiệm draw wall
        [CommandMethod("BKT")]
        public void ShowPaletteSetWpf()
        {
            // Only one palette set is ever built, so running BKT again just shows it and re-hooks
            // the selection event.
            if (palette == null)
                palette = new CustomPaletteSet();
            palette.Visible = true;
            Event();
        }

        [CommandMethod("pl2ml")]
        public static void AddMline()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;


            // The wildcard on the entity type name matches any type ending in LINE, not only lines
            // and lightweight polylines; types other than Line and Polyline are dropped further
            // down.
            TypedValue[] typlist = new TypedValue[] { new TypedValue((int)DxfCode.Start, "*LINE") };
            PromptSelectionOptions opts = new PromptSelectionOptions();
            opts.MessageForAdding = "\nChọn đường polyline: ";
            PromptSelectionResult res = ed.GetSelection(opts, new SelectionFilter(typlist));
            if (res.Status != PromptStatus.OK) return;

            #region So sánh vẽ

            // The style name carries the full width and the second argument is half of it, as in
            // Ts3, where a width of 200 gives "W200" and 100.
            ObjectId mlineStyleId = ThuVien.Createmlinestyle("W200", 100);



            using (Transaction trans = db.TransactionManager.StartTransaction())
            {
                // Every selected entity is opened for write because its colour is changed after
                // its multiline is built.
                foreach (ObjectId item in res.Value.GetObjectIds())
                {
                    DBObject obj = trans.GetObject(item, OpenMode.ForWrite);

                    Mline mline = new Mline();

                    // An exact type match, so only plain Line objects take this branch; everything
                    // else is tried as a Polyline.
                    if (obj.GetType().Equals(typeof(Line)))
                    {
                        Line line = obj as Line;
                        Point3d startP = line.StartPoint;
                        Point3d endP = line.EndPoint;

                        mline.Style = mlineStyleId;
                        mline.Normal = Vector3d.ZAxis;

                        mline.Justification = MlineJustification.Zero;


                        mline.AppendSegment(startP);
                        mline.AppendSegment(endP);

                        // The source line is kept in the drawing and only recoloured, unlike Ts3,
                        // which erases its source polyline.
                        line.ColorIndex = 251;
                    }

                    else
                    {
                        Polyline polyline = obj as Polyline;
                        // The unused Mline was never added to the database, so it is disposed here
                        // before skipping a selected object that is not a Polyline.
                        if (polyline == null) { mline.Dispose(); continue; }


                        int count = polyline.NumberOfVertices;

                        // Only vertex positions are copied, so bulge arcs and the polyline's
                        // Closed flag do not carry over to the multiline.
                        Point3dCollection pts = new Point3dCollection();
                        for (int i = 0; i < count; i++)
                        {
                            Point3d point = polyline.GetPoint3dAt(i);
                            pts.Add(point);

                        }

                        mline.Style = mlineStyleId;
                        mline.Normal = Vector3d.ZAxis;

                        mline.Justification = MlineJustification.Zero;

                        foreach (Point3d point in pts)
                        {
                            mline.AppendSegment(point);
                        }

                        polyline.ColorIndex = 251;
                    }

                    ObjectId blockTableId = SymbolUtilityServices.GetBlockModelSpaceId(db);
                    BlockTableRecord modelSpace = trans.GetObject(blockTableId, OpenMode.ForWrite) as BlockTableRecord;
                    // The new multiline becomes part of the drawing only after it is appended to
                    // model space and registered with the transaction.
                    modelSpace.AppendEntity(mline);
                    trans.AddNewlyCreatedDBObject(mline, true);
                }
                // A single commit at the end adds every multiline and recolours every source
                // together; if it is never reached, none of those changes is kept.
                trans.Commit();

            }

            #endregion

        }

        //Gán giá trị xrecord cho đối tượng
        [CommandMethod("Ts1")]
        public void Test1()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;


            PromptEntityOptions peo = new PromptEntityOptions("\nSelect an entity: ");
            peo.AllowNone = false; PromptEntityResult res = ed.GetEntity(peo);
            if (res.Status == PromptStatus.OK)
            {
                ObjectId id = res.ObjectId;
                // Sample data in three types, text, a 16-bit integer and a real, which ts2 later
                // prints back in the same order.
                ResultBuffer rb = new ResultBuffer(
                                  new TypedValue((int)DxfCode.Text, "blah"),
                                  new TypedValue((int)DxfCode.Int16, 256),
                                  new TypedValue((int)DxfCode.Real, 25.4)

                                  );
                ThuVien.SetXrecord(id, "WallInf", rb);
            }
        }
        //Test Ve tuong
        [CommandMethod("Ts3")]
        public void Test3()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            // Ts3 reads width, height and family name from the palette's wall panel, so it cannot
            // run before BKT has created it.
            if (palette == null) { ed.WriteMessage("\nRun BKT first."); return; }
            // The jig lets the user draw a polyline, and its vertices become the wall's path;
            // nothing is drawn if the jig returns null.
            Entity ent = BulgePolyJig.RunBulgePolyJig();
            List<Point3d> lstPoint = new List<Point3d>();
            if (ent != null)
            {
                using (Transaction trans = db.TransactionManager.StartTransaction())
                {
                    DBObject obj = trans.GetObject(ent.Id, OpenMode.ForWrite);
                    Polyline polyline = obj as Polyline;

                    int count = polyline.NumberOfVertices;

                    for (int i = 0; i < count; i++)
                    {
                        Point3d point = polyline.GetPoint3dAt(i);
                        lstPoint.Add(point);

                    }
                    string familyname = palette.bktool.Familyname;
                    string level = palette.bktool.Level;
                    string h = palette.bktool.txt_h.Text;
                    // Example: a width text of "200" gives a style named "W200" with 100 as the
                    // second argument.
                    double w = lorlaVik.Maths.ToDouble(palette.bktool.txt_w.Text, 0);
                    var mlineStyleId = ThuVien.Createmlinestyle("W" + w.ToString(), w / 2);
                    // The xrecord is attached to the object DrawMlineList returns, not to the
                    // polyline from the jig.
                    var modelSpace = ThuVien.DrawMlineList(doc, lstPoint, mlineStyleId);
                    // Four strings under DXF codes 1 to 4: family name, level, height and width;
                    // ts2 and the selection handler read them back by position.
                    ResultBuffer rb = new ResultBuffer(
                                  new TypedValue((int)DxfCode.Text, familyname),
                                  new TypedValue(2, level),
                                  new TypedValue(3, h),
                                  new TypedValue(4, w.ToString())

                                  );
                    ThuVien.SetXrecord(modelSpace.Id, "WallInf", rb);
                    // The jig polyline is erased once the multiline replaces it, in the same
                    // transaction that the next line commits.
                    obj.Erase();
                    trans.Commit();
                }



            }
        }

        //Lấy giá trị xrecord cho đối tượng
        [CommandMethod("ts2")]
        public void Test2()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;


            PromptEntityOptions peo = new PromptEntityOptions("\nSelect an entity: ");
            peo.AllowNone = false; PromptEntityResult res = ed.GetEntity(peo);
            if (res.Status == PromptStatus.OK)
            {
                ObjectId id = res.ObjectId;
                // Null means the entity has no "WallInf" xrecord.
                ResultBuffer rb = ThuVien.GetXrecord(id, "WallInf");
                if (rb == null) { ed.WriteMessage("\nNone xrecord"); }
                else
                {
                    var data = rb.AsArray();
                    // Prints the stored values in the order they were written.
                    ed.WriteMessage("{0}", string.Join(" ", data.Select(v => v.Value)));
                }

            }
        }



        //Thử nghiệm chèn block
        [CommandMethod("ts4")]
        
        public void Insertblock()
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            Database db = HostApplicationServices.WorkingDatabase;
            PromptResult result = ed.GetString("\nBlock name:");
            if (result.Status == PromptStatus.OK)
            {
                BlockTable acBlkTbl;
                using (Transaction acTrans = db.TransactionManager.StartTransaction())
                {
                    acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                    BlockTableRecord acBlkTblRec;
                    // Returning inside the using block disposes the uncommitted transaction, so
                    // nothing changes when the name is not in the block table.
                    if (!acBlkTbl.Has(result.StringResult)) { ed.WriteMessage("\nBlock not found."); return; }
                    acBlkTblRec = acTrans.GetObject(acBlkTbl[result.StringResult], OpenMode.ForRead) as BlockTableRecord;

                    if (acBlkTblRec != null)
                    {
                        // The reference starts at the origin and stays outside the database while
                        // the jig moves and rotates it.
                        BlockReference acBlkRef = new BlockReference(new Point3d(0, 0, 0), acBlkTblRec.ObjectId);

                        // The reference is added to model space only when the jig reports success.
                        if (BlockMovingRotating.Jig(acBlkRef))
                        {


                            BlockTableRecord acBlkTblRecSpace = (BlockTableRecord)acTrans.GetObject(acBlkTbl[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                            acBlkTblRecSpace.AppendEntity(acBlkRef);
                            acTrans.AddNewlyCreatedDBObject(acBlkRef, true);
                            acTrans.Commit();
                        }
                        else
                        {
                            // Aborting discards the transaction, and the reference is never added
                            // to the drawing.
                            acTrans.Abort();
                        }


                    }
                }
            }
        }

        [CommandMethod("EditBlockAtt")]
        public void EditBlockAtt()
        {
            Database acCurDb = HostApplicationServices.WorkingDatabase;
            Editor acDocEd = Application.DocumentManager.MdiActiveDocument.Editor;

            PromptResult pr = acDocEd.GetString(Environment.NewLine + "Enter block name: ");
            if (pr.Status != PromptStatus.OK) return;
            string blckName = pr.StringResult;

            pr = acDocEd.GetString(Environment.NewLine + "Enter attribute name: ");
            if (pr.Status != PromptStatus.OK) return;
            string attrNam = pr.StringResult;

            // Spaces are allowed only for the value, so a block or attribute name ends at the
            // first space, while the value can hold several words.
            PromptStringOptions pso = new PromptStringOptions(Environment.NewLine + "Enter new attribute value: ") { AllowSpaces = true };
            pr = acDocEd.GetString(pso);
            if (pr.Status != PromptStatus.OK) return;
            string attrVal = pr.StringResult;

            using (Transaction acTrans = acCurDb.TransactionManager.StartTransaction())
            {
                BlockTable acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead) as BlockTable;
                if (acBlkTbl == null) return;
                // Only references placed directly in model space are searched, not those in paper
                // space layouts or nested in other blocks.
                BlockTableRecord acBlkTblRec = acTrans.GetObject(acBlkTbl[BlockTableRecord.ModelSpace], OpenMode.ForRead) as BlockTableRecord;
                if (acBlkTblRec == null) return;
                // Loop through the entities in model space
                foreach (ObjectId acObjId in acBlkTblRec)
                {
                    // Look for only block references in model space
                    BlockReference acBlkRef = acTrans.GetObject(acObjId, OpenMode.ForRead) as BlockReference;
                    if (acBlkRef == null) continue;

                    // Check the block name
                    if (!acBlkRef.Name.Equals(blckName, StringComparison.CurrentCultureIgnoreCase)) continue;
                    // Every matching reference is updated, and within each one, every attribute
                    // whose tag matches, case-insensitively.
                    foreach (ObjectId ObjId in acBlkRef.AttributeCollection)
                    {
                        // Attribute collection
                        AttributeReference acAttRef = acTrans.GetObject(ObjId, OpenMode.ForRead) as AttributeReference;
                        if (acAttRef == null) continue;
                        // Check the attribute tag
                        if (!acAttRef.Tag.Equals(attrNam, StringComparison.CurrentCultureIgnoreCase)) continue;
                        // The attribute was opened for read while searching; it must be upgraded
                        // to write before its text is changed.
                        acAttRef.UpgradeOpen();
                        acAttRef.TextString = attrVal;
                    }
                }
                // The transaction is committed even when nothing matched, which then leaves the
                // drawing unchanged.
                acTrans.Commit();
            }

        }


        /// <summary>
        /// Copies the block definitions found in the specified drawing file into the current drawing.
        /// </summary>
        //Import block 
        [CommandMethod("IB")]
        public void ImportBlocks()
        {
            DocumentCollection docMgr = Application.DocumentManager;

            Editor ed = docMgr.MdiActiveDocument.Editor;

            Database destDb = docMgr.MdiActiveDocument.Database;

            // A database with no default contents and no document, used only as the source that
            // ReadDwgFile fills from disk.
            Database sourceDb = new Database(false, true);

            try
            {
                PromptResult pr = ed.GetString("\nEnter the name of the source drawing: ");

                sourceDb.ReadDwgFile(pr.StringResult, System.IO.FileShare.Read, true, "");

                ObjectIdCollection blockIds = new ObjectIdCollection();

                Autodesk.AutoCAD.DatabaseServices.TransactionManager tm = sourceDb.TransactionManager;

                // This transaction only reads; the collected ids stay valid for the clone after it
                // ends, because sourceDb is still open.
                using (Transaction myT = tm.StartTransaction())

                {

                    // Open the block table
                    BlockTable bt = (BlockTable)tm.GetObject(sourceDb.BlockTableId, OpenMode.ForRead, false);

                    // Check each block in the block table
                    foreach (ObjectId btrId in bt)
                    {
                        BlockTableRecord btr = (BlockTableRecord)tm.GetObject(btrId, OpenMode.ForRead, false);
                        // Only add named and non-layout blocks to the copy list
                        if (!btr.IsAnonymous && !btr.IsLayout)
                            blockIds.Add(btrId);
                        btr.Dispose();
                    }
                }
                // Copy blocks from source to destination database
                IdMapping mapping = new IdMapping();
                // With Replace, a definition in the current drawing that has the same name as one
                // in the source is overwritten by the source version.
                sourceDb.WblockCloneObjects(blockIds, destDb.BlockTableId, mapping, DuplicateRecordCloning.Replace, false);
                // The count is the number of ids collected, not the number of definitions that
                // ended up different in the current drawing.
                ed.WriteMessage("\nCopied " + blockIds.Count.ToString() + " block definitions from " + pr.StringResult + " to the current drawing.");
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                ed.WriteMessage("\nError during copy: " + ex.Message);
            }

            // Runs after a successful copy and after a caught AutoCAD exception, releasing the
            // side database in both cases.
            sourceDb.Dispose();

        }

        /// <summary>
        /// Thử nghiệm pallete
        /// </summary>
        public void Event()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            
            Database db = doc.Database;

           ResultBuffer rb = new ResultBuffer();

            // Removing before adding keeps a single subscription when BKT runs again in the same
            // document; only the document active at that time is hooked.
            doc.ImpliedSelectionChanged -= new EventHandler(Doc_ImliedSelectionchange);
            doc.ImpliedSelectionChanged+= new EventHandler(Doc_ImliedSelectionchange);
        }

        /// <summary>
        /// Event cho đối tượng được chọn
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public static void Doc_ImliedSelectionchange(object sender, EventArgs e)
        {
            // Fires whenever the pickfirst set of a hooked document changes. Any selected object
            // carrying a "WallInf" xrecord shows its values on the command line and loads them
            // into the wall panel.
            Document doc = (sender) as Document;
            Editor ed = doc.Editor;
            if (doc == null) return;

                try
                {
                    PromptSelectionResult selResult = null;
                    // SelectImplied returns the current pickfirst set, so this does not prompt the
                    // user.
                    selResult = doc.Editor.SelectImplied();

                    if (selResult.Status == PromptStatus.OK)
                    {
                        foreach (ObjectId id in selResult.Value.GetObjectIds())
                        {
                            ResultBuffer rb = ThuVien.GetXrecord(id, "WallInf");
                            if (rb == null) { ed.WriteMessage("\nNone xrecord"); }
                            else
                            {
                                var data = rb.AsArray();
                                // Assumes the four-entry layout Ts3 writes; an xrecord with fewer
                                // entries, such as the three from Ts1, throws here and is
                                // swallowed by the empty catch below.
                                ed.WriteMessage("{0} {1} {2} {3}", data[0].Value, data[1].Value, data[2].Value, data[3].Value);

                                // Index 1, the level, is printed but not copied to the panel; with
                                // several walls selected, the panel ends up holding the last one's
                                // values.
                                palette.Visible = true;
                                palette.bktool.Familyname = (data[0].Value).ToString();
                                palette.bktool.txt_h.Text= (data[2].Value).ToString();
                                palette.bktool.txt_w.Text = (data[3].Value).ToString();
                            }

                        }
                    }
                }
                catch { }

        }

    }

}
