/*
 * A search text box whose clear button shows only while there is text. Clearing the text fires
 * TextChanged, which hides the button again.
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

		private void Button_Click(object sender, RoutedEventArgs e)
		{
			tbSearch.Text = "";
		}
		private void tbSearch_TextChanged(object sender, TextChangedEventArgs e)
		{
			cbClear.Visibility = tbSearch.Text == "" ? Visibility.Hidden : Visibility.Visible;
		}
	}
}
