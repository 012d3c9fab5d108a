using CutSteelResultReporter.Properties;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Brush = System.Windows.Media.Brush;
using Brushes = System.Windows.Media.Brushes;
using ColorConverter = System.Windows.Media.ColorConverter;
using Control = System.Windows.Controls.Control;
using SelectionMode = System.Windows.Controls.SelectionMode;

namespace CutSteelResultReporter
{
    /// <summary>
    /// Extension helpers and shared brushes for the cutting-result screens.
    /// </summary>
    public static class PlankExts
    {
        /// <summary>
        /// Shared instances: setting Color on one recolours every element that uses it. They are
        /// not frozen, so they belong to the thread that first touches this class. The leading FF
        /// in each hex value is full opacity.
        /// </summary>
        public static SolidColorBrush ColorTitleBackground = (SolidColorBrush)new BrushConverter().ConvertFrom("#FF2E3440");
        public static SolidColorBrush ColorBackground = (SolidColorBrush)new BrushConverter().ConvertFrom("#FF3B4453");
        public static SolidColorBrush ColorForeground = (SolidColorBrush)new BrushConverter().ConvertFrom("#FF89CBFA");
        public static SolidColorBrush ColorForegroundGrey = (SolidColorBrush)new BrushConverter().ConvertFrom("#FFD9DBDD");

        /// <summary>
        /// Same colour as ColorForegroundGrey, because hex case does not matter, but it is a
        /// separate brush object.
        /// </summary>
        public static SolidColorBrush PropertyTitle = (SolidColorBrush)new BrushConverter().ConvertFrom("#FFd9dbdd");
        public static SolidColorBrush PropertyValueEditable = (SolidColorBrush)new BrushConverter().ConvertFrom("#fff5f5f5");
        public static SolidColorBrush PropertyValueUnEditable = (SolidColorBrush)new BrushConverter().ConvertFrom("#FF989da4");

