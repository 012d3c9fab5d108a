/*
 * Reads a tab-separated cut-length table from the resources, keeps the rows whose name, diameter,
 * length and count are usable as Plank objects, then writes them to a new Excel workbook as a
 * formatted input table. Rows are parsed before Excel is reached, so bad rows are dropped rather
 * than shown. Screen updating and alerts stay off while cells are written and are switched back on
 * before Excel is shown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using CutSteelResultReporter.Properties;
using jalviRen;
using Microsoft.Office.Interop.Excel;

namespace CutSteelResultReporter
{
    static partial class ExportExcelResultExts
    {
        /// <summary>
        /// Hàm xuất ra Excel
        /// </summary>
        public static void ExportSampleToExcel()
        {
            // Skip(1) drops the header line; each remaining line becomes its list of tab-separated
            // fields.
            List<List<string>> cutLength = [.. Resources.CutLength.Split('\n').Skip(1).Select(x => x.Split('\t').ToList())];
            List<Plank> ps = [];
            for (int i = 0; i < cutLength.Count; i++)
            {
                // Rows with fewer than four fields, or with an empty name or diameter, are skipped
                // without notice.
                if (cutLength[i].Count > 3 && cutLength[i][0] != null && cutLength[i][0].ToString() != "" && cutLength[i][1] != null && cutLength[i][1].ToString() != "")
                {
                    string l_str = cutLength[i][2] ?? "", c_str = cutLength[i][3].ToString();
                    double dk = cutLength[i][1].ToDouble();
                    string name = cutLength[i][0] ?? "";
                    bool isLength = double.TryParse(l_str, out double length);
                    bool isCount = int.TryParse(c_str, out int count);

                    // A row is kept only if both the length and the count parse, so a count of
                    // "12a" drops the whole row.
                    if (isLength & isCount)
                        ps.Add(new(length, dk) { Name = name.Trim(), count = count, realLength = length });
                }
            }

            Thread.Sleep(10);

            dynamic? xlMy = null;
            try
            {
                // Attaches to an Excel instance that is already running; if that throws, a new
                // instance is started instead.
                xlMy = BlockTable_to_Excel.Marshal2.GetActiveObject(_xlClassId);
            }
            catch
            {
                xlMy = Microsoft.VisualBasic.Interaction.CreateObject(_xlClassId);
            }

            // Reached when neither attaching nor starting Excel gave an object, so there is
            // nothing to write into.
            if (xlMy == null)
            {
                lordeTro.MSG.Show("Không thể khởi tạo Excel. Xin vui lòng vào Add or Remove Programs để Repair Office!", Defs.Caption);
                return;
            }
            //https://docs.microsoft.com/en-us/office/vba/excel/concepts/excel-performance-improving-macro-performance
            xlMy.ScreenUpdating = false;
            xlMy.DisplayAlerts = false;

            //Creat Workbook
            object vo = Missing.Value;
            Workbook wb = xlMy.Workbooks.Add(vo);

            //rename worksheet
            dynamic xlWsMy = wb.Worksheets[xlMy.Worksheets.Count];
            xlWsMy.Name = "01.Đầu vào";

            xlWsMy.Activate();

            #region PLANK_IN

            xlWsMy.Cells[1, 1].Value = "BẢNG THỐNG KÊ";

            dynamic rng = xlWsMy.Range[xlWsMy.Cells[1, 1], xlWsMy.Cells[1, 5]];
            rng.Merge();
            // Makes the merged title row one and a half times its current height.
            rng.Rows.RowHeight = 1.5 * rng.Rows.RowHeight;
            rng.Style.Font.Size = 14;

            // Bold and centring cover both the title row and the header row.
            rng = xlWsMy.Range[xlWsMy.Cells[1, 1], xlWsMy.Cells[2, 5]];
            rng.Cells.Font.Bold = true;
            rng.Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter;
            rng.Cells.VerticalAlignment = XlVAlign.xlVAlignCenter;

            xlWsMy.Cells[2, 1].Value = "STT";
            xlWsMy.Cells[2, 2].Value = "SỐ HIỆU";
            xlWsMy.Cells[2, 3].Value = "ĐƯỜNG KÍNH\n(mm)";
            xlWsMy.Cells[2, 4].Value = "CHIỀU DÀI\n(mm)";
            xlWsMy.Cells[2, 5].Value = "SỐ LƯỢNG";
            xlWsMy.Cells[2, 1].Style.Font.Size = 12;
            xlWsMy.Cells[2, 2].Style.Font.Size = 12;
            xlWsMy.Cells[2, 3].Style.Font.Size = 12;
            xlWsMy.Cells[2, 4].Style.Font.Size = 12;
            xlWsMy.Cells[2, 5].Style.Font.Size = 12;

            // Data starts on row 3, and the number in the first column is one more than the
            // zero-based index ii.
            int ii = 0;
            foreach (Plank p in ps)
            {
                xlWsMy.Cells[3 + ii, 1].Value = ii + 1;
                xlWsMy.Cells[3 + ii, 2].Value = p.Name;
                xlWsMy.Cells[3 + ii, 3].Value = p.diameter;
                xlWsMy.Cells[3 + ii, 4].Value = p.plankLength;
                xlWsMy.Cells[3 + ii, 5].Value = p.count;
                ii++;
            }

            // Spans the header through the last data row: with 4 planks, ii is 4 and the range is
            // rows 2 to 6; with none, only the header row.
            rng = xlWsMy.Range[xlWsMy.Cells[2, 1], xlWsMy.Cells[3 + ii - 1, 5]];
            rng.Rows.AutoFit();
            rng.Columns.AutoFit();
            rng.Style.Font.Size = 12;
            rng.Cells.WrapText = true;
            BorderAll(rng);

            #endregion PLANK_IN

            xlMy.ScreenUpdating = true;
            xlMy.DisplayAlerts = true;

            // Excel is shown only after the sheet is filled and the settings are restored.
            xlMy.Visible = true;
        }
    }
}
