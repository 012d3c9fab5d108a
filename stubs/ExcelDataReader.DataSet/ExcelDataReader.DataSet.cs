// Plain stand-in for the ExcelDataReader.DataSet package, which no registry here serves: its AsDataSet is in
// Added.PrireTia.cs (012's ThuVien.ReadExcel_API and vallavan's ReadXlsxFiles call it). CutSteelquameLin also embeds
// and loads this assembly beside ExcelDataReader (CutResultWPF.Window_Loaded).
namespace ExcelDataReader
{
}
