using System.Windows.Controls;

namespace CutSteelResultReporter
{
    /// <summary>The dark title and status bar of the window: a rounded border (BD1) around a grid (gbMain).</summary>
    public class DarkStatus : UserControl
    {
        public Border BD1 { get; } = new Border();
        public Grid gbMain { get; } = new Grid();

        public DarkStatus()
        {
            BD1.Background = PlankExts.ColorTitleBackground;
            BD1.Child = gbMain;
            Content = BD1;
        }
    }
}