        /// <summary>
        /// Returns the text between the first '[' and the first ']', e.g. "[B12] 3x" gives "B12".
        /// Returns empty if either bracket is missing. A null label throws.
        /// </summary>
        public static string GetName(this string bt)
        {
            var re = "";
            if (bt.Contains("[") && bt.Contains("]"))
            {
                // Expects the first '[' to come before the first ']'.
                re = bt.Substring(bt.IndexOf("[") + 1, bt.IndexOf("]") - bt.IndexOf("[") - 1);
            }
            return re;
        }
        /// <summary>
        /// Returns the trimmed text between the first ']' and the first lowercase 'x', e.g. "[B12]
        /// 3 x 6000" gives "3". The result stays a string, so the caller must parse it.
        /// </summary>
        public static string GetCount(this string bt)
        {
            var re = "";
            if (bt.Contains("]") && bt.Contains("x"))
            {
                // Only the first 'x' in the whole label counts. If it lies before the first ']',
                // the result is empty.
                if (bt.IndexOf("x") - bt.IndexOf("]") > 0)
                    re = bt.Substring(bt.IndexOf("]") + 1, bt.IndexOf("x") - bt.IndexOf("]") - 1).Trim();
            }
            return re;
        }

#if false // a repeat of 005's CutPlankExts.Eq, which the build takes
        /// <summary>
        /// Strictly less than the tolerance. With 0.001, 2.0 and 2.0005 are equal but 2.0 and 2.002
        /// are not. NaN on either side always gives false.
        /// </summary>
        public static bool Eq(this double a, double b, double tolerance = 0.001)
        {
            return Math.Abs(a - b) < tolerance;
        }
#endif
        /// <summary>
        /// Fills the list box with planks and allows Shift/Ctrl multi-selection.
        /// </summary>
        public static void Load(this System.Windows.Controls.ListBox lb, List<Plank> rus, Window parent)
        {
            lb.SelectionMode = SelectionMode.Extended;
            // List<T> raises no change notifications, so planks added or removed after this call
            // are not shown until the view is refreshed.
            lb.ItemsSource = rus;

            var styleMain = new Style(typeof(ListBoxItem))
            {
                Triggers =
                {
                    new DataTrigger()
                    {
                        Value = true,
                        Binding = new System.Windows.Data.Binding("{Binding RelativeSource={RelativeSource Mode=FindAncestor, AncestorType={x:Type RegisterUser}}, Path=IsSelected}"),
                        Setters = { new Setter(Control.ForegroundProperty, Brushes.Green) }
                    }
                }
            };


            var template1 = TemplateGenerator.CreateDataTemplate(() =>
                {
                    var panel = new Grid { Background = ColorBackground };
                    panel.RowDefinitions.Add(new RowDefinition { Height = new GridLength(25, GridUnitType.Pixel) });
                    panel.RowDefinitions.Add(new RowDefinition { Height = new GridLength(25, GridUnitType.Pixel) });
                    // For Auto columns the number has no effect, because the column sizes to its
                    // content. Only the Pixel widths are fixed.
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(30, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(30, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(50, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(60, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(50, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(60, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(50, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(60, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(50, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(60, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(5, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(70, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(70, GridUnitType.Pixel) });

                    var txt1 = new TextBlock { Text = "ID: " };
                    Grid.SetColumn(txt1, 0);
                    panel.Children.Add(txt1);


                    txt1 = new TextBlock();
                    txt1.SetBinding(TextBlock.TextProperty, "Name");
                    // The name sits in a 30-pixel column, so longer names wrap instead of widening
                    // it. Lines past the 25-pixel row are cut off.
                    txt1.TextWrapping = TextWrapping.Wrap;
                    Grid.SetColumn(txt1, 1);
                    panel.Children.Add(txt1);

                    return panel;
                });

            // Per-plank layout. Row 0 holds label/value pairs for name, diameter, length, count
            // and waste. Row 1 holds a nested list.
            var template = TemplateGenerator.CreateDataTemplate(() =>
                {
                    var panel = new Grid { Background = ColorBackground };
                    panel.RowDefinitions.Add(new RowDefinition { Height = new GridLength(25, GridUnitType.Pixel) });
                    // Row 1 is taller because it holds the nested list.
                    panel.RowDefinitions.Add(new RowDefinition { Height = new GridLength(50, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(30, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(30, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(50, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(60, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(50, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(60, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(50, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(60, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(50, GridUnitType.Auto) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(60, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(5, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(70, GridUnitType.Pixel) });
                    panel.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(70, GridUnitType.Pixel) });


                    var txt1 = new TextBlock { Text = "ID: " };
                    Grid.SetColumn(txt1, 0);
                    panel.Children.Add(txt1);


                    txt1 = new TextBlock();
                    txt1.SetBinding(TextBlock.TextProperty, "Name");
                    txt1.TextWrapping = TextWrapping.Wrap;
                    Grid.SetColumn(txt1, 1);
                    panel.Children.Add(txt1);


                    txt1 = new TextBlock { Text = "Dia: " };
                    Grid.SetColumn(txt1, 2);
                    panel.Children.Add(txt1);


                    txt1 = new TextBlock();
                    txt1.SetBinding(TextBlock.TextProperty, "diameter");
                    Grid.SetColumn(txt1, 3);
                    panel.Children.Add(txt1);


                    txt1 = new TextBlock { Text = " Length: " };
                    Grid.SetColumn(txt1, 4);
                    panel.Children.Add(txt1);

                    txt1 = new TextBlock();
                    txt1.SetBinding(TextBlock.TextProperty, "plankLength");
                    txt1.FontWeight = FontWeights.Bold;
                    txt1.Foreground = Brushes.DodgerBlue;
                    Grid.SetColumn(txt1, 5);
                    panel.Children.Add(txt1);

                    txt1 = new TextBlock { Text = "Count: " };
                    Grid.SetColumn(txt1, 6);
                    panel.Children.Add(txt1);

                    txt1 = new TextBlock();
                    txt1.SetBinding(TextBlock.TextProperty, "count");
                    Grid.SetColumn(txt1, 7);
                    panel.Children.Add(txt1);


                    txt1 = new TextBlock { Text = "Wasted: " };
                    Grid.SetColumn(txt1, 8);
                    panel.Children.Add(txt1);

                    txt1 = new TextBlock();
                    txt1.SetBinding(TextBlock.TextProperty, "wasted");
                    Grid.SetColumn(txt1, 9);
                    panel.Children.Add(txt1);


                    var actionList = new System.Windows.Controls.ListBox();
                    actionList.SetBinding(FrameworkElement.DataContextProperty, new System.Windows.Data.Binding());
                    actionList.SetBinding(System.Windows.Controls.ItemsControl.ItemsSourceProperty, "Cuts");
                    actionList.ItemTemplate = template1;

                    // Starting at column 1 with a span of 10 covers columns 1 to 10. This keeps
                    // the list under the values and leaves the "ID: " column clear.
                    Grid.SetColumn(actionList,1);
                    Grid.SetRow(actionList, 1);
                    Grid.SetColumnSpan(actionList, 10);
                    actionList.Background = ColorBackground;
                    panel.Children.Add(actionList);


                    return panel;
                });
            template.Triggers.Add(
                    new DataTrigger()
                    {
                        Value = true,
                        Binding = new System.Windows.Data.Binding("{Binding RelativeSource={RelativeSource Mode=FindAncestor, AncestorType={x:Type ListBoxItem}}, Path=IsSelected}"),
                        Setters = { new Setter(Control.ForegroundProperty, Brushes.Green) }
                    });

            lb.ItemTemplate = template;
            lb.DataContext = lb;
        }
    }
}
