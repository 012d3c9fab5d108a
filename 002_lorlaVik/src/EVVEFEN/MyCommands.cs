/*
 * Registers the AutoCAD commands that open the plotting and drawing-list palette on a chosen tab
 * and start publishing of the current drawing, with or without a prior selection. Other commands
 * draw a rectangle around the real extents of entities. The palette and its two panels are held in
 * static fields created lazily on first use. The PB publish path applies a selection stored in
 * D2PPBids and then clears it. The two extents methods union entity bounds, using RealBounds for
 * block references, and add the result as a polyline inside one transaction.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using System.Windows;

using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using System.Collections.Generic;
using Exception = System.Exception;
using lorlaVik;

namespace EVVEFEN
{
    public class MyCommands
    {
        public static D2PMain _D2PMain;
        public static DPTPaletteSet _DPTPalette;
        public static PlotWhat PlotMethod = PlotWhat.Both;
        /// <summary> Open DPTPallete </summary>
        public static void Show_DPTPalette_PaletteSet()
        {
            try
            {
                // The panels must exist before the palette is built, because the DPTPaletteSet
                // constructor passes _D2PMain and AutoToc.MyCommands._AutoTOC to AddVisual;
                // reordering these lines would hand it null panels.
                _D2PMain ??= new D2PMain();
                AutoToc.MyCommands._AutoTOC ??= new AutoToc.AutoTOC();
                _DPTPalette ??= new DPTPaletteSet();
                _DPTPalette.Visible = true;
            }
            catch (Exception ee)
            { AutoCad.EDs.WriteLine("Error while Show_DPTPalette_PaletteSet: ee=" + ee, ""); }
        }

        /// <summary> Run command PLA_SXCAD </summary>
        [CommandMethod("PLA_SXCAD", CommandFlags.Session)]
        public static void cmdINnhanh()
        {
            Show_DPTPalette_PaletteSet();
            try{
                // Tab index follows the AddVisual order in DPTPaletteSet: 0 is the plotting panel,
                // 1 the drawing list.
                _DPTPalette?.Activate(0);
            }
            catch (Exception ee)
            { AutoCad.EDs.WriteLine("Error while Show_DPTPalette_PaletteSet: ee=" + ee, ""); }
        }

        /// <summary> Run command TTBV_SXCAD </summary>
        [CommandMethod("TTBV_SXCAD", CommandFlags.Session)]
        public static void cmdDMBV()
        {
            Show_DPTPalette_PaletteSet();
            try
            {
                _DPTPalette?.Activate(1);
            }
            catch (Exception ee)
            { AutoCad.EDs.WriteLine("Error while Show_DPTPalette_PaletteSet: ee=" + ee, ""); }
        }

        [CommandMethod("sxCadPT", CommandFlags.Redraw)]
        public void cmdPDFPT() { CountingThePlotExtents.PublishCurrent(FindWhat.FindAll); }
        public static void PDFPT() { CountingThePlotExtents.PublishCurrent(FindWhat.FindAll); }

        [CommandMethod("sxCadPB", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void cmdPDFPB()
        {
            int i = 0;
            // Only an OK selection is applied; its ids are passed to SetImpiled before publishing
            // with FindWhat.None, and i stays 0 otherwise, so the printed count shows whether one
            // was used.
            if (D2PPBids != null && D2PPBids.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            {
                i = D2PPBids.Value.Count;
                D2PPBids.Value.GetObjectIds().SetImpiled();
            }
            AutoCad.EDs.Princ("MyCommands.D2PPBids 1=" + i, "");
            CountingThePlotExtents.PublishCurrent(FindWhat.None);
            // Cleared after each run so a later call does not reuse a stale selection.
            D2PPBids = null;
        }
        public static void PDFPB() { CountingThePlotExtents.PublishCurrent(FindWhat.None); }

        public static void cmd_List_All_Available_Plotstyles()
        {
            // 1. Lấy tài liệu (Document) hiện tại
            Document doc = Application.DocumentManager.MdiActiveDocument;
            if (doc == null) return;

            Editor ed = doc.Editor;
            List<string> ls = PlotsettingsHelperExts.GetPlotstyles();
            foreach (string styleName in ls)
            {
                // 4. In ra dòng lệnh
                ed.WriteMessage($"\n{styleName}");
            }
        }

        public static PromptSelectionResult D2PPBids { get; internal set; }
        [CommandMethod("D2PRealBounds", CommandFlags.Redraw)]
        public void cmd_RealBounds()
        {
            using Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction();
            BlockTableRecord btr = (BlockTableRecord)tr.GetObject(EDs.DB().CurrentSpaceId, OpenMode.ForRead);
            Extents3d ext3d = new();
            int kk = 0;
            bool first = false;
            foreach (ObjectId id in btr)
            {
                Entity ent = (Entity)tr.GetObject(id, OpenMode.ForRead);
                Extents3d qqqq = new();
                if (ent is BlockReference br)
                {
                    List<string> blockRefNestingPathName = [];
                    qqqq = br.RealBounds(ref blockRefNestingPathName);
                    // The first entity seeds ext3d instead of being added, because a default
                    // Extents3d spans only the origin and adding to it would pull the union to
                    // (0,0,0). For example, a single box from (100,100) to (200,200) would
                    // otherwise grow to start at the origin.
                    if (kk == 0) ext3d = qqqq; else ext3d.AddExtents(qqqq);
                }
                else
                {
                    if (kk == 0) ext3d = ent.Bounds.Value; else ext3d.AddExtents(ent.Bounds.Value);
                }
                // The flag limits this diagnostic to the first entity after which the running
                // height exceeds 3400 units.
                if (!first && ext3d.Height() > 3400)
                {
                    first = true;
                    AutoCad.EDs.Princ("Height > 3400 at " + ent + " " + (ent is BlockReference br1 ? AutoCad.BlockReferenceExtensions.RealName(br1) : ""), "");
                    AutoCad.EDs.Princ("       > " + ent.Bounds.Value, "");
                    List<string> blockRefNestingPathName = [];
                    qqqq = RealBoundsExts.RealBounds(ent as BlockReference, ref blockRefNestingPathName);
                }
                kk++;
            }
            // The union is written back as a polyline in the same transaction, so it is only kept
            // if the Commit below is reached.
            Polyline polyline = ext3d.ToPolyline();
            if (polyline != null) polyline.ToDatabase(tr);

            tr.Commit();
        }
        public void cmd_RealBounds1()
        {
            // Works on the user's selection instead of the current space, and returns before
            // opening a transaction when nothing is selected.
            List<ObjectId> ls = AutoCad.Selects.Select(AutoCad.EDs.ED(), 0, "*"); if (ls.Count == 0) return;
            using Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction();
            Extents3d ext3d = new();
            int kk = 0;
            foreach (ObjectId id in ls)
            {
                Entity ent = (Entity)tr.GetObject(id, OpenMode.ForRead);
                if (ent is BlockReference br)
                {
                    List<string> blockRefNestingPathName = [];
                    if (kk == 0) ext3d = br.RealBounds(ref blockRefNestingPathName); else ext3d.AddExtents(br.RealBounds(ref blockRefNestingPathName));
                    AutoCad.EDs.Princ("RealBounds=" + ext3d.ToString(), "");
                }
                else
                {
                    if (kk == 0) ext3d = ent.Bounds.Value; else ext3d.AddExtents(ent.Bounds.Value);
                }
                // Unlike the loop in cmd_RealBounds, this prints for every entity once the running
                // height passes 300, not just the first.
                if (ext3d.Height() > 300)
                {
                    AutoCad.EDs.Princ("Height > 1000 at " + ent, "");
                    AutoCad.EDs.Princ("       > " + ent.Bounds.Value, "");
                }
                kk++;
            }
            Polyline polyline = ext3d.ToPolyline();
            if (polyline != null) polyline.ToDatabase(tr);

            tr.Commit();
        }

        /// <summary>
        /// Registered in group MyGroup with global name MyCommand and local name MyCommandLocal;
        /// Modal means it runs only when no other command is active.
        /// </summary>
        [CommandMethod("MyGroup", "MyCommand", "MyCommandLocal", CommandFlags.Modal)]
        public void MyCommand()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            if (doc != null)
            {
                Editor ed = doc.Editor;
                ed.WriteMessage("Hello, this is your first command.");
            }
        }
    }
}
