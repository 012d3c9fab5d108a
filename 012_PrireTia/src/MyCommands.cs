/*
 * Registers the AutoCAD commands that read drawing geometry into item segments (beams, columns,
 * walls, floors, openings) and hand them to recognizers, capture grid lines and levels, place a
 * story block, build 3D solids, export and import data, and show the tool palettes. Every command
 * shares the static fields below, so a palette or the stored state persists between commands for
 * as long as the class is loaded. MS is read from the drawing database once; BRGrids and BRLevels
 * replace its grid and level lists and call Save. ChenStoryBlock refuses to run until both lists
 * hold entries, so those two commands must run first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Windows;

using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;

using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.AutoCad.Debug;
using lorlaVik.AutoCad.ObjectExtents;
using jalviRen;
using System.IO;
using lorlaVik.IO;

namespace PrireTia
{
    public class MyCommands
    {
        public static BeamQuickProperties prcq = new BeamQuickProperties();
        public static PRCQuickPalette prc2=new PRCQuickPalette();
        /// <summary>
        /// Filled once, when the class is first used, from whatever Curs.Database is at that
        /// moment; later commands read and change this cached object rather than rereading the
        /// database.
        /// </summary>
        public static BRSave MS=BRSaveExtensions.ReadFromDB(Curs.Database);
        public static ConstructionInfos bdi=new ConstructionInfos();
        public static BeamRecognize prc=new BeamRecognize();
        public static MainSettings prcsetting = new MainSettings();
        public static PRCPalette prcpalette;
        public static AddMasterProperties amp;
        public static AddMasterPalette pamp;
        public static DeveloperSettings dev = new DeveloperSettings();
        public static PaletteMasterView pmasv;
        public static PaletteItemView piv;
        /// <summary>
        /// Holds one viewer per entry of ItemBase.SupportItemType, created eagerly; ToDictionary
        /// throws if that sequence holds a duplicate type.
        /// </summary>
        public static Dictionary<ItemType, MasterViewer> mviewers = ItemBase.SupportItemType.ToDictionary(x => x, x => new MasterViewer(x));
        /// <summary>
        /// Holds one segment viewer per supported item type, built the same way as mviewers, and is
        /// filled by ShowPaletteItemView.
        /// </summary>
        public static Dictionary<ItemType, ItemSegmentViewer> iviewers = ItemBase.SupportItemType.ToDictionary(x => x, x => new ItemSegmentViewer());
        public static ItemSegmentViewer isv = new ItemSegmentViewer();
        public static ParameterViewer pmv = new ParameterViewer();


        [CommandMethod("ChenStoryBlock", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void ChenStoryBlock()
        {
            EDs.WriteLine("Chương trình Chèn Block tầng T3/2026");

            // The grids give the placement preview and the levels give the segment's base levels,
            // so either list being null or empty stops the command with a message.
            if (MS == null || MS.Grids == null ||MS.Grids.Count==0 || MS.Levels == null ||MS.Levels.Count==0)
            {
                // Hiển thị hướng dẫn
                MSG.Show("Chưa có lưới nào được tạo. Vui lòng tạo lưới trước khi chạy lệnh này.",
                            "BR Tool 2023 | AutoLISP thật là đơn giản");
            }
            else
            {
                // Builds temporary Line objects from the stored grid endpoints; they serve only as
                // the preview dragged by the jig.
                var lines = MS.Grids.Select(x => new Line(x.Start, x.End)).ToList();
                DBObjectCollection dbs = lines.ToCollection();

                Point3d pp = Point3d.Origin;
                // The jig starts from the origin and writes the picked location back into pp; the
                // grid preview is only moved and marked up when the user confirms.
                if (dbs.JigTranslationWithoutBasePoint(ref pp)==PromptStatus.OK)
                {
                    dbs.Move(pp.GetAsVector());
                    lines.Markup();

                    using (Transaction tr = Curs.Start())
                    {
                        var btr = tr.GetBlockTableRecord();
                        Curs.Database.AddLayer(Defs.StoryBlock);

                        ObjectId newBlockId = cmdMocTangManages.CreateNewStoryBlockTableRecord(Curs.Database, 5d);

                        // An empty id from CreateNewStoryBlockTableRecord falls back to loading
                        // Defs.StoryBlock from Defs.DWG; either path can still yield null, which
                        // is checked next.
                        BlockReference bref = newBlockId.IsNull ? Tbls.InitialBlockFromFile(Defs.StoryBlock, Defs.DWG) : new BlockReference(pp, newBlockId);
                        // When no reference is available the transaction is disposed without
                        // Commit, so the layer and block record created above are rolled back too.
                        if (bref == null)
                        {
                            // Hiển thị hướng dẫn
                            MSG.Show("Không tìm thấy block sxBRT.StoryBlock trong thư viện. Vui lòng kiểm tra lại.",
                                        "BR Tool 2023 | AutoLISP thật là đơn giản");
                        }
                        else
                        {
                            // Set again here because the block loaded from file is not created at
                            // pp.
                            bref.Position = pp;
                            bref.SetLayer(Defs.StoryBlock);
                            // Added to the database before the xdata is written, because the xdata
                            // stores the reference's own ObjectId, which is only valid once the
                            // entity is in the database.
                            bref.ToDatabase(tr, btr, -1);

                            ItemSegment ist=new ItemSegment();
                            ist.ItemType = ItemType.StoryPosition;
                            // Defaults to every stored level; a non-empty selection in the
                            // bdi.stPALS list replaces it with just the selected names.
                            ist.BaseLevels = MS.Levels.Select(x => x.Name).ToList();
                            if (bdi != null && bdi.stPALS.SelectedItems != null && bdi.stPALS.SelectedItems.Count > 0)
                            {
                                var pieceLevels = bdi.stPALS.SelectedItems.Cast<PipeAndLineWPF>().Select(x => x.PT.Name).ToList();
                                if (pieceLevels != null && pieceLevels.Count > 0)
                                    ist.BaseLevels = pieceLevels;
                            }
                            if(ist.BaseLevels.Any())
                            {
                                // Stores the levels as one pipe-separated string, e.g.
                                // ["L1","L2","L3"] becomes "L1|L2|L3"; with no levels BaseLevel
                                // keeps its default.
                                ist.BaseLevel=string.Join("|", ist.BaseLevels);
                            }

                            bref.AddXdata(ItemBaseExtensions.XName(ItemType.StoryPosition), bref.ObjectId);
                            ist.Save(bref);
                            tr.Commit();
                        }

                    }
                }
            }
        }

        [CommandMethod("BR5", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void PRCCONVERT_Opening()
        {
            EDs.WriteLine("Chương trình Chuyển đổi Tường BR Tool");
            // The item type comes from the text of prc.OType.TB parsed into ItemType, falling back
            // to Opening when the text does not parse.
            ItemSegment isOpe = DrawItemSegment.ReadItemSegment(prc,
                                prc.OType.TB.Text.ToEnum(ItemType.Opening));
            isOpe.ClassPrinc("", true);
            // Recognition runs only when both H and B exceed 10; smaller values end the command
            // silently after the segment is printed.
            if (isOpe.H > 10 && isOpe.B > 10)
            {
                OpeningConverts.BRRecognizeOpenings(isOpe);
            }
        }

        [CommandMethod("BR4", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void PRCCONVERT_Wall()
        {
            EDs.WriteLine("Chương trình Chuyển đổi Tường BR Tool");
            // Same flow as the opening command but with the type fixed to Wall and the same H and
            // B threshold of 10.
            ItemSegment is4 = DrawItemSegment.ReadItemSegment(prc, ItemType.Wall);
            is4.ClassPrinc("", true);
            if (is4.H > 10 && is4.B > 10)
            {
                WallConvert.BRRecognizeWalls(is4);
            }
        }

        [CommandMethod("BRCQ")]
        public static void ShowPRCQuickPaletteSet()
        {
            // The palette is created on first use, so the command works even if the static
            // instance was cleared.
            if (prc2 == null)
                prc2 = new PRCQuickPalette();

            prc2.Visible = true;
            ("prc2.Visible=" + prc2.Visible).Princ();
        }

        /// <summary>
        /// If no palette exists yet, one is created only to be hidden, so later calls always find
        /// an instance.
        /// </summary>
        public static void HidePRCQuickPaletteSet()
        {
            if (prc2 == null)
                prc2 = new PRCQuickPalette();

            prc2.Visible = false;
            ("prc2.Visible=" + prc2.Visible).Princ();
        }


        [CommandMethod("sBRT")]
        public static void ShowPRCPaletteSet()
        {
            // Lazily created and kept in the static field, so repeated sBRT calls reuse one
            // palette.
            if (prcpalette == null)
                prcpalette = new PRCPalette();

            prcpalette.Visible = true;
        }

        [CommandMethod("BRAMP")]
        public static void ShowAddMasterPalette()
        {
            if (pamp == null)
                pamp = new AddMasterPalette();
            pamp.Visible = true;
        }

        /// <summary>
        /// Shows the master palette and refreshes every viewer, then brings the tab named after DVT
        /// to the front; the stopwatch records the time spent applying data.
        /// </summary>
        public static void ShowPaletteMasterView(ItemType DVT)
        {
            var sw = new lhStopwatch("MyCommands.ShowPaletteMasterView()", true);

            if (pmasv==null)
                pmasv=new PaletteMasterView();
            pmasv.Visible=true;

            // Already limited to DVT, so after the per-key filter below only DVT's viewer gets
            // masters and every other viewer gets an empty list.
            var masters = MS.Masters.Where(x => x.ItemType == DVT);

            foreach (var kv in mviewers)
            {
                kv.Value.Apply(kv.Key, masters.Where(x => x.ItemType == kv.Key).ToList());
            }
            sw.StopPeriod("Applied");

            pmasv.Activate(DVT.ToString());
            sw.EndJob();
        }

        /// <summary>
        /// Each viewer receives just the segments of its own type from iss; a type with no segments
        /// gets an empty list, which refreshes that viewer with no rows.
        /// </summary>
        public static void ShowPaletteItemView(ItemType DVT,List<ItemSegment> iss)
        {
            if (piv == null)
                piv = new PaletteItemView();
            piv.Visible = true;

            foreach (var kv in iviewers)
            {
                kv.Value.Apply(kv.Key, iss.Where(x => x.ItemType == kv.Key).ToList());
            }

            // Activation is skipped when no palette set carries DVT's name, so an unsupported type
            // only refreshes the viewers.
            if (piv.PaletteSets.Any(x=>x.Name==DVT.ToString()))
                piv.Activate(DVT.ToString());
        }

        public static void HidePaletteItemView()
        {
            if (piv == null)
                piv = new PaletteItemView();
            piv.Visible = false;

            ("piv.Visible=" + piv.Visible).Princ();
        }


        [CommandMethod("BR1", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void PRCCONVERT_P1_P2_P3()
        {
            EDs.WriteLine("Chương trình Chuyển đổi Dầm BR Tool");
            // Beams and columns, unlike walls, floors and openings, are passed to their recognizer
            // with no H or B size check.
            ItemSegment isB = DrawItemSegment.ReadItemSegment(prc,ItemType.Beam);
            isB.ClassPrinc("", true);
            ObjectIdCollection ids = BRConverts.BRRecognizeBeams(isB);
        }

        /// <summary>
        /// Prints the middle centre and full bounds of one selected object, working on a clone of
        /// it rather than the object in the drawing.
        /// </summary>
        public void Middle_Center_Entity()
        {
            EDs.WriteLine("Chương trình Lấy MiddleCenter");
            var objId = Selects.SelectSingle(Curs.Editor);

            Entity ent = objId.Clone() as Entity;
            ("MiddleCenter=" + ent.MiddleCenter().ToXY() + ent.Bounds.Value.CoordinatesFull().ToXY()).Princ();
        }

        [CommandMethod("BR3", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void PRCCONVERT_Floor()
        {
            EDs.WriteLine("Chương trình Chuyển đổi Sàn BR Tool");
            ItemSegment is3 = DrawItemSegment.ReadItemSegment(prc,ItemType.Floor);
            is3.ClassPrinc("", true);
            // Floors are checked only on H; B is not tested.
            if (is3.H>10)
                FloorConvert.BRRecognizeFloors(is3);
        }

        [CommandMethod("BRTReadXML", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void BRTReadXML()
        {
            EDs.WriteLine("Chương trình Thống kê Dầm BRT ra tệp tin XML *.brt");
            // Opens a file dialog for a .brt file; a cancelled dialog or a missing file ends the
            // command.
            var opensavefile = Files.OpenFile("MIVELIA\\BR", "BRTPath", "Select *.brt file", "D:\\", "BR Tool file (*.brt)|*.brt");
            if (!Files.Exists(opensavefile))
                return;

            var sss = File.ReadAllText(opensavefile);
            BRSave brsave = new BRSave();
            // ISS is given an empty list before ReadXML fills brsave from the file text.
            brsave.ISS = new List<ItemSegment>();
            XmlIOs.ReadXML(brsave, sss);

            List<ItemSegment> isI = new List<ItemSegment>(brsave.ISS);

            MSG.Show(brsave.PrincNewLines());
            // Shows only the first segment read, after the whole saved object has been shown.
            MSG.Show(isI.FirstOrDefault().PrincNewLines());
        }

        [CommandMethod("BRTCountXML", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void PRCCountXML()
        {
            EDs.WriteLine("Chương trình Thống kê Dầm BRT ra tệp tin XML *.brt");
            // XML export and the two Excel commands below differ only in the ExportType and, for
            // masters, the ItemType passed.
            ExportToFiles.BRTExport(Defs.ExportType.BRT);
        }

        [CommandMethod("BRTCountXLS", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void PRCCountXLS()
        {
            EDs.WriteLine("Chương trình Thống kê Dầm BRT ra tệp tin Excel *.xlsx");
            ExportToFiles.BRTExport(Defs.ExportType.XLSX);
        }

        [CommandMethod("BRTExportMasterXLS", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void BRTExportMasterXLS()
        {
            EDs.WriteLine("Chương trình Xuất thông tin Master BRT ra tệp tin Excel *.xlsx");
            ExportToFiles.BRTExport(Defs.ExportType.XLSX, ItemType.Master);
        }

        [CommandMethod("BRTImportMasterXLS", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void BRTImportMasterXLS()
        {
            EDs.WriteLine("Chương trình Nhập thông tin Master BRT ra tệp tin Excel *.xlsx");
            ImportFromFiles.BRTImport(Defs.ExportType.XLSX, ItemType.Master);
        }

        [CommandMethod("BR2", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void PRCCONVERT_ColumnConverts()
        {
            EDs.WriteLine("Chương trình Chuyển đổi Cột BR Tool");
            // The item type comes from the text of prc.ItemType.TB, falling back to Column when it
            // does not parse.
            ItemSegment isC = DrawItemSegment.ReadItemSegment(prc, 
                prc.ItemType.TB.Text.ToEnum(ItemType.Column));
            isC.ClassPrinc("", true);
            ObjectIdCollection ids = ColumnConverts.BRRecognizeColumns(isC);
        }

        [CommandMethod("BRTISO", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public async void BRT_ISO()
        {
            var ed = Curs.Editor;
            // Isolates the layers of the objects held by prcq: their ids become a selection set
            // for _LAYISO, and the empty string answers the next prompt with Enter.
            var ss=prcq.ObjectIds.ToSelectionSet();
            await ed.CommandAsync("_LAYISO", ss, "");
        }

        [CommandMethod("BRTMake3d", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void PRCMake3d()
        {
            var ed = Curs.Editor;
            // The filter uses DXF codes: 0 limits entity types to lines, polylines, hatches,
            // circles and regions, and -3 with 1001 keeps only entities carrying xdata from one of
            // the ItemBase.SupportXname applications.
            var opsel = ed.Select(0, "*LINE,HATCH,CIRCLE,REGION", -3, 1001, string.Join(",", ItemBase.SupportXname));
            if (opsel.Count == 0) return;

            var iss = opsel.BRTCounting(ed);
            if (iss.Count == 0)
                EDs.Message($"Không tìm thấy thông tin từ " +
                    $"{opsel.Count.ToString()} đối tượng. Vui lòng kiểm tra lại!",
                    "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation);
            else
            {
                var solparts=new ObjectIdCollection();
                var D = HostApplicationServices.WorkingDatabase;
                using (Transaction tr = D.TransactionManager.StartTransaction())
                {
                    BlockTableRecord btr = tr.GetBlockTableRecord();
                    foreach (var item in iss)
                    {
                        // Sweeps one segment into solids and groups them, so each segment's parts
                        // form their own group before all parts are grouped again after commit.
                        var parts = PrireTia.PRCMake3d.Swept(item, tr, btr);
                        ("Swept result s3ds=" + parts.Count).Princ();
                        parts.Group();
                        solparts.Add(parts);
                    }
                    tr.Commit();
                }
                // Grouping and SetImpiled run after the transaction has committed and only when at
                // least one part was produced.
                if (solparts.Count > 0)
                {
                    solparts.Group();
                    solparts.SetImpiled(false);
                }
            }
        }

        [CommandMethod("BRT3dC", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void PRC_Make3d_From_Clipboard()
        {
            string clip = System.Windows.Forms.Clipboard.GetText();
            // Text shorter than 10 characters is ignored; otherwise carriage returns are stripped
            // and the text is split into non-empty lines.
            if (clip.Length < 10) return;
            var rw = clip.Rem("\r").Split("\n", StringSplitOptions.RemoveEmptyEntries);
            var solparts = new ObjectIdCollection();
            var D = HostApplicationServices.WorkingDatabase;
            using (Transaction tr = D.TransactionManager.StartTransaction())
            {
             var btr = tr.GetBlockTableRecord();
             foreach (string row in rw)
             {
                    // Each line is tab-separated and needs at least 13 columns: group, category,
                    // item type, material, layer, dimension, base level, then X1 Y1 Z1 X2 Y2 Z2;
                    // shorter lines are skipped and extra columns ignored.
                    var rows = row.Split("\t", StringSplitOptions.None);
                    if (rows.Length < 13)
                    {
                        continue;
                    }

                    // An item type text that does not match an ItemType name leaves the segment as
                    // Unknown rather than skipping the row.
                    ItemType bg = ItemType.Unknown;
                    if (!Enum.TryParse(rows[2], out bg))
                        bg = ItemType.Unknown;

                    var ist=new ItemSegment
                    {
                        Group = rows[0],
                        Category = rows[1],
                        ItemType = bg,
                        Material = rows[3],
                        Layer = rows[4],
                        Dimension = rows[5],
                        BaseLevel = rows[6],
                        X1 = rows[7].ToDouble(),
                        Y1 = rows[8].ToDouble(),
                        Z1 = rows[9].ToDouble(),
                        X2 = rows[10].ToDouble(),
                        Y2 = rows[11].ToDouble(),
                        Z2 = rows[12].ToDouble()
                    };

                    // A null result skips the row, so only rows that produced a solid are added to
                    // the database and grouped.
                    var s3d = Make3dFromClipboard.SweptStandard(ist,null,"MIVELIA.BRT.BxH");

                    if (s3d != null)
                        solparts.Add(s3d.ToDatabase(tr,btr));
             }

                tr.Commit();
            }
            if (solparts.Count > 0)
            {
                solparts.Group();
                solparts.SetImpiled(false);
            }
        }

        [CommandMethod("BROffObject", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void SelectObjectToOff()
        {
            var ed = Curs.Editor;

            // Uses only the pick-first selection; the same IsolateOff call turns the objects off
            // here (true) and back on in BROnObject (false).
            PromptSelectionResult opsel = ed.SelectImplied();
            OnOffBySelection.IsolateOff(opsel.IDS(), true);
        }

        [CommandMethod("BROnObject", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void SelectObjectToOn()
        {
            var ed = Curs.Editor;

            PromptSelectionResult opsel = ed.SelectImplied();
            OnOffBySelection.IsolateOff(opsel.IDS(), false);
        }

        [CommandMethod("B1UNDO", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void B1Undo()
        {
            // Sent by the Recognition panel's Reset: shows every object again and restores the
            // line style of the isolated ones.
            IsoType.Object.IsoReset();
        }

        [CommandMethod("BRTCheck", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void BRTCheck()
        {
            EDs.WriteLine("Chương trình Thống kê Dầm BRT ra tệp tin XML *.brt");
            // Rereads the saved state from the database and prints it beside the cached MS, so the
            // two can be compared.
            var ms = BRSaveExtensions.ReadFromDB(Curs.Database);
            ("Fromdatabase: ms=" + ms.ToXENotFull()).Princ();
            ("MyCommands.MS=" + MS.ToXENotFull()).Princ();
        }

        [CommandMethod("BRMove")]
        public void BRCMove()
        {
            var ed = Curs.Editor;
            if (ed == null) return;
            // The picked point becomes the new origin.
            PromptPointOptions opp = new PromptPointOptions("\nSpecify new Origin");
            opp.BasePoint = Point3d.Origin;

            var pr = ed.GetPoint(opp);
            if (pr.Status != PromptStatus.OK)
                return;

            // The negated WCS point moves everything so the picked point lands on the origin, e.g.
            // picking (1000,500) moves every entity by (-1000,-500).
            var vtr = -pr.Value.ToWCS().GetAsVector();

            var D = HostApplicationServices.WorkingDatabase;
            using (Transaction tr = D.TransactionManager.StartTransaction())
            {
                var btr = tr.GetBlockTableRecord();
                foreach (var item in btr)
                {
                    // Opens each entity for write with openErased false and forceOpenOnLockedLayer
                    // true, so entities on locked layers are moved too; non-entity records are
                    // skipped.
                    var ent = tr.GetObject(item, OpenMode.ForWrite, false, true) as Entity;
                    if(ent==null) continue;

                    if (!ent.IsWriteEnabled)
                        ent.UpgradeOpen();
                    ent.Move(vtr);
                }
                tr.Commit();
            }
            // The view centre is shifted by the same vector so the drawing stays where it was on
            // screen.
            var diffToCenter = Sysvar.Point3d("VIEWCTR") + vtr;
            ed.ZomToHere(diffToCenter.X, diffToCenter.Y);
        }

        [CommandMethod("BRGrids")]
        public static void BRGrids()
        {
            var ed = Curs.Editor;
            
            #region Get BaseLine
            Point3d origin = Point3d.Origin;
            Point3d return2ndpoint = Point3d.Origin;
            // RotateByAxis returns the origin and a second point by reference; a zero 2D distance
            // between them ends the command.
            Matrix3d m3d = ed.RotateByAxis(ref origin, ref return2ndpoint);
            if (origin.Dist2d(return2ndpoint).Eq(0)) return;
            ed.WriteMessage("\nChọn hệ trục tọa độ: ");
            var ssl = ed.Select(0, "*LINE,CIRCLE,*TEXT,INSERT");
            if (ssl.Count < 1) return;

            // Only entities whose class name contains "line" are checked, and they are cloned and
            // exploded so the check runs on copies of their segments.
            var cpL = ssl.Where(x =>x.ObjectClass.Name.Any("line")).ToList()
                    .Clone<Curve>().Explode<Curve>();
            if (cpL.Count < 1) return;

            // The two reference axes run from the origin, one to the picked second point and one
            // rotated 90 degrees about Z; e.g. origin (0,0) and second point (1000,0) give a
            // second axis ending at (0,1000).
            var cope= new List<Line>
            {
                new Line(origin, return2ndpoint),
                new Line(origin, return2ndpoint.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.ZAxis, origin)))
            };

            var rst=cpL.CheckByGrids(cope);
            // Off-axis objects are marked, and any answer other than Yes cancels before anything
            // is saved.
            if(rst.Any())
            {
                rst.Markup();
                if (MSG.Show($"Có {rst.Count} đối tượng lệch trục. " +
                    $"Đối tượng lệch trục sẽ được tự động di chuyển theo trục!\n" +
                    $"Bạn có muốn tiếp tục hay không?",
                    "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.YesNoCancel) != MessageBoxResult.Yes)
                    return;
            }
            #endregion

            var D = HostApplicationServices.WorkingDatabase;
            using (Curs.LockDocument())
            using (Transaction tr = D.TransactionManager.StartTransaction())
            {
                // Rebuilds the grid list from scratch, so grids stored earlier are discarded.
                MS.Grids = new List<NamedLine>();

                var dbsL = ssl.ToDBS<Entity>(tr, OpenMode.ForWrite);
                var bls = dbsL.Where<BlockReference>();
                var ccs = dbsL.Where<Circle>();
                var txts = dbsL.Where<DBText>();
                // Circles are removed before keeping curves, because Circle is itself a Curve and
                // would otherwise be read as a grid line.
                var lss = dbsL.Except(ccs).Where<Curve>();

                ("BRGrids: ccs/txts: " + ccs.Count + "/" + txts.Count).Princ();
                // Circles and texts from bursting each block reference are added to the label
                // candidates; the counts printed above are taken before this.
                foreach (var bl in bls)
                {
                    var bld = bl.Burst();
                    ccs.Add(bld.Where<Circle>());
                    txts.Add(bld.Where<DBText>());
                }

                // After the user's Yes, the check is run again with true on the database entities
                // opened for write, not on the clones.
                if (rst.Count > 0)
                {
                    rst = lss.CheckByGrids(cope, true);
                }

                var DontDhasten = new List<Curve>();
                // Shortest curves come first; a curve is skipped when a curve already kept reports
                // IsLieOn for it, so only one grid is recorded per such overlap.
                foreach (var v in lss.OrderBy(x => x.Length()))
                {
                    if (DontDhasten.Any(x => x.IsLieOn(v))) continue;
                    DontDhasten.Add(v);

                    DBText txtc = null;
                    // A circle qualifies when MinDist(v, true) from its centre is within Max(10,
                    // half its radius) of zero, e.g. a radius of 400 gives a tolerance of 200; the
                    // nearest one under 15000 by MinDist(v, false) is chosen.
                    var circ=ccs.Where(x => x.Center.MinDist(v, true).Eq(0,Math.Max(10,0.5*x.Radius))).OrderBy(x => x.Center.MinDist(v, false))
                                    .FirstOrDefault(x =>x.Center.MinDist(v, false)<15*1000);
                    if(circ!=null)
                    {
                        // The label is the text whose middle centre lies nearest the circle centre
                        // and inside its radius; it is removed so it cannot name another grid.
                        txtc=txts.Where(x => x.MiddleCenter().Dist2d(circ.Center) < circ.Radius)
                                .OrderBy(x => x.MiddleCenter().Dist2d(circ.Center)).FirstOrDefault();
                        if (txtc != null)
                            txts.Remove(txtc);
                    }

                    // Without a circle label, the nearest text whose middle centre passes the
                    // tolerance test of 5 against the line, within 15000, is used instead.
                    if(txtc==null)
                        txtc=txts.Where(x => x.MiddleCenter().MinDist(v, true).Eq(0,5)).OrderBy(x => x.MiddleCenter().MinDist(v, false))
                                        .FirstOrDefault(x => x.MiddleCenter().MinDist(v, false) < 15 * 1000);

                    string tag = txtc != null ? txtc.TextString : "";
                    // A second xdata value that is a non-empty string under sxCAD.MBKC.Grid
                    // replaces any tag found from texts.
                    var oGD = v.GetXDataForApplication("sxCAD.MBKC.Grid");
                    if (oGD != null)
                    {
                        TypedValue[] gridparameters = oGD.AsArray();
                        if (gridparameters.Length > 1 && gridparameters[1].Value is string tkc && !string.IsNullOrEmpty(tkc))
                        {
                            tag = tkc;
                        }
                    }
                    MS.Grids.Add(new NamedLine(v, D,tag));
                }
                ("BRGrids: X/Y: " + MS.Grids.Count).Princ();
                
                // MS is saved inside the transaction, before commit.
                MS.Save();

                var end = BRSave.GetCurrent();
                end.ClassPrinc();
                tr.Commit();
            }
            if (rst.Count > 0)
            {
                MSG.Show($"Có {rst.Count} đối tượng đã được điều chỉnh theo trục!",
                    "BR Tool 2023 | AutoLISP thật là đơn giản");
            }
        }

        [CommandMethod("BRLevels")]
        public static void BRLevels()
        {
            var ed = Curs.Editor;

            #region Get BaseLine
            ed.WriteMessage("\nChọn hệ trục Cao độ: ");
            // Picks the ground-level reference point in WCS; any status other than OK ends the
            // command.
            var buttomPoint = ed.GetPointWCS("\nChọn mặt so sánh (GL): ", true);

            if (Gets.GetResult != PromptStatus.OK) return;

            var ssl = ed.Select(0, "*LINE,CIRCLE,*TEXT,INSERT");
            // At least two objects must be selected, unlike BRGrids, which accepts one.
            if (ssl.Count < 2) return;

            Point3d origin = buttomPoint;
            Point3d return2ndpoint = buttomPoint.Move(10000);
            // Translates the ground-level point to the origin; FindTextLoop receives it to measure
            // positions relative to that point.
            Matrix3d m3d = Matrix3d.Displacement(-buttomPoint.GetAsVector());
            var cpL = ssl.Where(x =>x.ObjectClass.Name.Any("line")).ToList()
                    .Clone<Curve>().Explode<Curve>();
            if (cpL.Count < 1) return;

            var cope= new List<Line>
            {
                new Line(origin, return2ndpoint),
                new Line(origin, return2ndpoint.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.ZAxis, origin)))
            };

            var rst = cpL.CheckByGrids(cope);
            if (rst.Any())
            {
                rst.Markup();
                if (MSG.Show($"Có {rst.Count} đối tượng lệch trục. " +
                    $"Đối tượng lệch trục sẽ được tự động di chuyển theo trục!\n" +
                    $"Bạn có muốn tiếp tục hay không?",
                    "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.YesNoCancel) != MessageBoxResult.Yes)
                    return;
            }
            #endregion

            var D = HostApplicationServices.WorkingDatabase;
            using (Curs.LockDocument())
            using (Transaction tr = D.TransactionManager.StartTransaction())
            {
                // Rebuilds the level list from scratch; unlike BRGrids, the entities are opened
                // for read and circles stay in the curve list.
                MS.Levels = new List<NamedLine>();
                List<Entity> dbsL = ssl.ToDBS<Entity>(tr, OpenMode.ForRead);
                var bls = dbsL.Where<BlockReference>();
                var ccs = dbsL.Where<Circle>();
                var txts = dbsL.Where<DBText>();
                var lss = dbsL.Where<Curve>();

                if (rst.Count > 0)
                {
                    rst = lss.CheckByGrids(cope, true);
                }

                ("BRHCoords: ccs/txts: " + ccs.Count + "/" + txts.Count).Princ();
                foreach (var bl in bls)
                {
                    var bld = bl.Burst();
                    ccs.Add(bld.Where<Circle>());
                    txts.Add(bld.Where<DBText>());
                }

                List<double> lengthss = new List<double>();
                // The first pass runs with true on all curves; any curves it returns are given a
                // second pass with false, sharing the same lengths list and remaining texts.
                var rsts = GetInputs.FindTextLoop(lss,m3d,ref lengthss,ref txts,true);
                if(rsts.Count>0)
                    GetInputs.FindTextLoop(rsts, m3d,ref lengthss, ref txts,false);

                // With two or more levels each gets an elevation of its start Y rounded to 3
                // decimals, e.g. 3000.12345 becomes 3000.123, and the list ends ordered from
                // highest to lowest; a single level is left untouched.
                if (MS.Levels.Count > 1)
                {
                    MS.Levels = MS.Levels.OrderBy(x => x.Start.Y).ToList();
                    foreach (var v in MS.Levels)
                        v.Elevation = Math.Round(v.Start.Y,3);

                    MS.Levels = MS.Levels.OrderBy(x => -x.Start.Y).ToList();
                }
                ("BRHCoords: X/Y: " + MS.Levels.Count).Princ();
                
                MS.Save();

                var end = BRSave.GetCurrent();
                end.ClassPrinc();
                tr.Commit();
            }
            // Runs only after the transaction has committed, so it sees the saved levels.
            GetInputs.LoadPipeAndLine(bdi);
            if (rst.Count > 0)
            {
                MSG.Show($"Có {rst.Count} đối tượng đã được điều chỉnh theo trục!",
                    "BR Tool 2023 | AutoLISP thật là đơn giản");
            }
        }

        [CommandMethod("BRTESOLID", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void BRT_Export_SOLIDs()
        {
            var ed = Curs.Editor;

            // Only solids and lines tagged with the MIVELIA.BRT.3DSOLID xdata application are
            // selected.
            var opsel = ed.Select(0, "3DSOLID,LINE", -3, 1001, "MIVELIA.BRT.3DSOLID");
            if (opsel.Count == 0) return;

            S3DMans.ExportSolidQuanities(opsel);
        }

        [CommandMethod("BRTTRIMSOLID", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void BRT_Trim_SOLIDs()
        {
            var ed = Curs.Editor;

            // Uses the same filter as BRTESOLID, then hands the selected solids and lines to the
            // trim routine.
            var opsel = ed.Select(0, "3DSOLID,LINE", -3, 1001, "MIVELIA.BRT.3DSOLID");
            if (opsel.Count == 0) return;

            S3DMans.TrimSolidsBySolids(opsel);
        }
    }
}
