using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BlockTable_to_Excel;
using CutSteelResultReporter;
using Xunit;

namespace CsTests.P005
{
    /// <summary>
    /// The jobs of the CutResultWPF window, run through the methods its handlers call (WPF does not run here).
    /// </summary>
    [Collection("CutSteel")]
    public class CutSteelTests
    {
        // STT, mark, diameter, length, count: the rows the window hands to calculate_planks.
        internal const string Bars = "1\tA\t20\t5000\t4\n2\tB\t20\t3000\t4\n3\tC\t16\t25000\t1\n4\tD\t16\t2000\t3";

        internal static CutResult Cut(string rows, double largerPercent = 5, double percent = 0, double percentInc = 0,
            double noiThepD = 30, double luukho = 500, double saw = 0, int times = 1)
        {
            CutPlankExts.Attempted = new List<CutResult>();
            return CutPlankExts.calculate_planks(rows, largerPercent, percent, percentInc, noiThepD, luukho, saw, 11700, times);
        }

        internal static string Layout(CutResult r) =>
            string.Join(" | ", r.Planks.Select(p => p + ": " + string.Join(" + ", p.Cuts)));

        [Fact]
        public void ReadsTheBarRows()
        {
            Cut("STT\tSỐ HIỆU\tĐK\tCHIỀU DÀI\tSỐ LƯỢNG\n1\tA\t20\t6000\t4\n2\t\t20\t3000\t4\n3\tB\t16\tx\t2\n4\tC\t12", percent: 5);

            var bar = Assert.Single(CutPlankExts.inputDatas);
            Assert.Equal(("A", 20d, 4, 6000d, 5700d), (bar.Name, bar.diameter, bar.count, bar.realLength, bar.plankLength));
        }

        [Fact]
        public void CutsTheBarsIntoStockLengths()
        {
            var r = Cut(Bars);

            Assert.Equal("[T1.x] 2 x 11700: [A] 2 x 5000 + [T1.LK] 2 x 1700"
                + " | [T2.x] 1 x 11700: [B] 3 x 3000 + [C] 1 x 2560 + [T2.x.W] 1 x 140"
                + " | [T3.x] 1 x 11700: [B] 1 x 3000 + [D] 3 x 2000 + [T3.LK] 1 x 2700"
                + " | [C.F] 2 x 11700: [C.F] 1 x 11700", Layout(r));
            Assert.Equal(0.345, r.WastedWeight);
        }

        [Fact]
        public void ListsTheResult()
        {
            var r = Cut(Bars);

            // What WriteResult shows: bars per diameter, thickest first, and their weight.
            Assert.Equal(new[] { 20d, 20, 20, 16 }, r.Planks.Select(p => p.diameter));
            Assert.Equal(new[] { 4, 2 }, r.Planks.GroupBy(p => p.diameter).Select(g => g.Sum(p => p.TotalCount)));
            Assert.Equal(4 * 28.854 + 2 * 18.467, r.Planks.Sum(x => x.TotalCount * x.GetWeight(-1)), 3);
            Assert.Equal(20, r.Planks.SelectMany(p => p.Cuts).First(c => c.Name == "C").realDiameter);
        }

        [Fact]
        public void ExportsTheResultToExcel()
        {
            var r = Cut(Bars);
            r.ExportToExcel(11700, 30);

            var rows = ExcelRows();
            Assert.StartsWith("BẢNG CẮT THÉP (thanh 11700 mm, nối 30D)", rows[0]);
            Assert.Equal("1\tT1.x\t20\t11700\t2\t[A] 2 x 5000 + [T1.LK] 2 x 1700\t0", rows[2]);
            Assert.Equal("4\tC.F\t16\t11700\t2\t[C.F] 1 x 11700\t0", rows[5]);
            Assert.Equal("\tHAO PHÍ (kg)\t\t\t\t\t0.345", rows[6]);
        }

        [Fact]
        public void ExportsTheSampleAndReadsItBackFromTheFile()
        {
            ExportExcelResultExts.ExportSampleToExcel();
            var file = ((dynamic)Marshal2.GetActiveObject("Excel.Application")).ActiveWorkbook.FullName;

            var datas = ImportExcelDatas.GetDatasFromFile(file);
            Cut(datas);

            Assert.Equal("1 25 8200 6|2 25 3400 6|3 20 5600 12|4 20 25000 2|5 16 2900 20|6 12 1500 30",
                string.Join("|", CutPlankExts.inputDatas.Select(p => $"{p.Name} {p.diameter} {p.realLength} {p.count}")));
        }

        [Fact]
        public void ImportsTheRangeTheUserPicks()
        {
            ExportExcelResultExts.ExportSampleToExcel();
            var table = Answer("B3:E4", () => ImportExcelDatas.GetRange("pick", "CutSteelResultReporter"));

            Assert.Equal("1\t1\t25\t8200\t6\n2\t2\t25\t3400\t6", table.GetItems());
            Assert.Null(Answer("", () => ImportExcelDatas.GetRange("pick", "CutSteelResultReporter")));
        }

        internal static T Answer<T>(string line, Func<T> ask)
        {
            var stdin = Console.In;
            Console.SetIn(new StringReader(line + "\n"));
            try { return ask(); }
            finally { Console.SetIn(stdin); }
        }

        /// <summary>The rows of the workbook the last export showed, read back from its file.</summary>
        internal static string[] ExcelRows()
        {
            dynamic xl = Marshal2.GetActiveObject("Excel.Application");
            return ImportExcelDatas.GetDatasFromFile(xl.ActiveWorkbook.FullName).Split('\n');
        }
    }
}
