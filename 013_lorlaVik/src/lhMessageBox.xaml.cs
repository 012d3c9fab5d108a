using System.Windows;

namespace lorlaVik
{
    /// <summary>
    /// The dialog behind MSG.Show: a title bar, the message and up to three buttons, whose click
    /// handlers (set by MSG) put their caption in ButtonClicked and close the window.
    /// </summary>
    public partial class lhMessageBox : Window
    {
        public string ButtonClicked { get; set; } = "";
        public lhMessageBox()
        {
            InitializeComponent();
        }
    }
}
