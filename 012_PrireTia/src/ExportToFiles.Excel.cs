using System.Collections.Generic;
using System.Linq;
using lorlaVik.AutoCad;
using Microsoft.Office.Interop.Excel;

namespace PrireTia
{
    static partial class ExportToFiles
    {
        /// <summary>
        /// Writes the masters to sheet "Masters" and the items to sheet "Data", in the layout that
        /// ImportFromFiles.ReadFromFile reads back: row 1 holds MasterContentList and then every
        /// parameter name, each later row one item. BaseLevels is written "|"-separated.
        /// </summary>
        public static void ExportExcel(BRSave bs, string path)
        {
            var app = new Application();
            app.ScreenUpdating = false;
            app.DisplayAlerts = false;
            Workbook wb = app.Workbooks.Add();
            var sheets = new List<KeyValuePair<string, List<ItemSegment>>>
            {
                new KeyValuePair<string, List<ItemSegment>>("Masters", bs.Masters ?? new List<ItemSegment>()),
                new KeyValuePair<string, List<ItemSegment>>("Data", bs.ISS ?? new List<ItemSegment>()),
            };
            for (int s = 0; s < sheets.Count; s++)
            {
                Worksheet ws = s == 0 ? (Worksheet)wb.Worksheets[1] : (Worksheet)wb.Worksheets.Add();
                ws.Name = sheets[s].Key;
                var items = sheets[s].Value;
                var paras = items.Where(x => x.Parameters != null).SelectMany(x => x.Parameters.Select(p => p.Name)).Distinct().ToList();
                var heads = ItemBase.MasterContentList.Concat(paras).ToList();
                for (int j = 0; j < heads.Count; j++)
                    ws.Cells[1, j + 1].Value2 = heads[j];
                for (int i = 0; i < items.Count; i++)
                {
                    var it = items[i];
                    for (int j = 0; j < heads.Count; j++)
                    {
                        object v = j < ItemBase.MasterContentList.Count
                            ? (heads[j] == "BaseLevels" ? string.Join("|", it.BaseLevels ?? new List<string>()) : it.GetProperty(heads[j]))
                            : it.Parameters?.FirstOrDefault(x => x.Name == heads[j])?.Value;
                        if (v != null) ws.Cells[i + 2, j + 1].Value2 = v is System.Enum ? v.ToString() : v;
                    }
                }
            }
            wb.SaveAs(path);
            wb.Close();
            app.Quit();
        }
    }
}
