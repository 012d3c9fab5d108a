using System.Windows;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Interaction logic for DarkButton.xaml
    /// </summary>
    public partial class DarkButton : Button
    {
        /// <summary>
        /// Style and content come from DarkButton.xaml, which is loaded here.
        /// </summary>
        public DarkButton()
        {
            InitializeComponent();
        }
    }
}
