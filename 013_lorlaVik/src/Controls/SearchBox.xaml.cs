/*
 * A search text box whose clear button is visible only while the box holds text; clicking it
 * empties the box.
 */
using System.Windows;
using System.Windows.Controls;
namespace lorlaVik.Controls
{
    /// <summary>
    /// Interaction logic for SearchBox.xaml
    /// </summary>
    public partial class SearchBox : UserControl
    {
        public SearchBox()
        {
            InitializeComponent();
            cbClear.Visibility = Visibility.Hidden;
        }
        /// <summary>
        /// Emptying the text raises tbSearch_TextChanged, which hides this button again.
        /// </summary>
        private void Button_Click(object sender, RoutedEventArgs e)
        {
            tbSearch.Text = "";
        }

        private void tbSearch_TextChanged(object sender, TextChangedEventArgs e)
        {
            cbClear.Visibility = (tbSearch.Text == "") ? Visibility.Hidden : Visibility.Visible;
        }
    }
}
