/*
 * Defines an Expander subtype that makes itself its own DataContext, so XAML bindings such as
 * StrokeOpacity resolve against the control.
 */
using System.Windows;
using System.Windows.Controls;


namespace lorlaVik.Controls
{
    /// <summary>
    /// ThinExpander.xaml에 대한 상호 작용 논리
    /// </summary>
    public partial class ThinExpander : System.Windows.Controls.Expander
    {
        public int StrokeOpacity { get; set; }
        
        public ThinExpander()
        {
            this.DataContext = this;
        }
    }
}
