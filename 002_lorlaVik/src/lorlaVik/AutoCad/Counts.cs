/*
 * Builds an AutoCAD table from rows of strings and lets the user place it by dragging. The
 * placement loop also handles keywords. Text height, field use and layer are read from settings
 * stored under a key path, so re-running the build picks up any change made between prompts.
 * GetRealTablePoint copies the data to the clipboard, then calls InsertRealTableGetPoint. That
 * method builds the table at the origin with CreateRealTable, jigs it, and either adds it to the
 * current space or disposes of it. Keyword answers loop back to a fresh build and prompt.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static class Counts
    {
        /// <summary>
        /// Rows are title (if non-empty), header (if non-empty), then one row per entry of
        /// contents. The column count is the widest content row or the tab-split header, whichever
        /// is larger. When fields are enabled and fresult is given, cells show fresult text, but
        /// alignment and width are still judged from contents.
        /// </summary>
        public static Table CreateRealTable(Point3d pt, List<List<string>> contents, List<List<string>> fresult,
                                         string header, string title, string kpath)
        {
            var doc = Active.Document;
            var db = doc.Database;
            var ed = doc.Editor;
            double ht = Regs.Get<double>(kpath, "TextHeight", 1);
            bool useField = Regs.Get<bool>(kpath, "UseField", true);
            int nrow = contents.Count;
            int ncol = contents.Max(x => x.Count);
            // A header with more tab-separated parts than any data row widens the table, e.g.
            // 3-column data with "A\tB\tC\tD" gives 4 columns.
            if (header != null && header != "") ncol = Math.Max(ncol, header.Split("\t").Length);
            Table table = new Table();
                table.Position = pt;
                table.TableStyle = db.Tablestyle;
                // Example: 4 data rows with both a title and a header gives 6 rows; each non-empty
                // string adds one.
                table.SetSize(nrow + (header != "" ? 1 : 0) + (title != "" ? 1 : 0), ncol);
                table.SetRowHeight(3 * ht);
                int intRow = 0;
                if (title != "")
                {
                    table.Rows[intRow].Height = 4 * ht;
                    table.Cells[intRow, 0].TextHeight = ht * 1.5;
                    table.Cells[intRow, 0].TextString = title;
                    table.Cells[intRow, 0].Alignment = CellAlignment.MiddleCenter;
                    intRow++;
                }
                else table.Rows[0].Style = "Data";
                if (header != "")
                {
                    table.Rows[intRow].Height = 4 * ht;
                    string[] headers = header.Split('\t');
                    for (int c = 0; c < headers.Length && c < ncol; c++)
                    {
                        table.Cells[intRow, c].TextHeight = ht;
                        table.Cells[intRow, c].TextString = headers[c];
                        table.Cells[intRow, c].Alignment = CellAlignment.MiddleCenter;
                    }
                    intRow++;
                }
                // Per-column widest text in characters, starting at 3 so short columns still get a
                // minimum width.
                List<double> maxstrl = new List<double>();
                for (int c = 0; c < ncol; c++) maxstrl.Add(3);
                for (int r = 0; r < nrow; r++)
                {
                    string[] cols = contents[r].ToArray();
                    for (int c = 0; c < ncol && c < cols.Length; c++)
                    {
                        table.Cells[intRow + r, c].TextHeight = ht;
                        try
                        {
                            // An exception here, e.g. a fresult row shorter than its contents row,
                            // is caught per cell. It is reported, and the remaining cells are
                            // still filled.
                            table.Cells[intRow + r, c].TextString = (useField && fresult != null) ? fresult[r][c] : cols[c];
                            // For multi-line text only the longest line counts: "ab\ncdefg" is
                            // longer than 3, so the column's width becomes 5, not 8.
                            if (maxstrl[c] < cols[c].Length) maxstrl[c] = cols[c].Any("\n") ? cols[c].Split("\n").Max(x => x.Length) : cols[c].Length;
                            // Whole numbers are centred, other numbers right-aligned and text
                            // left-aligned.
                            if (cols[c].IsInteger()) table.Cells[intRow + r, c].Alignment = CellAlignment.MiddleCenter;
                            else if (cols[c].IsDouble()) table.Cells[intRow + r, c].Alignment = CellAlignment.MiddleRight;
                            else table.Cells[intRow + r, c].Alignment = CellAlignment.MiddleLeft;
                        }
                        catch (Exception ex)
                        {
                            EDs.Princ("CreateTable:" + ex.Message);
                        }
                    }
                }
                // Width is characters times text height with a floor of 5 heights. With ht = 1, a
                // 12-character column gets 12, and a column whose widest text is 2 characters
                // keeps the starting 3 and gets 5.
                for (int c = 0; c < ncol; c++) table.Columns[c].Width = Math.Max(5 * ht, Math.Ceiling(maxstrl[c]) * ht);
                if (title != "") table.Cells[0, 0].Alignment = CellAlignment.MiddleCenter;
                table.GenerateLayout();
                // The key path, the setting name TextLayer and the fallback "0" are passed on to
                // pick the table's layer.
                table.SetLayer(kpath, "TextLayer", "0");
                return table;                
        }
        /// <summary>
        /// Returns the prompt status. On a keyword the chosen keyword is written to kw so the
        /// caller can act on it and call again.
        /// </summary>
        public static PromptStatus InsertRealTableGetPoint(PromptPointOptions ppo, List<List<string>> contents, List<List<string>> fresult,
                                        string header, string title, ref string kw, string KeyPath)
        {
            var db = HostApplicationServices.WorkingDatabase;
            var ed = Active.Editor;
            // The table is built at the origin only for the jig's preview; its real position comes
            // from the drag point once accepted.
            Table table = CreateRealTable(new Point3d(0, 0, 0), contents, fresult, header, title, KeyPath);
            DBObjectCollection entitycol = new();
            entitycol.Add(table);
            JigPromptPointOptions jppo = ppo.ToJPPO();
            InsertTalbeJig pj = new InsertTalbeJig(jppo, entitycol);
            PromptResult pr = ed.Drag(pj);
            PromptStatus ps = pr.Status;
            if (ps == PromptStatus.OK)
            {
                using (Transaction trans = db.TransactionManager.StartTransaction())
                {
                    // Opens whichever space is current (model or a layout) for write so the table
                    // can be appended there.
                    BlockTableRecord? curSpace = trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                    table.Position = pj.DragPoint;
                    curSpace.AppendEntity(table);
                    trans.AddNewlyCreatedDBObject(table, true);
                    trans.Commit();
                }
            }
            else if (ps == PromptStatus.Keyword)
            {
                kw = pr.StringResult;
            }
            // A table that was not accepted was never added to the database, so it is disposed
            // here to release it.
            if (ps != PromptStatus.OK) table.Dispose();
            return ps;
        }
        /// <summary>
        /// Returns None after the Copy keyword and Error if changing the text height is not
        /// confirmed. Otherwise it returns the status of the last placement prompt.
        /// </summary>
        public static PromptStatus GetRealTablePoint(string kpath, List<List<string>> result, List<List<string>> fresult, 
                                   string header, string title, string retkw ="Copy Textheight Field", bool vie = false)
        {
            PromptPointOptions ppo = new("\nSpecify a point");
                Vars.AddKword(ppo, retkw);
                // Copy becomes the default answer only when it is among the offered keywords, so
                // pressing Enter picks it.
                if (retkw.Contains("Copy")) ppo.Keywords.Default = "Copy";
                ppo.AllowNone = true;
                // The clipboard is filled before any prompt, so choosing Copy only has to report
                // it. Lines are title, header and the joined result rows, each skipped when empty.
                System.Windows.Clipboard.SetText((title + (title != "" ? "\n" : "") + header + (header != "" ? "\n" : "") + result.ToStr("\n")));
                string kw = "";
                var ps = InsertRealTableGetPoint(ppo, result, fresult, header, title, ref kw, kpath);
                // Each keyword answer rebuilds and re-prompts the table, so a changed text height
                // or field setting shows in the new preview. Unrecognised keywords simply prompt
                // again.
                while (ps == PromptStatus.Keyword)
                {
                    if (kw == "Textheight")
                    {
                        var f = Vars.Get(kpath, "Textheight");
                        if (f != PromptStatus.OK) return PromptStatus.Error;
                    }
                    else if (kw == "Copy")
                    {
                        EDs.WriteLine(vie? "Dữ liệu đã được copy vào Clipboard" : "Data was copied to the Clipboard");
                        return PromptStatus.None;
                    }
                    else if (kw == "Field")
                    {
                        Vars.TrueFalseToggle(kpath, "UseField", true, vie ? "Sử dụng Field" : "Use Field", vie? "Không sử dụng Field" : "Not use Field");
                    }
                    ps = InsertRealTableGetPoint(ppo, result, fresult, header, title, ref kw, kpath);
                }
                return ps;
        }
    }
}
