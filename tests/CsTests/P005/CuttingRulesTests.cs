using System;
using System.Linq;
using CutSteelResultReporter;
using Xunit;
using static CsTests.P005.CutSteelTests;

namespace CsTests.P005
{
    /// <summary>The rules the cutting rests on, and its error paths.</summary>
    [Collection("CutSteel")]
    public class CuttingRulesTests
    {
        [Fact]
        public void LongBarsAreSplitIntoStockPiecesAndARest()
        {
            double n = 0, dL = 0;
            Assert.False(11700d.FindNanddL(11700, 16, 30, ref n, ref dL));
            Assert.True(25000d.FindNanddL(11700, 16, 30, ref n, ref dL));
            Assert.Equal((2d, 2560d), (n, dL));

            // A rest as long as a stock bar becomes one more stock piece.
            Assert.Equal("[E.F] 2 x 11700: [E.F] 1 x 11700", Layout(Cut("1\tE\t16\t22920\t1")));
        }

        [Fact]
        public void ThinnerBarsFillOnlyWithinLargerPercentSizes()
        {
            Assert.True(20d.IsSmallerProperDiameter(16, 5));
            Assert.False(20d.IsSmallerProperDiameter(16, 1));
            Assert.False(21d.IsSmallerProperDiameter(16, 5));
            Assert.False(6d.IsSmallerProperDiameter(6, 5));

            Assert.Equal("[T1.x] 1 x 11700: [A] 2 x 5000 + [T1.LK] 1 x 1700 | [T1.x] 1 x 11700: [D] 1 x 2000 + [T1.LK] 1 x 9700",
                Layout(Cut("1\tA\t20\t5000\t2\n2\tD\t16\t2000\t1", largerPercent: 0)));
        }

        [Fact]
        public void LeftoverLengthensTheCutsBeforeItIsStockOrWaste()
        {
            Assert.Equal("[T1.x] 1 x 11700: [A] 2 x 5500 + [T1.LK] 1 x 700", Layout(Cut("1\tA\t20\t5000\t2", percentInc: 10)));

            var r = Cut("1\tA\t20\t5000\t2", luukho: 2000);
            Assert.Equal("[T1.x] 1 x 11700: [A] 2 x 5000 + [T1.x.W] 1 x 1700", Layout(r));
            Assert.Equal(4.192, r.WastedWeight);
        }

        [Fact]
        public void EachCutGrowsByPercentIncAtMost()
        {
            Assert.Equal("[T1.x] 1 x 11700: [A] 1 x 5500 + [B] 1 x 3300 + [T1.LK] 1 x 2900",
                Layout(Cut("1\tA\t20\t5000\t1\n2\tB\t20\t3000\t1", percentInc: 10)));
        }

        [Fact]
        public void ARowWithoutItsCountIsSkipped()
        {
            Assert.Equal("[T1.x] 1 x 11700: [A] 2 x 5000 + [T1.LK] 1 x 1700", Layout(Cut("1\tA\t20\t5000\t2\n2\tB\t20\t3000")));
        }

        [Fact]
        public void TheSawWidthIsTakenFromEachCut()
        {
            Assert.Equal("[T1.x] 1 x 11700: [A] 2 x 4990 + [T1.LK] 1 x 1700", Layout(Cut("1\tA\t20\t5000\t2", saw: 10)));
        }

        [Fact]
        public void AttemptsAddUpAndTheBestIsKept()
        {
            var first = Cut(Bars, times: 3);
            var again = CutPlankExts.calculate_planks(Bars, 5, 0, 0, 30, 500, 0, 11700, 1);

            Assert.Equal(new[] { 1, 2, 3, 4 }, CutPlankExts.Attempted.Select(a => a.Index));
            Assert.Equal(CutPlankExts.Attempted.Min(a => a.Planks.Count), again.Planks.Count);
        }

        [Fact]
        public void NoBarsGiveAnEmptyResult()
        {
            Assert.Empty(Cut("").Planks);
            Assert.Empty(Cut("1\tA\t20\tabc\t2\n2\tB\t20\t3000\tx").Planks);
        }
    }
}
