/*
 * A titled property row with a content grid and splitter. Its DataContext is itself, so XAML can
 * bind Title and ShortCut.
 */
using System.Windows;
using System.Windows.Controls;
namespace lorlaVik.Controls
{
	/// <summary>
	/// Interaction logic for lhProperty.xaml
	/// </summary>
	public partial class lhProperty : lhPropertyBase
	{
		public GridSplitter Splitter { get; set; }
		public Grid Contents { get; set; }
		public string Title { get; set; }
		public string ShortCut { get; set; }
		public lhProperty()
		{
			InitializeComponent();
			Contents = grContent;
			Splitter = _Splitter;
			DataContext = this;
		}
	}
}
