/*
 * Loads a BRSave from an Excel workbook, a .brt data file or a DWG drawing, choosing the reader by
 * the file's extension, and merges the result into the shared MyCommands.MS state. BRTImport asks
 * for a path, then reads Excel through ReadMasterFromFile, which calls ReadFromFile, or reads .brt
 * directly with FileSave.Read. It copies each non-empty list into MyCommands.MS and saves it. In
 * Excel, row 1 holds the headers and each later row becomes an ItemSegment.
 * ConvertBaseLeveltoBaseLevels expands base-level text against MyCommands.MS.Levels, so levels
 * should be loaded before an Excel import.
 */
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.ObjectExtents;
using lorlaVik.IO;
using Microsoft.Office.Interop.Excel;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Xml.Linq;

namespace PrireTia
{
    internal static class ImportFromFiles
    {
        /// <summary>
        /// Reads through ReadFromFile with Excel, BR data and DWG choices, and returns null when no
        /// usable file is picked. The .brt and .dwg branches replace the object and may leave
        /// Masters null, so a non-null result is given an empty Masters list here.
        /// </summary>
        static public BRSave ReadMasterFromFile(this ItemType rw, string path = "")
        {
            var sfl = new Dictionary<string, string>()
            {
                {"xlsx", "Excel file" },
                {"brt", "BR data file" },
                {"dwg", "Drawing DWG file" },
            };
            var ms = ReadFromFile(sfl, path);
            if (ms == null) return null;
            if (ms.Masters == null) ms.Masters = new List<ItemSegment>();
            EDs.Princ("ReadMasterFromFile:\n");
            EDs.ClassPrinc(ms, "", false);
            return ms;
        }
        /// <summary>
        /// Uses the given path when the file exists and otherwise shows an open dialog. The
        /// dictionary values become the dialog's descriptions and the keys its extensions, joined
        /// in the same order.
        /// </summary>
        static public BRSave ReadFromFile(this Dictionary<string, string> SupportFileList, string path = "")
        {
            var ms = new BRSave();

            FileSave file = new FileSave("MIVELIA\\BR", "MSPath", "D:\\",
                ms, string.Join("|", SupportFileList.Values), string.Join("|", SupportFileList.Keys), false, "");
            file.Path = path;
            if (path == null || path == "" || !File.Exists(path))
                path = file.GetOpenPath();
            // A cancelled dialog or a missing file ends the read with null.
            if (path == "" || !File.Exists(path)) return null;
            ms.Path = path;
            ms.Masters = new List<ItemSegment>();
            ms.ISS = new List<ItemSegment>();
            // Only this Excel branch fills the Path and empty lists set above; the .brt and .dwg
            // branches replace ms with whatever they read.
            if (Path.GetExtension(path).Any("xlsx"))
            {
                List<string> errPara = new List<string>();
                Microsoft.Office.Interop.Excel.Application app = new Microsoft.Office.Interop.Excel.Application();
                app.ScreenUpdating = false;
                app.DisplayAlerts = false;
                var miss = System.Reflection.Missing.Value;

                Workbook wb = app.Workbooks.Open(path, 0, false, 5, "", "", true,
                    Microsoft.Office.Interop.Excel.XlPlatform.xlWindows, "\t", false, false,
                    0, true, 1, 0);

                foreach (Worksheet ws in wb.Worksheets)
                {
                    List<ItemSegment> baseISs = new List<ItemSegment>();

                    // Only sheets matching Masters or Data are parsed; other sheets keep an empty
                    // baseISs.
                    if (ws.Name.Any("Masters", "Data"))
                    {
                        // The last used cell bounds the grid, so row 1 supplies headers and rows
                        // 2..lastUsedRow are data. For example, a last cell of D10 gives 4 headers
                        // and 9 data rows.
                        var xlsLast = ws.Cells.SpecialCells(XlCellType.xlCellTypeLastCell, miss);
                        var sRng = ws.Range["A1", xlsLast];
                        int lastUsedRow = xlsLast.Row;          //Getting last row with data
                        int lastUsedColumn = xlsLast.Column;    //Getting last column with data


                        var meter = new lhProgressMeter("Reading Itemsegments information: ", lastUsedRow + 1, true);

                        EDs.Princ("ReadFromFile: lastUsedRow=" + lastUsedRow.ToString() + "/lastUsedColumn=" + lastUsedColumn.ToString());
                        List<string> paras = new List<string>();
                        for (int j = 1; j <= lastUsedColumn; j++)
                            paras.Add((ws.Cells[1, j].Value2 ?? "").ToString().Trim());
                        for (int i = 2; i <= lastUsedRow; i++)
                        {
                            meter.Step();
                            ItemSegment bIS = new ItemSegment();
                            XElement xe = new XElement(typeof(ItemSegment).Name);
                            List<ParameterItem> plusps = new List<ParameterItem>();
                            List<string> baseLvs = new List<string>();
                            for (int j = 0; j < paras.Count; j++)
                            {
                                object o = ws.Cells[i, j + 1].Value2;
                                // Booleans become text so they are stored like any other cell
                                // value.
                                if (o is bool) o = o.ToString();
                                // Empty cells and columns with blank headers are skipped, so those
                                // properties keep their defaults.
                                if (o != null && o.ToString() != "" && paras[j] != "")
                                {
                                    string vlstr = o.ToString();
                                    if (paras[j] != null && paras[j].Any("ObjectId", "Handle"))
                                    {
                                        // Apostrophes are stripped before the text is resolved to
                                        // an ObjectId, and the ObjectId's string form is what gets
                                        // stored.
                                        vlstr = vlstr.Replace("'", "");
                                        vlstr = ObjectIdExtensions.GetObjectId(vlstr, null).ToString();
                                    }
                                    else if (paras[j] != null && paras[j].Cons("BaseLevel"))
                                    {
                                        // The range expansion depends on the currently loaded
                                        // MyCommands.MS.Levels; if several columns match, the last
                                        // one read wins.
                                        baseLvs = vlstr.ConvertBaseLeveltoBaseLevels(MyCommands.MS.Levels);
                                    }

                                    else if (Enumerable.Any(ItemBase.MasterContentList, x => x.ToUpper() == paras[j].ToUpper()))
                                        xe.Add(new XAttribute(paras[j], o.ToString()));
                                    else plusps.Add(new ParameterItem { Name = paras[j], Value = vlstr });
                                }
                            }
                            // A row that fails to convert is logged and skipped, so one bad row
                            // does not stop the sheet.
                            try
                            {
                                XmlIOs.ReadXML(bIS, xe);
                                bIS.BaseLevels = baseLvs;
                                bIS.Parameters = plusps;
                                if (baseLvs.Any())
                                    bIS.BaseLevel = string.Join(", ", baseLvs);
                                // Rows whose Name is empty are not added; their XML is printed
                                // instead.
                                if (bIS.Name != "")
                                {
                                    baseISs.Add(bIS);
                                    EDs.Princ("ReadFromFile: Add OK: " + bIS.Index + " Name=" + bIS.Name + " " + bIS.ItemType.ToString() + " BaseLevels=" + string.Join(", ", bIS.BaseLevels));

                                }
                                else EDs.Princ(" xe=" + xe);
                            }
                            catch (Exception er)
                            {
                                EDs.WriteLine("ReadFromFile: " + er.Message + "\n" + xe);
                            }

                        }

                        meter.EndJob("Ending");
                    }
                    EDs.Princ("ws.name=" + ws.Name + " " + baseISs.Count);
                    // The parsed sheet replaces the matching list in ms.
                    if (ws.Name.Cons("Masters")) ms.Masters = baseISs;
                    if (ws.Name.Cons("Data")) ms.ISS = baseISs;
                }
                app.Workbooks.Close();
                app.Quit();
            }
            else if (Path.GetExtension(path).Any("brt"))
                ms = file.Read<BRSave>();
            else if (Path.GetExtension(path).Any("dwg"))
            {
                // Creates the database without a default drawing and without a document, so the
                // file can be read in the background.
                Database db = new Database(false, true);
                string doc0 = null;
                try
                {
                    // The returned path is removed in the finally block once reading ends.
                    doc0 = lorlaVik.AutoCad.Tbls.TryReadFile(db, path);

                    ms = db.ReadFromDB();
                    // CloseInput(true) loads all objects before the file is released, so ms stays
                    // usable after disposal.
                    db.CloseInput(true);
                }
                finally
                {
                    db.Dispose();
                    if (File.Exists(doc0)) File.Delete(doc0);
                }
            }
            return ms;

        }
        /// <summary>
        /// Splits on "|" and ",". A part without a dash, or one that is already a level name, is
        /// kept as written. An "A-B" part whose ends are both known levels expands to every level
        /// name between them in list order. For example, with levels L1, L2 and L3, "L1-L3|L5"
        /// gives L1, L2, L3, L5.
        /// </summary>
        public static List<string> ConvertBaseLeveltoBaseLevels(this string BL, List<NamedLine> Levels)
        {
            List<string> BLs = new List<string>();

            string[] BLsstr = BL.Split(StringSplitOptions.RemoveEmptyEntries, "|", ",");
            for (int i = 0; i < BLsstr.Length; i++)
            {
                string lvi = BLsstr[i];
                if (!lvi.Contains("-") || Levels.Any(x => x.Name.Eq(lvi.Trim()))) BLs.Add(lvi.Trim());
                else
                {
                    if (lvi.Contains("-"))
                    {
                        string[] lvis = lvi.Split(StringSplitOptions.RemoveEmptyEntries, "-");
                        // A dashed part that is not exactly two pieces, or that has an unknown
                        // end, adds nothing.
                        if (lvis.Length == 2)
                        {
                            if (Levels.Any(x => x.Name.Eq(lvis[0].Trim()))
                                && Levels.Any(x => x.Name.Eq(lvis[1].Trim())))
                            {
                                int LI1 = Levels.IndexOf(Levels.FirstOrDefault(x => x.Name.Eq(lvis[0].Trim())));
                                int LI2 = Levels.IndexOf(Levels.FirstOrDefault(x => x.Name.Eq(lvis[1].Trim())));
                                // If the first level comes after the second in Levels, the loop
                                // adds nothing.
                                for (int j = LI1; j <= LI2; j++)
                                    BLs.Add(Levels[j].Name);

                            }
                        }
                    }
                }
            }
            // Names still unknown are replaced by the first level that matches once both names
            // pass through Rem("FL"); names with no such match stay as written.
            for (int i = 0; i < BLs.Count; i++)
            {
                if (!Levels.Any(x => x.Name.Eq(BLs[i])))
                {
                    if (Levels.Any(x => x.Name.Rem("FL").Eq(BLs[i].Rem("FL"))))
                        BLs[i] = Levels.FirstOrDefault(x => x.Name.Rem("FL").Eq(BLs[i].Rem("FL"))).Name;
                }
            }

            return BLs;
        }
        public static void BRTImport(this Defs.ExportType xp, ItemType it = ItemType.Unknown)
        {
            // Each export type gets its own stored path key and file filter.
            FileSave file = xp == Defs.ExportType.XLSX ? new FileSave("MIVELIA\\BR", "XLSXPath", "D:\\", new BRSave(), "Excel file", "xlsx", false, "")
                : new FileSave("MIVELIA\\BR", "BRTPath", "D:\\",
                new BRSave(), "BR Tool file", "brt", false, "");
            var path = file.GetOpenPath();
            if (path != "")
            {
                if (File.Exists(path))
                {
                    // Excel goes through ReadMasterFromFile with the chosen path, which already
                    // exists, so no second dialog opens.
                    var ms = xp == Defs.ExportType.XLSX ? it.ReadMasterFromFile(path) : file.Read<BRSave>();
                    if (ms != null)
                    {
                        // InitList runs before any list is merged.
                        ms.InitList();
                        // Only non-empty lists replace the current ones, so a file lacking a
                        // section keeps the existing data for it.
                        if (ms.Masters != null && ms.Masters.Any()) MyCommands.MS.Masters = ms.Masters;
                        if (ms.Families != null && ms.Families.Any())
                            MyCommands.MS.Families = ms.Families;
                        if (ms.Grids != null && ms.Grids.Any()) MyCommands.MS.Grids = ms.Grids;
                        if (ms.Levels != null && ms.Levels.Any())
                        {
                            MyCommands.MS.Levels = ms.Levels;
                            // Pipes and lines are reloaded only when levels change, since they are
                            // built from the new levels.
                            GetInputs.LoadPipeAndLine(MyCommands.bdi);
                        }

                        // Saves the merged state after every successful read, even when no list
                        // was replaced.
                        MyCommands.MS.Save();
                    }
                }
            }
        }
    }
}
