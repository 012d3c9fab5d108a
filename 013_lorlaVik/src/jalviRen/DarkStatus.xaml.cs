/*
 * Code-behind for a WPF status bar control. The constructor copies the named XAML labels and grid
 * into public fields and properties and makes the control its own DataContext. The layout then
 * reacts to IncludesLanguages: when it is false, the Loaded handler collapses the language label
 * and both language buttons to zero width. When it is true, the resize handler collapses only the
 * label once the control is narrower than 200. HideExtraRow collapses the first or last grid row
 * on request.
 */
using Autodesk.AutoCAD.Runtime;
using lorlaVik.AutoCad;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;
using ComboBox = System.Windows.Controls.ComboBox;
using DialogResult = System.Windows.Forms.DialogResult;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Interaction logic for DarkStatus.xaml
    /// </summary>
    public partial class DarkStatus : UserControl
    {
        public string Toc { get; set; }
        public string TextString { get; set; }
        public string ShortCut { get; set; }
        public string Extra { get; set; }
        public Grid GMain { get; set; }
        public bool ExNotVisibility { get; set; }
        public bool NotMarginExtraRow { get; set; }
        public Visibility ExVisibility { get; set; }
        public Visibility TitleVisibility { get; set; }
        public Visibility ShortCutVisibility { get; set; }

        /// <summary>
        /// This is read in the grid's Loaded and SizeChanged handlers, so it has to be set before
        /// the grid loads to hide the language parts.
        /// </summary>
        public bool IncludesLanguages { get; set; } = false;

        public Label lbToc = null;
        public Label lbStatus = null;
        public Label lbShortCut = null;
        public Label lbExtra = null;
        public DarkStatus()
        {
            InitializeComponent();
            // In the designer, the constructor returns before the aliases and DataContext are set,
            // so those fields stay null there.
            if (System.ComponentModel.DesignerProperties.GetIsInDesignMode(this)) return;
            GMain = this.gbMain;
            this.lbToc = this.mlbToc;
            this.lbStatus = this.mlbStatus;
            this.lbShortCut = this.mlbShortCut;
            this.lbExtra = this.mlbExtra;
            // Bindings that have no explicit source resolve against this control's own properties.
            this.DataContext = this;
        }

        public void HideExtraRow(bool last)
        {
            // Passing true picks the last row and false picks row 0. With three rows, true
            // collapses index 2. A grid without row definitions makes the index lookup throw.
            int inx = last ? gbMain.RowDefinitions.Count - 1 : 0;
            this.gbMain.RowDefinitions[inx].Height = new GridLength(0);
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
        }

        private void Canvas_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {

        }
        private void LanENG_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
        }
        private void LanVIE_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {

        }

        private void gbMain_Loaded(object sender, RoutedEventArgs e)
        {
            if (!IncludesLanguages)
            {
                mlbLan.Width = 0;
                LanVIE.Width = 0;
                LanENG.Width = 0;
            }
        }

        private void gbMain_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (IncludesLanguages)
            {
                // The label is only ever shrunk here; widening the control again does not give it
                // its width back.
                if (ActualWidth < 200)
                    mlbLan.Width = 0;
            }
        }
    }
}
