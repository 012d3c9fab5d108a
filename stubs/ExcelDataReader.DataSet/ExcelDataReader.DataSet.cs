// Plain stand-in for the ExcelDataReader.DataSet package, which no registry here serves. CutSteelquameLin only
// embeds and loads this assembly beside ExcelDataReader (CutResultWPF.Window_Loaded) and calls none of its members,
// so it holds none.
namespace ExcelDataReader
{
}
