using System.ComponentModel;
using jalviRen.Extensions;
using lorlaVik;
using Xunit;

namespace CsTests.P012
{
    public class JalviRenExtensionsTests
    {
        const string Key = @"MIVELIA\BR\Tests018";

        class Options : lhINotifyPropertyChanged
        {
            public Options() : base(Key) { }
            double width = 200;
            bool snap = true;
            public double Width { get => width; set => SetField(ref width, value, nameof(Width)); }
            public bool Snap { get => snap; set => SetField(ref snap, value, nameof(Snap)); }
        }

        [Fact]
        public void ChangedSettingsAreSavedAndLoadedBackUnderTheirPath()
        {
            new ModifyRegistry(Key).DeleteSubKeyTree();
            var o = new Options();
            o.PropertyChanged += (s, e) => { };
            o.Width = 350;
            o.Snap = false;

            var again = new Options();
            Assert.Equal(350, again.Width);
            Assert.False(again.Snap);
            Assert.Equal("No", new ModifyRegistry(Key).Readobject("Snap"));
        }

        [Fact]
        public void WithoutAListenerNothingIsSaved()
        {
            new ModifyRegistry(Key).DeleteSubKeyTree();
            var o = new Options();
            o.Width = 999;
            Assert.Equal(200, new Options().Width);
        }
    }
}
