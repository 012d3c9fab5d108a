/*
 * A titled container; the constructor exposes its content grid, splitter and title label, and
 * binds the control to itself.
 */
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    /// <summary>
    /// lhProperty.xaml에 대한 상호 작용 논리
    /// </summary>
    public partial class lhProperty
    {
        public GridSplitter Splitter { get; set; }
        public Grid Contents { get; set; }
        public Grid GR { get; set; }
        public string Title { get; set; }
        public string ShortCut { get; set; }

        /// <summary>
        /// The constructor replaces this label with the XAML one, so the new Label created here is
        /// discarded.
        /// </summary>
        public Label LbTitle = new Label();
        public lhProperty()
        {
            InitializeComponent();

            Contents = grContent;
            Splitter = _Splitter;
            LbTitle = lbTitle;
            DataContext = this;
        }
    }
}
