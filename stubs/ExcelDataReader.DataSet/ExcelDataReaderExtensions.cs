// Plain stand-in for the ExcelDataReader.DataSet package, which no registry here serves: the members 012 GalleRia
// (ThuVien.ReadExcel_API) and vallavan (ReadXlsxFiles) call. Each sheet becomes one DataTable named as the sheet.
// CutSteelquameLin also embeds and loads this assembly beside ExcelDataReader (CutResultWPF.Window_Loaded).
using System;
using System.Data;

namespace ExcelDataReader
{
    public class ExcelDataSetConfiguration
    {
        public Func<IExcelDataReader, ExcelDataTableConfiguration> ConfigureDataTable { get; set; }
    }

    public class ExcelDataTableConfiguration
    {
        public bool UseHeaderRow { get; set; }
    }

    public static class ExcelDataReaderExtensions
    {
        public static DataSet AsDataSet(this IExcelDataReader reader, ExcelDataSetConfiguration configuration = null)
        {
            var ds = new DataSet();
            do
            {
                var header = configuration?.ConfigureDataTable?.Invoke(reader)?.UseHeaderRow == true;
                var table = new DataTable(reader.Name);
                bool first = true;
                while (reader.Read())
                {
                    if (first)
                    {
                        for (int i = 0; i < reader.FieldCount; i++)
                        {
                            var name = header ? Convert.ToString(reader.GetValue(i)) : "";
                            table.Columns.Add(string.IsNullOrEmpty(name) || table.Columns.Contains(name) ? "Column" + i : name, typeof(object));
                        }
                        first = false;
                        if (header) continue;
                    }
                    var row = table.NewRow();
                    for (int i = 0; i < reader.FieldCount && i < table.Columns.Count; i++) row[i] = reader.GetValue(i) ?? DBNull.Value;
                    table.Rows.Add(row);
                }
                ds.Tables.Add(table);
            } while (reader.NextResult());
            return ds;
        }
    }
}
