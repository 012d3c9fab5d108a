using System.Collections.Generic;
using System.IO;
using System.Linq;
using ExcelDataReader;

namespace CutSteelResultReporter
{
    /// <summary>
    /// Reads a bar list from Excel into the tab-separated rows that CutPlankExts.calculate_planks reads.
    /// </summary>
    internal static class ImportExcelDatas
    {
        /// <summary>Every row of the first sheet of an .xls or .xlsx file.</summary>
        public static string GetDatasFromFile(string path)
        {
            using var stream = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
            using var reader = ExcelReaderFactory.CreateReader(stream);
            var rows = new List<string>();
            while (reader.Read())
                rows.Add(string.Join("\t", Enumerable.Range(0, reader.FieldCount).Select(i => ExcelTable.Text(reader.GetValue(i)))));
            return string.Join("\n", rows);
        }

        /// <summary>
        /// The range the user picks in the running Excel, or null when Excel does not run or the pick is cancelled.
        /// </summary>
        public static ExcelTable GetRange(string prompt, string title)
        {
            dynamic xl;
            try
            {
                xl = BlockTable_to_Excel.Marshal2.GetActiveObject(ExportExcelResultExts._xlClassId);
            }
            catch
            {
                return null;
            }
            object picked = xl.InputBox(prompt, title, Type: 8);
            return picked is bool ? null : new ExcelTable(((dynamic)picked).Value);
        }
    }

    /// <summary>The values of a picked range (a 1-based array, or one value).</summary>
    internal class ExcelTable
    {
        private readonly object values;
        public ExcelTable(object values) => this.values = values;

        /// <summary>
        /// One row per line, cells joined by tabs; the row number goes first when the calculation reads an STT column.
        /// </summary>
        public string GetItems()
        {
            var array = values as object[,] ?? new object[,] { { values } };
            var rows = new List<string>();
            for (int r = array.GetLowerBound(0); r <= array.GetUpperBound(0); r++)
            {
                var cells = Enumerable.Range(array.GetLowerBound(1), array.GetLength(1)).Select(c => Text(array[r, c]));
                rows.Add((CutPlankExts.includeSTT ? (rows.Count + 1) + "\t" : "") + string.Join("\t", cells));
            }
            return string.Join("\n", rows);
        }

        /// <summary>A cell as text on one line.</summary>
        public static string Text(object value) => (value?.ToString() ?? "").Replace("\r", "").Replace('\n', ' ');
    }
}
