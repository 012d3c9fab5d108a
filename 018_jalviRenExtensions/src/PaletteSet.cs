using System.Windows.Controls;

namespace jalviRen.Extensions
{
    /// <summary>
    /// Tab strip of Palette pages (used by GridLevelsWPF as ext:PaletteSet).
    /// </summary>
    public class PaletteSet : TabControl
    {
    }

    /// <summary>
    /// One page of a PaletteSet.
    /// </summary>
    public class Palette : TabItem
    {
    }
}
