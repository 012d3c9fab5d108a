using lorlaVik.Controls;
using System.Windows;
using System.Windows.Controls;

using System.Windows.Media.Animation;

namespace PrireTia
{
    /// <summary>
    /// BRStyles.xaml에 대한 상호 작용 논리
    /// </summary>
    public partial class BRStyles : Window
    {
        public BRStyles()
        {
            // Named controls from the XAML stay null until this call.
            InitializeComponent();
        }
    }
}
