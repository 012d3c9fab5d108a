/*
 * Declares a WPF resource dictionary class whose constructor has an empty body.
 */
using System.Windows;

namespace AutoToc._04.Palette._05.AutoToc.ImageButtons;

public partial class ButtonImages : ResourceDictionary
{
    public ButtonImages()
    {
    }
}
