using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using lorlaVik.AutoCad;

namespace lorlaVik.Controls
{
    /// <summary>
    /// A drop-down of colours (lhColor items shown by their text): Layers is the list, Layer the
    /// chosen one and OldLayer the one before the last change. Value holds the chosen key.
    /// </summary>
    public class ColorCombobox : lhPropertyBase
    {
        public ComboBox CBList = new ComboBox();
        public lhColor OldLayer;
        private List<lhColor> layers = new List<lhColor>();
        public ColorCombobox()
        {
            Content = CBList;
            CBList.DisplayMemberPath = "Key";
            CBList.SelectionChanged += (s, e) => Value = Layer?.Key ?? "";
        }
        public List<lhColor> Layers
        {
            get => layers;
            set { layers = value ?? new List<lhColor>(); CBList.ItemsSource = layers; }
        }
        public lhColor Layer
        {
            get => CBList.SelectedItem as lhColor;
            set { if (value != null && !layers.Contains(value)) Layers = layers.Concat(new[] { value }).ToList(); CBList.SelectedItem = value; }
        }
        /// <summary>Selects color, adding it to the list when no item has its key.</summary>
        public void TrySetColor(lhColor color)
        {
            if (color == null) return;
            var same = layers.FirstOrDefault(x => x.Key == color.Key);
            Layer = same ?? color;
        }
        /// <summary>Fills the list from colour strings and selects value.</summary>
        public void TrySetColor(string value, IEnumerable<string> colors)
        {
            Layers = (colors ?? new string[0]).Where(x => x != "").Select(x => new lhColor(x)).ToList();
            if (value != null && value.Length >= 2) TrySetColor(new lhColor(value));
        }
    }
}
