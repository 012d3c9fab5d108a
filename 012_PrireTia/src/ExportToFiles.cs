using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.IO;
using jalviRen;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Media.Animation;
using Visibility = System.Windows.Visibility;

namespace PrireTia
{
    static partial class ExportToFiles
    {
        public static void SaveMasterToFile(this List<ItemSegment> Masters, ItemType DVT = ItemType.Master)
        {
            FileSave fs = new FileSave("MIVELIA\\BR", "MSPath", @"D:\", Masters, @"Excel file|BR data file", "xlsx|brt");
            var path = fs.GetSavePath();
            if (path == "") return;

            while (File.Exists(path))
            {
                try
                {
                    if (File.Exists(path))
                        File.Delete(path);
                }
                catch (Exception ex)
                {
                    
                    MSG.Show($"Không thể xóa tệp tin hiện hành: {path}\n{ex.Message}", "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.OK);
                    path = fs.GetSavePath();
                    if (path == "") return;
                }
                
            }
            // The brt branch is tested first, so an extension that matches both checks is written
            // as a BR data file.
            if (Path.GetExtension(path).Any("brt"))
            {
                // The BR file gets only Masters, whatever DVT is, and its content is the
                // serialized text of BRSave.
                BRSave save = new BRSave();
                save.Masters = Masters;
                File.WriteAllText(path, save.ToString());
            }
            else if (Path.GetExtension(path).Any("xlsx"))
            {
                BRSave spp = new BRSave();
                // DVT decides whether the list goes into the Masters slot or the ISS slot of the
                // workbook data.
                if (DVT == ItemType.Master)
                {
                    spp.Masters = Masters;
                    ExportExcel(spp, path);
                }
                else
                {
                    spp.ISS = Masters;
                    ExportExcel(spp, path);
                }
                
                // The offer to open the file only appears when ExportExcel has left a file at the
                // path.
                if (File.Exists(path))
                if (MSG.Show($"Tệp tin đã được lưu. Bạn có muốn mở tệp tin hay không?\n{path}") == MessageBoxResult.Yes)
                    path.OpenWithDefaultApp();
            }

        }

        /// <summary>
        /// Counts the selected drawing items and writes them to an Excel file or a BR data file,
        /// depending on the export type, after asking for a save path for that format.
        /// </summary>
        public static void BRTExport(this Defs.ExportType xp, ItemType DVT = ItemType.Unknown)
        {
            EDs.WriteLine("Chương trình Thống kê Dầm/Cột/Sàn BRT");
            var ed = Curs.Editor;

            // The two flags always disagree, and only ItemType.Master turns the selection off, so
            // the default Unknown exports data.
            bool exportMaster = DVT == ItemType.Master, exportData= DVT != ItemType.Master;
            EDs.Princ("exportMaster=" + exportMaster + "/exportData=" + exportData);
            EDs.Princ($"MyCommands.prcq.SelectedSet.Any()={MyCommands.prcq.SelectedSet.Any()} c={MyCommands.prcq.SelectedSet.Count}");

            // A data export asks the user to select entities of any type ending in LINE, plus
            // hatches, circles and regions. Group codes -3 and 1001 limit the selection to
            // entities carrying extended data under the application names in
            // ItemBase.SupportXname.
            var curSelectedSet = exportData ? ed.Select(0, "*LINE,HATCH,CIRCLE,REGION", -3, 1001,
                string.Join(",",  ItemBase.SupportXname)) : new List<ObjectId>();
            EDs.Princ($"Xdata=" + string.Join(",", ItemBase.SupportXname));

            // The second argument tells BRTCounting whether anything was selected, so an empty
            // selection is still passed on.
            var All = curSelectedSet.BRTCounting(ed, curSelectedSet.Any(), true);
            // An empty result stops a data export, but a master export goes on with nothing
            // counted.
            if (All.Count == 0 && DVT != ItemType.Master) return;

            string path;
            if (xp == Defs.ExportType.XLSX)
            {
                path = @"MIVELIA\BR".GetSavePath("XLSXPath", "Save as", @"D:\", "Excel file (*.xlsx)|*.xlsx");
                if (path == "") return;
                // A locked file ends the export when the user declines a new name.
                while (File.Exists(path))
                {
                    // An unlocked existing file is deleted so the write starts fresh. A locked one
                    // leads to a prompt for another name, and the loop checks the new path again.
                    if (Files.IsFileLocked(path) == false)
                    {
                        File.Delete(path);
                        break;
                    }
                    else if (MSG.Show($"The file was currently open in another app. Do you want to specify a new file name?\n - {path}") == MessageBoxResult.Yes)
                        path = @"MIVELIA\BR".GetSavePath("XLSXPath", "Save as", @"D:\", "Excel file (*.xlsx)|*.xlsx");
                    else return;
                    if (path == "") return;
                }
            }
            else
            {
                // This mirrors the Excel branch under its own registry value name, so each format
                // keeps its own path.
                path = @"MIVELIA\BR".GetSavePath("BRTPath", "Save as", @"D:\", "BR Tool file (*.brt)|*.brt");
                if (path == "") return;
                while (File.Exists(path))
                {
                    if (Files.IsFileLocked(path) == false)
                    {
                        File.Delete(path);
                        break;
                    }
                    else if (MSG.Show($"The file was currently open in another app. Do you want to specify a new file name?\n - {path}") == MessageBoxResult.Yes)
                        path = @"MIVELIA\BR".GetSavePath("BRTPath", "Save as", @"D:\", "BR Tool file (*.brt)|*.brt");
                    else return;
                    if (path == "") return;
                }
            }

            var isDeveloper = EDs.isDeveloper;
            var isXLSX = xp == Defs.ExportType.XLSX;
            // The write target is read from the registry under the value name of the chosen
            // format, with the given default folder as fallback.
            var path1 = Regs.Get<string>(@"MIVELIA\BR", isXLSX ? "XLSXPath" : "BRTPath", @"D:\");
            if (xp == Defs.ExportType.XLSX)
            {
                ExportToFiles.ExportExcel(MyCommands.MS, path1);
            }
            else
            {
                var save = BRSave.GetCurrent();
                // A master export reuses the current data object itself. Otherwise a fresh BRSave
                // borrows the current Masters and Families, which are filtered further down.
                var save2 = exportMaster ? save : new BRSave();
                save2.Masters = save.Masters;
                save2.Families = save.Families;

                if (exportData)
                {
                    // Openings and doors are split off from the other items. Only the rest go into
                    // ISS, and the split-off items are attached to walls as friends.
                    var ListAll = All.Where(x => x.ItemType == ItemType.Opening || x.ItemType == ItemType.Door).ToList();
                    save2.ISS = All.Except(ListAll).ToList();
                    //find all doors of walls
                    if (save2.ISS.Count > 0 && ListAll.Count > 0)
                    {
                        foreach (var item in save2.ISS.Where(x => x.ItemType == ItemType.Wall))
                        {
                            // Each wall becomes a 2D line, and an opening or door counts as lying
                            // in that wall when either of its end points is closer to the line
                            // than the wall's B. For example, a wall with B 200 picks up a door
                            // whose start lies 150 from the line.
                            var l = new Line(item.Start().NoZ(), item.End().NoZ());
                            var W = ListAll.Where(x => x.Start().NoZ().MinDist(l) < item.B || x.End().NoZ().MinDist(l) < item.B).ToList();
                            // Friends is reset for every wall, including walls with nothing
                            // nearby.
                            item.Friends = new List<ItemSegment>();
                            if (W.Any())
                            {
                                var start = item.Start();
                                var end = item.End();
                                // Walls no longer than 10 in plan get no friends, so nothing is
                                // projected onto a near-degenerate line.
                                if (start.Dist2d(end) > 10.0)
                                {
                                    foreach (var d in W)
                                    {
                                        if (d.ItemType == ItemType.Opening)
                                        {
                                            var ds = d.Start();
                                            var de = d.End();
                                            var c = d.Clone();

                                            // Each end of the opening is projected onto the wall.
                                            // An end whose projection falls outside the wall span,
                                            // with tolerance 3, is replaced on the clone by the
                                            // wall's start point (for the first end) or end point
                                            // (for the second). The original opening is left
                                            // unchanged and can still match other walls.
                                            var Prj = ds.Project2d(start, end);
                                            if (Prj.Inside(start, end, 3) == false)
                                            {
                                                c.X1 = item.X1;
                                                c.Y1 = item.Y1;
                                            }

                                            Prj = de.Project2d(start, end);

                                            if (Prj.Inside(start, end, 3) == false)
                                            {
                                                c.X2 = item.X2;
                                                c.Y2 = item.Y2;
                                            }

                                            item.Friends.Add(c);
                                        }
                                        else
                                        {
                                            // A door is attached as is and removed from the pool.
                                            // Openings stay in the pool.
                                            ListAll.Remove(d);
                                            item.Friends.Add(d);
                                        }
                                    }
                                }
                            }
                        }
                    }
                    // Masters and Families are cut down to the item types that actually occur in
                    // ISS.
                    var masterTypes = save2.ISS.Select(x => x.ItemType).Distinct().ToList();
                    save2.Masters = save.Masters.Where(x => masterTypes.Contains(x.ItemType)).ToList();
                    save2.Families = save.Families.Where(x => masterTypes.Contains(x.ItemType)).ToList();
                }
                else
                {
                    save2.Masters = save.Masters;
                    save2.Families = save.Families;
                }
                File.WriteAllText(path1, save2.ToString());

            }
            if (File.Exists(path1))
            {
                // For developers the file opens without a prompt. Other users are asked, and only
                // Yes opens the folder with the file selected.
                var showMessage = isDeveloper || EDs.Message($"Số liệu đã được Xuất bản. Bạn có muốn mở thư mục đường dẫn hay không?\n - {Path.GetDirectoryName(path1)}","BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButtons.YesNoCancel) == DialogResult.Yes;
                if (showMessage)
                    if (isDeveloper)
                        path1.OpenWithDefaultApp();
                    else path1.OpenFolderAndSelectFile();
            }
            // The path is copied to the clipboard even when no file exists at it.
            System.Windows.Clipboard.SetText(path1);
        }

        
    }

}
