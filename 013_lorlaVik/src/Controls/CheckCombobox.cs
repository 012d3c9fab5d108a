using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using lorlaVik.AutoCad.BaseObject;

namespace lorlaVik.Controls
{
    /// <summary>
    /// A drop-down of check boxes over SelectableObject&lt;string&gt; items. Values are the checked
    /// items; Value is them joined with "|", kept in the registry under kpath\kname when both are set.
    /// </summary>
    public class CheckCombobox : lhPropertyBase
    {
        public ComboBox CBList = new ComboBox();
        /// <summary>The separator of the checked items in Value.</summary>
        public string Splitter { get; set; } = "|";
        PickType pickType = PickType.None;
        public CheckCombobox()
        {
            var grid = new Grid();
            grid.ColumnDefinitions.Add(new ColumnDefinition());
            grid.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            grid.Children.Add(CBList);
            Grid.SetColumn(BTN, 1);
            BTN.Visibility = Visibility.Collapsed;
            BTN.MouseLeftButtonUp += (s, e) => { if (pickType == PickType.Textstring) PickText(); };
            grid.Children.Add(BTN);
            Content = grid;
            var check = new FrameworkElementFactory(typeof(CheckBox));
            check.SetBinding(CheckBox.IsCheckedProperty, new Binding("IsSelected") { Mode = BindingMode.TwoWay });
            check.SetBinding(ContentControl.ContentProperty, new Binding("ObjectData"));
            check.AddHandler(CheckBox.ClickEvent, new RoutedEventHandler((s, e) => Store()));
            CBList.ItemTemplate = new DataTemplate { VisualTree = check };
        }
        IEnumerable<SelectableObject<string>> Items => (CBList.ItemsSource ?? CBList.Items).OfType<SelectableObject<string>>();
        public List<string> Values => Items.Where(x => x.IsSelected).Select(x => x.ObjectData).ToList();
        void Store()
        {
            Value = string.Join(Splitter, Values);
            CBList.Text = Value;
            if (!string.IsNullOrEmpty(kpath) && !string.IsNullOrEmpty(kname)) Regs.Set(kpath, kname, Value);
        }
        /// <summary>
        /// Checks the items named in the stored value (or in Value when no registry place is set).
        /// </summary>
        public void UpdateValue()
        {
            string v = !string.IsNullOrEmpty(kpath) && !string.IsNullOrEmpty(kname) ? Regs.Get(kpath, kname, Value ?? defaultValue ?? "") : Value ?? "";
            UpdateValue(v.Split(new[] { Splitter }, System.StringSplitOptions.None).ToList(), false);
        }
        /// <summary>Checks the items named in value (joined by Splitter) and stores the result.</summary>
        public void UpdateValue(string value) => UpdateValue((value ?? "").Split(new[] { Splitter }, System.StringSplitOptions.None).ToList());
        /// <summary>
        /// Checks the items named in values (none when null) and, with store, keeps the result in
        /// the registry.
        /// </summary>
        public void UpdateValue(List<string> values, bool store = true)
        {
            foreach (var x in Items) x.IsSelected = values != null && values.Contains(x.ObjectData);
            CBList.Items.Refresh();
            if (store) Store();
            else { Value = string.Join(Splitter, Values); CBList.Text = Value; }
        }
        /// <summary>
        /// Shows the pick button beside the list. With Textstring a pick of a text checks (or adds) its
        /// string; with other types (BaseLevel's Text) the caller's own handler picks.
        /// </summary>
        public void ShowBDist(PickType pt, string label = "", string tooltip = "", string filter = "")
        {
            pickType = pt;
            BTN.Content = label;
            if (tooltip != "") BTN.ToolTip = tooltip;
            BTN.Visibility = Visibility.Visible;
        }
        void PickText()
        {
            string text = lorlaVik.AutoCad.EDs.ED().GetEntity("\nSelect text: ") is var r && r.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK
                ? r.ObjectId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead) switch
                {
                    Autodesk.AutoCAD.DatabaseServices.DBText t => t.TextString,
                    Autodesk.AutoCAD.DatabaseServices.MText m => m.Text,
                    _ => null,
                }
                : null;
            if (string.IsNullOrEmpty(text)) return;
            var items = Items.ToList();
            if (!items.Any(x => x.ObjectData == text)) { items.Add(new SelectableObject<string>(text)); CBList.ItemsSource = items; }
            UpdateValue(Values.Concat(new[] { text }).ToList());
        }
    }
}
