using System.Linq;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    public static class ComboBoxExtensions
    {
        /// <summary>Fills the list with a few random words, to try a control out.</summary>
        public static void RandomItemSource(this ComboBox cb) => cb.ItemsSource = Enumerable.Range(0, 5).Select(_ => Maths.RandomString(8)).ToList();
    }
}
