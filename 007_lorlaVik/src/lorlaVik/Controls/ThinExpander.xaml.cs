using System.Windows.Controls;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Lógica de interacción para ThinExpander.xaml
    /// </summary>
    public partial class ThinExpander : Expander
    {
        /// <summary>
        /// Opacity value kept for the expander's outline.
        /// </summary>
        public int StrokeOpacity { get; set; }
    }
}
