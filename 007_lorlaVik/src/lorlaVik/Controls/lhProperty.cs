using lorlaVik.AutoCad.Dim;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Wrapper control to manage property to a json file
    /// </summary>
    public partial class lhProperty : lhPropertyBase
    {
        #region Public Constructors

        /// <summary>
        /// Builds the control from the lhProperty XAML.
        /// </summary>
        public lhProperty()
        {
            this.InitializeComponent();
        }

        #endregion Public Constructors
    }

}
