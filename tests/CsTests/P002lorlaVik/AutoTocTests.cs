using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AutoToc;
using Xunit;

namespace CsTests.P002lorlaVik
{
    /// <summary>The drawing list (AutoToc): its definitions kept in the registry (ATSV, ATRS, GKMARKUP).</summary>
    public class AutoTocTests
    {
        static string NewProfile() => "P002 " + Guid.NewGuid().ToString("N");

        [Fact]
        public void AResetProfileGivesTheSampleDefinitions()
        {
            string name = NewProfile();
            // ATRS saves the profile with no regions.
            new WDSave { Name = name, WDS = new List<WDRegion>() }.SaveRegistry(name);

            var back = WDSave.GetFromRegistry(name);

            Assert.NotEmpty(back.WDS);
            Assert.Single(back.WDS, x => x.IsMain);
            Assert.All(back.WDS, x => Assert.False(string.IsNullOrEmpty(x.Id)));
        }

        [Fact]
        public void BrokenStoredDefinitionsAlsoGiveTheSamples()
        {
            string name = NewProfile();
            lorlaVik.Regs.Set(WDSave.kpath, lorlaVik.StringExtensions.RemoveUnicode(name), "{ not json");

            var back = WDSave.GetFromRegistry(name);

            Assert.NotEmpty(back.WDS);
        }

        static BlockToPlot Sheet(double x, double y)
            => new BlockToPlot { Extents3d = new Extents3d(new Point3d(x, y, 0), new Point3d(x + 420, y + 297, 0)) };

        [Fact]
        public void ARowTakesInFramesReachedThroughItsWidenedBand()
        {
            lorlaVik.Regs.Set(Defs.kpath, "SortMode", Defs.SortPlotOrderName[Defs.SortPlotOrderType.Row]);
            // The third frame is in the band only once the second one has widened it.
            var a = Sheet(0, 0); var b = Sheet(500, 150); var c = Sheet(1000, 300);

            var sorted = new List<BlockToPlot> { c, b, a }.SortPlotOrder("", true);

            Assert.Equal(new[] { a, b, c }, sorted);
        }
    }
}
