using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;

namespace lorlaVik.WPFs
{
    public static class DataGridExtensions
    {
        /// <summary>The selected rows' items that are a T.</summary>
        public static List<T> GetSelected<T>(this DataGrid grid) => grid.SelectedItems.OfType<T>().ToList();
    }
}
