using System;
using System.Collections.Generic;
using AutoToc;
using Xunit;

namespace CsTests.P015lorlaVik
{
    /// <summary>The drawing list (AutoToc): its definitions kept in the registry (ATSV, ATRS, GKMARKUP).</summary>
    public class AutoTocTests
    {
        static string NewProfile() => "P015 " + Guid.NewGuid().ToString("N");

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
