/*
 * A header block for a group of settings: table-of-contents text, title, shortcut, extra text,
 * three button labels and an image, with an expander whose open state can be kept in the registry.
 * The constructor copies the XAML elements into public fields and properties and sets DataContext
 * to itself, so the XAML reads these members. AssignExpander uses the control's Name as the
 * registry key, so it needs that Name already set.
 */
using System.Windows;
using System.Windows.Media.Animation;
using System.Windows.Controls;
using Point = System.Windows.Point;

namespace lorlaVik.Controls
{
    /// <summary>
    /// GroupProperties.xaml에 대한 상호 작용 논리
    /// </summary>
    public partial class GroupProperties
    {
        /// <summary>
        /// ImgUri is backed by a dependency property, so bindings see changes made after load.
        /// </summary>
        public static readonly DependencyProperty ImgUriProperty = DependencyProperty.Register("ImgUri", typeof(string), typeof(GroupProperties));

        public string Toc { get; set; }
        public string Title { get; set; }
        public string ShortCut { get; set; }
        public string Extra { get; set; }
        public string BTN1STR { get; set; }
        public string BTN2STR { get; set; }
        public string BTN3STR { get; set; }

        public string ImgUri
        {
            get { return GetValue(ImgUriProperty) as string; }
            set { SetValue(ImgUriProperty, value); }
        }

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

        public Label lbToc = null;
        public Label lbTitle = null;
        public Label lbShortCut = null;
        public Label lbExtra = null;
        public Label lbBTN1 = null;
        public Label lbBTN2 = null;
        public Label lbBTN3 = null;
        public Image IMG = null;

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
            lbExtra = mlbExtra;
            lbBTN1 = mBTN1;
            lbBTN2 = mBTN2;
            lbBTN3 = mBTN3;
            IMG = mImage;

            DataContext = this;
        }

        /// <summary>
        /// Restores the expanded state, defaulting to expanded, and saves it on each expand or
        /// collapse when kpath is non-empty. The handlers are attached before the restore, so a
        /// restore that changes the state saves that value again.
        /// </summary>
        public void AssignExpander(string kpath)
        {
            E0.Expanded += (s1, e1) => { if (kpath != "") Regs.Set<bool>(kpath, Name, E0.IsExpanded, RegTFType.YesNo); };
            E0.Collapsed += (s1, e1) => { if (kpath != "") Regs.Set<bool>(kpath, Name, E0.IsExpanded, RegTFType.YesNo); };
            E0.IsExpanded = Regs.Get<bool>(kpath, Name, true, RegTFType.YesNo);
        }

        public void HideExtraRow(bool last)
        {
            // Collapses either the last or the first row of gbMain to zero height.
            gbMain.RowDefinitions[last ? gbMain.RowDefinitions.Count - 1 : 0].Height = new GridLength(0);
        }
    }
}
