using lorlaVik.AutoCad.Dim;
using System.CodeDom.Compiler;
using System.Windows.Controls;
using System.Windows.Markup;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Wrapper control to manage property to a json file
    /// </summary>
    public partial class lhProperty : lhPropertyBase
    {
        public GridSplitter Splitter { get; set; }
        public Grid Contents { get; set; }

        /// <summary>
        /// "Title" must be a marked in json both
        /// </summary>
        public string Title
        {
            // The title is kept in BTN's content.
            get => BTN.Content + ""; set
            {
                BTN.Content = value;
            }
        }

        /// <summary>
        /// "ShorCutTitle" must be a marked in json first
        /// </summary>
        public string ShortCut
        {
            // Uses the same tooltip store as Value, so setting ShortCut also changes Value.
            get => lbTitle.ToolTip + ""; set
            {
                lbTitle.ToolTip = value;
            }
        }
    }
}
