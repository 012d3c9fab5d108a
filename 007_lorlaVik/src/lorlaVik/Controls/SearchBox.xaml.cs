using System.Windows.Controls;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Lógica de interacción para SearchBox.xaml
    /// </summary>
    public partial class SearchBox : UserControl
    {
        /// <summary>
        /// Builds the control from SearchBox.xaml.
        /// </summary>
        public SearchBox()
        {
            this.InitializeComponent();
        }
    }
}
