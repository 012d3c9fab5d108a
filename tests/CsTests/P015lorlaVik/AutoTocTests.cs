using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AutoToc;
using Xunit;

namespace CsTests.P015lorlaVik
{
    /// <summary>The drawing list (AutoToc): its definitions kept in the registry (ATSV, ATRS, GKMARKUP).</summary>
    public class AutoTocTests
    {
        static string NewProfile() => "P015 " + Guid.NewGuid().ToString("N");

        [Fact]
        public void SavedDefinitionsComeBackFromTheRegistry()
        {
            string name = NewProfile();
            var saved = new WDSave
            {
                Name = name,
                WDS = new List<WDRegion>
                {
                    new WDRegion { Name = "Số hiệu", Tag = "SO_HIEU", IsMain = true, Alignment = "C" },
                    new WDRegion { Name = "Tên bản vẽ", Extents3d = new Extents3d(new Point3d(300, 5, 0), new Point3d(410, 20, 0)) },
                },
            };
            saved.SaveRegistry(name);

            var back = WDSave.GetFromRegistry(name);

            Assert.Equal(new[] { "Số hiệu", "Tên bản vẽ" }, back.WDS.Select(x => x.Name));
            Assert.True(back.WDS[0].IsMain);
            Assert.Equal("SO_HIEU", back.WDS[0].Tag);
            Assert.Equal(new Point3d(300, 5, 0), back.WDS[1].Extents3d.MinPoint);
            Assert.Equal(new Point3d(410, 20, 0), back.WDS[1].Extents3d.MaxPoint);
            // A region saved without alignment reads back as "A".
            Assert.Equal("A", back.WDS[1].Alignment);
        }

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
    }
}
