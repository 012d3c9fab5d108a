/*
 * An Expander that loads its markup and binds to itself, exposing a StrokeOpacity value.
 */
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    public partial class ThinExpander : Expander
    {
        public int StrokeOpacity { get; set; }
        public ThinExpander()
        {
            InitializeComponent();
            DataContext = this;
        }
    }
}
