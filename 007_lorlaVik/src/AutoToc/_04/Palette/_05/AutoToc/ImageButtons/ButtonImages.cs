using System.Windows;
using System.Windows.Controls;

namespace AutoToc._04.Palette._05.AutoToc.ImageButtons
{
    /// <summary>
    /// Interaction logic for ButtonImages.xaml
    /// </summary>
    public partial class ButtonImages : ResourceDictionary
    {
	}
}
