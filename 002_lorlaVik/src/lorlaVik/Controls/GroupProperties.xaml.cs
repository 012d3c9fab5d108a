/*
 * A titled group that can be expanded and collapsed, whose XAML parts are exposed as public
 * members so outside code can fill and restyle them. DataContext is the control itself, so XAML
 * bindings read the title, shortcut and visibility properties. AssignExpander ties the expanded
 * state to a stored setting keyed by the control's Name.
 */
using System.Windows;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
	/// <summary>
	/// Interaction logic for GroupProperties.xaml
	/// </summary>
	public partial class GroupProperties : UserControl
	{
		public string Toc { get; set; }
		public string Title { get; set; }
		public string ShortCut { get; set; }
		public string ShortCut1 { get; set; }
		public string ShortCut2 { get; set; }
		public string Extra { get; set; }
		public Label lbToc = null;
		public Label lbTitle = null;
		public Label lbShortCut = null;
		public Label lbShortCut1 = null;
		public Label lbShortCut2 = null;
		public Label lbExtra = null;
		public Grid GR { get; set; }
		public Grid GMain { get; set; }
		public Grid GMain1 { get; set; }
		public ThinExpander EX { get; set; }
		public Grid WR { get; set; }
		public bool ExNotVisibility { get; set; }
		public bool NotMarginExtraRow { get; set; }
		public Visibility ExVisibility { get; set; }
		public Visibility TitleVisibility { get; set; }
		public Visibility ShortCutVisibility { get; set; }
		
		public GroupProperties()
		{
			InitializeComponent();
			GMain = gbMain;
			GMain1 = gbMain1;
			GR = grE0;
			WR = wrMain;
			EX = E0;
			lbToc = mlbToc;
			lbTitle = mlbTitle;
			lbShortCut = mlbShortCut;
			lbShortCut1 = mlbShortCut1;
			lbShortCut2 = mlbShortCut2;
			lbExtra = mlbExtra;
			DataContext = this;
		}
		public void AssignExpander(string kpath)
		{
			// Both handlers are attached before the restore at the end. Setting IsExpanded there
			// can fire them and write the value back.
			E0.Expanded += (s1,e1) =>
			{
				if (kpath != "") Regs.Set(kpath, Name, E0.IsExpanded, RegTFType.YesNo);
			};
			E0.Collapsed += (s1, e1) =>
			{
				if (kpath != "") Regs.Set(kpath, Name, E0.IsExpanded, RegTFType.YesNo);
			};
			// Defaults to expanded when nothing is stored. This read runs even when kpath is
			// empty.
			E0.IsExpanded = Regs.Get(kpath, Name, true, RegTFType.YesNo);
		}
		public void HideExtraRow(bool last)
		{
			// True hides the last row of gbMain by setting its height to 0, and false hides the
			// first.
			gbMain.RowDefinitions[last?
				gbMain.RowDefinitions.Count - 1
				: 0].Height = new GridLength(0);
		}
	}
}
