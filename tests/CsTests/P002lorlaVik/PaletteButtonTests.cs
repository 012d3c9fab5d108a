using System.Reflection;
using cmdUtils = lorlaVik.AutoCad.cmdUtils;
using Xunit;

namespace CsTests.P002lorlaVik
{
    /// <summary>
    /// What a palette button queues when AssignCMDAsync has joined it by its name (the click itself is WPF, which
    /// does not run under Mono): the name without its cb_ and cmd marks, after "_.".
    /// </summary>
    public class PaletteButtonTests
    {
        static string Sent(string name) =>
            (string)typeof(cmdUtils).GetMethod("CMDShortenName", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { name });

        [Fact]
        public void AButtonSendsTheCommandItsNameSays()
        {
            // PrireTia's beamrecognize.xaml and AutoToc's AutoTOC.xaml.
            Assert.Equal("_.BR1", Sent("cb_BR1cmd"));
            Assert.Equal("_.BRTMake3d", Sent("cb_BRTMake3dcmd"));
            Assert.Equal("_.BRTCheck", Sent("cb_BRTCheckcmd"));
            Assert.Equal("_.ATPT", Sent("cb_ATPTcmd"));
            Assert.Equal("_.Regen", Sent("Regencmd"));
        }
    }
}
