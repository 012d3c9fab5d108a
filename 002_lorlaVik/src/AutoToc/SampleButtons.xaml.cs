/*
 * Declares a WPF user control class whose constructor has an empty body.
 */
using System.Windows.Controls;

namespace AutoToc;

public partial class SampleButtons : UserControl
{
    public SampleButtons()
    {
    }
}
