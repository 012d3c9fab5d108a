using System;
using lorlaVik;
using Xunit;

namespace CsTests.P015lorlaVik
{
    /// <summary>The settings every palette and command keeps (lorlaVik.Regs under HKCU\SOFTWARE).</summary>
    public class RegsTests
    {
        static string NewPath() => @"P015\Regs\" + Guid.NewGuid().ToString("N");

        [Fact]
        public void AMissingSettingIsSeededWithItsDefaultInTheAskedStyle()
        {
            string path = NewPath();

            Assert.True(Regs.Get(path, "MultipleSelect", true, RegTFType.YesNo));
            Assert.Equal("Yes", Regs.Get<string>(path, "MultipleSelect", ""));
            Assert.False(Regs.Get(path, "Cinemode", false, RegTFType.N01));
            Assert.Equal(0, Regs.Get(path, "Cinemode", 5));
        }

        [Fact]
        public void AStoredValueThatIsNoNumberGivesTheDefault()
        {
            string path = NewPath();
            Regs.Set(path, "TextHeight", "abc");

            Assert.Equal(2.5, Regs.Get(path, "TextHeight", 2.5));
            Assert.Equal("abc", Regs.Get(path, "TextHeight", ""));
        }
    }
}
