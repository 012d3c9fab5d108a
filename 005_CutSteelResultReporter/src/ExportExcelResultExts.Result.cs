using System.Reflection;
using Microsoft.Office.Interop.Excel;

namespace CutSteelResultReporter
{
    static partial class ExportExcelResultExts
    {
        /// <summary>
        /// Writes the cutting result to a new workbook: one row per bar layout (how many bars, and the pieces each
        /// gives), then the waste weight.
        /// </summary>
        public static void ExportToExcel(this CutResult result, double plankLength, double NoiThepD)
        {
            dynamic xlMy;
            try
            {
                xlMy = BlockTable_to_Excel.Marshal2.GetActiveObject(_xlClassId);
            }
            catch
            {
                xlMy = Microsoft.VisualBasic.Interaction.CreateObject(_xlClassId);
            }
            xlMy.ScreenUpdating = false;
            xlMy.DisplayAlerts = false;

            Workbook wb = xlMy.Workbooks.Add(Missing.Value);
            dynamic xlWsMy = wb.Worksheets[1];
            xlWsMy.Name = "02.Kết quả";
            xlWsMy.Activate();

            xlWsMy.Cells[1, 1].Value = $"BẢNG CẮT THÉP (thanh {plankLength} mm, nối {NoiThepD}D)";
            xlWsMy.Range[xlWsMy.Cells[1, 1], xlWsMy.Cells[1, 7]].Merge();
            string[] header = ["STT", "SỐ HIỆU", "ĐƯỜNG KÍNH\n(mm)", "CHIỀU DÀI\n(mm)", "SỐ THANH", "CÁCH CẮT", "HAO PHÍ\n(mm)"];
            for (int i = 0; i < header.Length; i++)
                xlWsMy.Cells[2, i + 1].Value = header[i];
            dynamic rng = xlWsMy.Range[xlWsMy.Cells[1, 1], xlWsMy.Cells[2, 7]];
            rng.Cells.Font.Bold = true;
            rng.Cells.HorizontalAlignment = XlHAlign.xlHAlignCenter;

            int ii = 0;
            foreach (Plank p in result.Planks)
            {
                xlWsMy.Cells[3 + ii, 1].Value = ii + 1;
                xlWsMy.Cells[3 + ii, 2].Value = p.Name;
                xlWsMy.Cells[3 + ii, 3].Value = p.diameter;
                xlWsMy.Cells[3 + ii, 4].Value = p.plankLength;
                xlWsMy.Cells[3 + ii, 5].Value = p.count;
                xlWsMy.Cells[3 + ii, 6].Value = string.Join(" + ", p.Cuts);
                xlWsMy.Cells[3 + ii, 7].Value = p.wasted;
                ii++;
            }
            xlWsMy.Cells[3 + ii, 2].Value = "HAO PHÍ (kg)";
            xlWsMy.Cells[3 + ii, 7].Value = result.WastedWeight;

            rng = xlWsMy.Range[xlWsMy.Cells[2, 1], xlWsMy.Cells[3 + ii, 7]];
            rng.Columns.AutoFit();
            rng.Cells.WrapText = true;
            BorderAll(rng);

            xlMy.ScreenUpdating = true;
            xlMy.DisplayAlerts = true;
            xlMy.Visible = true;
        }
    }
}
