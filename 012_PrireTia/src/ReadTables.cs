/*
 * Lets the user drag a window over a drawn schedule table and reads column or beam masters from
 * the text and linework inside it. New rows are merged into `MS.Masters` without duplicates and
 * saved. Answering with a keyword at the first prompt offers to wipe all stored masters instead.
 */
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;
using lorlaVik;
using System.Collections.Generic;
using System.Windows.Forms;

using jalviRen;
using MessageBox = System.Windows.Forms.MessageBox;

namespace PrireTia
{
    public static class ReadTables
    {
        public static void ReadTableContents(this BRSave MS, ItemType DVT)
        {
            var ed = Curs.Editor;

            const string pr0 = "\nSpecify left-higher corner of table";
            var ppr1 = new PromptPointOptions(pr0);
            var rs1 = ed.GetPoint(ppr1);

            if (MS == null) MS = new BRSave();
            if (MS.Masters == null) MS.Masters = new List<ItemSegment>();

            // A keyword reply offers to clear the masters, but only when masters exist. A Yes
            // clears and saves them, then returns.
            if (rs1.Status == PromptStatus.Keyword)
            {
                if (MS.Masters.Any() && EDs.Message("Bạn có muốn xóa toàn bộ thông tin Master Kích thước hay không?",
                        "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation) == DialogResult.Yes)
                {
                    MS.Masters = new List<ItemSegment>();
                    MS.Save();
                    return;
                }
            }
            else if (rs1.Status != PromptStatus.OK) return;
            var spnt = rs1.Value.ToWCS();

            const string pr1 = "\nSpecify right-lower corner of table";
            var prpo = new PromptCornerOptions(pr1, rs1.Value);
            var ptres = ed.GetCorner(prpo);
            if (ptres.Status != PromptStatus.OK) return;
            var ept = ptres.Value.ToWCS();

            // Windows shorter than 100 drawing units in plan are ignored.
            if (spnt.Dist2d(ept) < 100) return;

            var ext = new Extents3d();
            ext.AddPoint(spnt);
            ext.AddPoint(ept);
            // DXF code 0 filters by entity type: text and mtext, dimensions, circles, and any type
            // name ending in LINE.
            var zhd = new object[] { 0, "*TEXT,DIMENSION,CIRCLE,*LINE" };

            var slids = Selects.SelectCrossingPolygon(ed, ext, zhd).ToList();
            if (slids.Count < 0) return;

            // Column requests use the column reader. Every other type is read as a beam table.
            var plss = DVT == ItemType.Column ? ReadColumnTables.ReadCoumns(slids, ItemType.Column) : ReadBeamTables.ReadBeams(slids, ItemType.Beam);
            if (plss.Count > 0)
            {
                if (MS.Masters == null) MS.Masters = new List<ItemSegment>();
                // A row is added only when no stored master shares its type, name, base level,
                // width (compared by `Eq`) and height (compared exactly).
                foreach (var p in plss) if (!MS.Masters.Any(x => x.ItemType == DVT && x.Name == p.Name && x.BaseLevel == p.BaseLevel && x.B.Eq(p.B) && x.H == p.H)) MS.Masters.Add(p);
                MS.Save();
            }
        }
    }
}
