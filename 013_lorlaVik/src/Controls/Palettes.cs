/*
 * Builds rows of a two-column property palette on WPF grids, ties each control to a value stored
 * under a key path, and copies values between objects and controls by matching property names. All
 * the GroupProperties and Grid add overloads end in the Grid-based AddProperty<T>. That method
 * appends a row, wraps the requested control in an lhProperty with a title and a splitter, and
 * returns the control typed. The kpath overloads read the stored value first and set kpath on the
 * control afterwards. Column widths are shared static state, saved under one path. ReadUI,
 * UpdateUI, ReadProperty and SetValue convert control text to and from properties.
 */
#region USINGS
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using lorlaVik.AutoCad.BaseObject;
using lorlaVik.WPFs;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Shapes;
using static lorlaVik.Controls.Palettes;
using lorlaVik.AutoCad.BaseObject;
using System.Windows.Markup;
using static System.Net.Mime.MediaTypeNames;
#endregion
namespace lorlaVik.Controls
{
    public static class Palettes
    {
		/// <summary>
		/// One shared PaletteProperties instance, created when the class is first used and exposed
		/// read-only through the property below.
		/// </summary>
		private static PaletteProperties _PaletteProperties = new();
		public static PaletteProperties PaletteProperties => _PaletteProperties;

        #region Add To Grid
        /// <summary>
        /// Yes/No combobox whose default is given as text. It goes through the kpath overload that
        /// takes an explicit list, so with a non-empty kpath the stored answer is looked up with
        /// def passed along.
        /// </summary>
        public static DarkCombobox AddYesNoProperty(this GroupProperties gr, string kpath, string name, string def, string title, string tooltip="", bool ronly=false, bool editable = false)
        {
            return AddProperty<DarkCombobox>(gr, kpath, name, def, title, tooltip, new List<string> { "Yes", "No" }, ronly, editable);
        }
        /// <summary>
        /// Same as the text overload, with true mapped to "Yes" and false to "No" before the
        /// lookup.
        /// </summary>
        public static DarkCombobox AddYesNoProperty(this GroupProperties gr, string kpath, string name, bool def, string title, string tooltip = "", bool ronly = false, bool editable = false)
        {
            return AddProperty<DarkCombobox>(gr, kpath, name, def ? "Yes" : "No", title, tooltip, new List<string> { "Yes", "No" }, ronly, editable);
        }
        /// <summary>
        /// Row-based variant: the stored answer is read here with def passed along and handed to
        /// the row builder as plain text. kpath is set on the control only afterwards, and kname is
        /// not set on this path.
        /// </summary>
        public static DarkCombobox AddYesNoProperty(this GroupProperties gr, int row, string title, string tooltip, string name, string kpath, string def="Yes", bool ronly = false, bool editable = false)
        {
            var cs = AddProperty<DarkCombobox>(gr, row, title, tooltip, name, Regs.Get<string>(kpath, name, def, RegTFType.YesNo), ronly, editable, new[] { "Yes", "No" });
            cs.kpath = kpath;
            return cs;
        }
        /// <summary>
        /// Choices run from min to max inclusive, and def is turned into text the same way, so that
        /// it names one of them.
        /// </summary>
        public static DarkCombobox AddPrecisionProperty(this GroupProperties gr, string kpath, string name, int def, string title, string tooltip, int min=-1, int max=5, bool ronly=false, bool editable=false)
        {
            var lst = new List<string>();
            // Negative steps become powers of ten and the others become zero formatted with that
            // many decimals. The defaults -1..5 give "10", "0", "0.0", "0.00" up to "0.00000",
            // with the decimal separator of the current culture, and def = 2 selects "0.00".
            for (int i = min; i <= max; i++) lst.Add(i < 0 ? Math.Pow(10, Math.Abs(i)).ToString() : 0.0.ToString("N" + i.ToString()));
            return AddProperty<DarkCombobox>(gr, kpath, name, def<0?Math.Pow(10,Math.Abs(def)).ToString(): 0.0.ToString("N" + def.ToString()), title, tooltip, ronly, editable, lst);
        }
        /// <summary>
        /// Adds a row without any registry binding; the choices are copied into an array, so the
        /// row builder sees each item as its own entry.
        /// </summary>
        public static T AddProperty1<T>(this GroupProperties gr, string title, string tooltip, string name, string value, IEnumerable<object> values, bool ronly = false, bool editable = true, int row=-1) where T : DependencyObject
        {
            return AddProperty<T>(gr, row, title, tooltip, name, value, ronly, editable, values.ToArray());
        }
        /// <summary>
        /// Plain button row; the label text becomes the button content.
        /// </summary>
        public static Button AddButton(this GroupProperties gr, string title, string tooltip, string name, string ButtonLabel, bool ronly = false, bool editable = true, int row = -1)=>
            AddProperty<Button>(gr, row, title, tooltip, name, ButtonLabel, ronly, editable);
        public static ButtonProperty AddButtonProperty(this GroupProperties gr, string title, string tooltip, string name, string ButtonLabel, bool ronly = false, bool editable = true, int row=-1) =>
            AddProperty<ButtonProperty>(gr, row, title, tooltip, name, ButtonLabel, ronly, editable);
        /// <summary>
        /// Adds a nested Grid in an auto-height row, for use as a container for further rows rather
        /// than as a property.
        /// </summary>
        public static Grid AddGrid(this GroupProperties gr, string name) =>
            AddProperty<Grid>(gr, -1, "", "", name, "");
        /// <summary>
        /// Library button that opens the given drawing when clicked. The tooltip falls back to
        /// DWGPath, and the control name falls back to the title without unicode, spaces and dots.
        /// The label falls back to the drawing's file name without unicode and spaces.
        /// </summary>
        public static Button AddButtonLibrary(this GroupProperties gr, string title, string DWGPath, string shortcut="", string name="", string tooltip="", bool ronly = false)
        {
            var bt = AddProperty<Button>(gr, -1, title, tooltip=="" ? DWGPath : tooltip, name == "" ? (title.RemoveUnicode().Rem(new[] { " ", "." }).Trim()) : name, shortcut == "" ? System.IO.Path.GetFileName(DWGPath).RemoveUnicode().Rem(new[]{" "}) : shortcut, ronly);
            bt.Click += (s1, e1) => AutoCad.DWGs.Open(DWGPath, true);
            return bt;
        }
        /// <summary>
        /// addCopy is passed in the editable slot; the row builder hands it to the
        /// SelectColorCombobox constructor and always makes the list itself non-editable.
        /// </summary>
        public static SelectColorCombobox AddSelectColor(this GroupProperties gr, string kpath, string name, string value, string title, string tooltip, bool addCopy=false, bool ronly=false) =>
            AddProperty<SelectColorCombobox>(gr, kpath, name, value, title, tooltip, ronly, addCopy);

        #region kpath
        /// <summary>
        /// The first of _values doubles as the default, so an empty list gives a null default; with
        /// an empty kpath the row then shows an empty value.
        /// </summary>
        public static T AddProperty1<T>(this GroupProperties gr, string kpath, string kname, string title, string tooltip="", bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject => AddProperty<T>(gr, kpath,kname, _values.FirstOrDefault(), title, tooltip, ronly, editable, _values);
        /// <summary>
        /// Main registry-bound builder for GroupProperties. It appends the row after the current
        /// last one, so rows appear in call order.
        /// </summary>
        public static T AddProperty<T>(this GroupProperties gr, string kpath, string kname, object def, string title, string tooltip = "", bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {
            // An empty kpath skips the store and uses def as is; otherwise Regs.Get is asked for
            // kname under kpath, with def passed along.
            object value = kpath==""?(def):Regs.Get<object>(kpath, kname, def , RegTFType.YesNo);
            string svalue = value?.ToString() ?? "";
            // For numeric defaults, the value is swapped for the first entry of _values that
            // passes the Eq check against it with 1e-7. The shown text is then spelled like an
            // item of the list rather than as it was stored.
            if (def is double && _values.Any(x => Maths.CDouble(x, 0).Eq(svalue.ToDouble(),1e-7))) value = _values.FirstOrDefault(x => Maths.CDouble(x, 0).Eq(svalue.ToDouble(), 1e-7));
            // The next row index equals the current row count, which is the row the builder is
            // about to create.
            T o = AddProperty<T>(gr, gr.GR.RowDefinitions.Count, title, tooltip, kname, value?.ToString() ?? "", ronly, editable, _values);
            // A TextBoxWithGetDist keeps a second value stored under kname plus "TB1"; it is
            // restored only when that entry exists.
            if (kpath != "" && o is TextBoxWithGetDist tbb && Regs.GetObject(kpath, kname + "TB1") != null)
            {
                tbb.Value1 = Regs.GetObject(kpath, kname + "TB1").ToString();
            }
            ((object)o as lhPropertyBase).Maybe(x => { if (kpath != "") x.kpath = kpath; x.kname = kname.Replace("|", ""); });
            // Only a CheckCombobox bound to both a path and a name gets UpdateValue, after kpath
            // and kname have been set.
            if (o is CheckCombobox cb &&  kpath != "" && kname != "") cb.UpdateValue();
            return o;
        }
        /// <summary>
        /// Variant that takes the choices as one enumerable and an explicit row; row -1 means
        /// append at the end.
        /// </summary>
        public static T AddProperty<T>(this GroupProperties gr, string kpath, string kname, object def, string title, string tooltip, IEnumerable<object> _values, bool ronly = false, bool editable = true, int row=-1) where T : DependencyObject
        {
            object value = kpath == "" ? (def) : Regs.Get<object>(kpath, kname, def, RegTFType.YesNo);
            string svalue = value.ToString();
            if (def is double && _values.Any(x => Maths.CDouble(x, 0).Eq(svalue.ToDouble(), 1e-7))) value = _values.FirstOrDefault(x => Maths.CDouble(x, 0).Eq(svalue.ToDouble(), 1e-7));
            // The enumerable is wrapped in a one-element array, so the row builder unwraps it back
            // into separate items instead of showing the collection's own ToString.
            T o = AddProperty<T>(gr, row, title, tooltip, kname, value.ToString(), ronly, editable, new[] { _values });
            ((object)o as lhPropertyBase).Maybe(x => { if (kpath != "") x.kpath = kpath; x.kname = kname.Replace("|",""); });
            return o;
        }
        /// <summary>
        /// Forwards unchanged to the Grid builder, targeting gr.GR.
        /// </summary>
        public static T AddProperty<T>(this GroupProperties gr, int row, string title, string tooltip, string name, string value, bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject => AddProperty<T>(gr.GR, row, title, tooltip, name, value, ronly, editable, _values);


        #endregion  kpath
        #endregion Add To Grid

        #region Add To Grid
        /// <summary>
        /// The Grid overloads below mirror the GroupProperties ones but act on the grid directly.
        /// </summary>
        public static DarkCombobox AddYesNoProperty(this Grid gr, string kpath, string name, string def, string title, string tooltip = "", bool ronly = false, bool editable = false)
        {
            return AddProperty<DarkCombobox>(gr, kpath, name, def, title, tooltip, new List<string> { "Yes", "No" }, ronly, editable);
        }
        public static DarkCombobox AddYesNoProperty(this Grid gr, string kpath, string name, bool def, string title, string tooltip = "", bool ronly = false, bool editable = false)
        {
            return AddProperty<DarkCombobox>(gr, kpath, name, def ? "Yes" : "No", title, tooltip, new List<string> { "Yes", "No" }, ronly, editable);
        }
        /// <summary>
        /// As in the GroupProperties version, the stored answer is read first and kpath is assigned
        /// after the row exists.
        /// </summary>
        public static DarkCombobox AddYesNoProperty(this Grid gr, int row, string title, string tooltip, string name, string kpath, string def = "Yes", bool ronly = false, bool editable = false)
        {
            var cs = AddProperty<DarkCombobox>(gr, row, title, tooltip, name, Regs.Get<string>(kpath, name, def, RegTFType.YesNo), ronly, editable, new[] { "Yes", "No" });
            cs.kpath = kpath;
            return cs;
        }
        public static DarkCombobox AddPrecisionProperty(this Grid gr, string kpath, string name, int def, string title, string tooltip, int min = -1, int max = 5, bool ronly = false, bool editable = false)
        {
            var lst = new List<string>();
            for (int i = min; i <= max; i++) lst.Add(i < 0 ? Math.Pow(10, Math.Abs(i)).ToString() : 0.0.ToString("N" + i.ToString()));
            return AddProperty<DarkCombobox>(gr, kpath, name, def < 0 ? Math.Pow(10, Math.Abs(def)).ToString() : 0.0.ToString("N" + def.ToString()), title, tooltip, ronly, editable, lst);
        }
        public static T AddProperty1<T>(this Grid gr, string title, string tooltip, string name, string value, IEnumerable<object> values, bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            return AddProperty<T>(gr, row, title, tooltip, name, value, ronly, editable, values.ToArray());
        }
        /// <summary>
        /// No choice list is passed, so _values is empty and list-based controls show at most the
        /// value itself.
        /// </summary>
        public static T AddProperty1<T>(this Grid gr, string title, string tooltip, string name, string value, bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            return AddProperty<T>(gr, row, title, tooltip, name, value, ronly, editable);
        }
        public static SelectColorCombobox AddSelectColor(this Grid gr, string kpath, string name, string value, string title, string tooltip, bool addCopy = false, bool ronly = false) =>
            AddProperty<SelectColorCombobox>(gr, kpath, name, value, title, tooltip, ronly, addCopy);

        #region kpath
        public static T AddProperty1<T>(this Grid gr, string kpath, string kname, string title, string tooltip = "", bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject => AddProperty<T>(gr, kpath, kname, _values.FirstOrDefault(), title, tooltip, ronly, editable, _values);
        /// <summary>
        /// Unlike the GroupProperties overload, only kpath is copied onto the control here. kname,
        /// the "TB1" restore and the CheckCombobox UpdateValue step are not applied.
        /// </summary>
        public static T AddProperty<T>(this Grid gr, string kpath, string kname, object def, string title, string tooltip = "", bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {
            object value = kpath == "" ? (def) : Regs.Get<object>(kpath, kname, def, RegTFType.YesNo);
            string svalue = value?.ToString() ?? "";
            if (def is double && _values.Any(x => Maths.CDouble(x, 0).Eq(svalue.ToDouble(), 1e-7))) value = _values.FirstOrDefault(x => Maths.CDouble(x, 0).Eq(svalue.ToDouble(), 1e-7));
            T o = AddProperty<T>(gr, gr.RowDefinitions.Count, title, tooltip, kname, value?.ToString() ?? "", ronly, editable, _values);
            ((object)o as lhPropertyBase).Maybe(x => { if (kpath != "") x.kpath = kpath; });
            return o;
        }
        /// <summary>
        /// Enumerable form for a plain Grid; the list is wrapped so the row builder can unwrap it,
        /// as in the GroupProperties version.
        /// </summary>
        public static T AddProperty<T>(this Grid gr, string kpath, string kname, object def, string title, string tooltip, IEnumerable<object> _values, bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            object value = kpath == "" ? (def) : Regs.Get<object>(kpath, kname, def, RegTFType.YesNo);
            string svalue = value.ToString();
            if (def is double && _values.Any(x => Maths.CDouble(x, 0).Eq(svalue.ToDouble(), 1e-7))) value = _values.FirstOrDefault(x => Maths.CDouble(x, 0).Eq(svalue.ToDouble(), 1e-7));
            T o = AddProperty<T>(gr, row, title, tooltip, kname, value.ToString(), ronly, editable, new[] { _values });
            ((object)o as lhPropertyBase).Maybe(x => { if (kpath != "") x.kpath = kpath; });
            return o;
        }
        #endregion  kpath
        #endregion Add To Grid

        /// <summary>
        /// Every splitter grid created by the row builder, kept so that a drag on one splitter can
        /// resize all the others; entries are never removed here.
        /// </summary>
        static List<Grid> AddedGrids = new();
        /// <summary>
        /// Key path under which both column widths are read and saved.
        /// </summary>
        static string kpath0 = @"MIVELIA\Common\PropertyPalette";
        /// <summary>
        /// Star widths for the title and value columns, read from the store with 1.0 passed along.
        /// A stored width below 0.001 becomes 1, so a column can't start collapsed: stored 0 gives
        /// 1* and stored 2.5 gives 2.5*.
        /// </summary>
        public static List<GridLength> Columns = new() { new GridLength(Regs.Get<double>(kpath0, "Column1Width", 1.0, RegTFType.YesNo) < 0.001 ? 1 : Regs.Get<double>(kpath0, "Column1Width", 1.0, RegTFType.YesNo), GridUnitType.Star), new GridLength(Regs.Get<double>(kpath0, "Column2Width", 1.0, RegTFType.YesNo) < 0.001 ? 1 : Regs.Get<double>(kpath0, "Column2Width", 1.0, RegTFType.YesNo), GridUnitType.Star) };
        /// <summary>
        /// The splitter, label and lhProperty of the most recently built row. Each call overwrites
        /// them, so callers can reach parts of the row they just added.
        /// </summary>
        public static GridSplitter LastGridSplitter = new();
        public static Label LastLabel = new();
        public static lhProperty LastProperty = new();
        /// <summary>
        /// Builds one property row: adds a 25-pixel row definition and creates an lhProperty with
        /// the shared column widths. It fills the lhProperty's Contents with the control matching
        /// T, places it on the row and returns the control as T. If T matches no branch, the row is
        /// still added and null is returned.
        /// </summary>
        public static T AddProperty<T>(this Grid gr, int row, string title, string tooltip, string name, string value, bool ronly = false, bool editable = true, params object[]  _values) where T : DependencyObject
		{
            // A Grid request skips the lhProperty wrapper and returns an indented child grid in an
            // auto-height row.
            if (typeof(T) == typeof(Grid))
            {
                RowDefinition row0 = new();
                row0.Height = new GridLength(1, GridUnitType.Auto);
                gr.RowDefinitions.Add(row0);
                Grid g = new();
				g.Margin =new Thickness(20, 0, 10, 0);
                // An index below zero or past the end falls back to the row just added. With three
                // existing rows and row -1, the new row has index 3 and the child goes there.
                Grid.SetRow(g, row < 0 || row >= gr.RowDefinitions.Count ? gr.RowDefinitions.Count - 1 : row);
                gr.Children.Add(g);
                return g as T;
			}

            // Items are turned into strings. If the only argument is itself a collection, its
            // items are used instead; this is how the list-taking overloads pass their choices.
            var lst = _values.Select(x => x.ToString());
            if (_values.Length == 1 && _values[0] is IEnumerable<object> lst1) lst = lst1.Select(x => x.ToString());
			List<string> LST = lst.ToList();
			// Stays null unless one of the type branches below assigns the new control.
			object c = null;
            RowDefinition cr = new RowDefinition();
            // Fixed 25-pixel height, the same value ShowThisRow uses by default to show a row
            // again.
            cr.Height = new GridLength(25);
            gr.RowDefinitions.Add(cr);
            lhProperty t = new lhProperty();
            t.Title = title;
            var g1 = t.grSplit;
            // Columns 0 and 2 get the shared star widths; column 1 is left as lhProperty defines
            // it.
            g1.ColumnDefinitions[0].Width = Columns[0];
            g1.ColumnDefinitions[2].Width = Columns[1];
            AddedGrids.Add(g1);
            if (tooltip != "") t.lbTitle.ToolTip = tooltip;
            LastLabel = t.lbTitle;
            LastProperty = t;
            LastGridSplitter = t.Splitter;
            // Each drag copies this row's widths into Columns, applies them to every other grid in
            // AddedGrids and saves both with the "*" removed. A width of 1.5* is stored as "1.5".
            LastGridSplitter.DragDelta += (s, e) =>
            {
                Columns[0] = g1.ColumnDefinitions[0].Width;
                Columns[1] = g1.ColumnDefinitions[2].Width;
                foreach (var item in AddedGrids)
                {
                    if (g1 == item) continue;
                    item.ColumnDefinitions[0].Width = Columns[0];
                    item.ColumnDefinitions[2].Width = Columns[1];
                }
                Regs.Set(kpath0, "Column1Width", Columns[0].ToString().Remove(new[] { "*" }), RegTFType.YesNo);
                Regs.Set(kpath0, "Column2Width", Columns[1].ToString().Remove(new[] { "*" }), RegTFType.YesNo);
            };
            // Read-only or non-editable rows use the uneditable colour for both the title and the
            // control.
            var clr = (ronly || editable == false ? WPFExtensions.PropertyValueUnEditable : WPFExtensions.PropertyValueEditable);
            t.Foreground = clr;
            // ButtonProperty shows value as its button content and also keeps it as defaultValue.
            if (typeof(T) == typeof(ButtonProperty))
            {
                ButtonProperty bs = new ButtonProperty();
                if (name != "") bs.Name = name;
                bs.BT.Content = value;
                bs.TB.IsReadOnly = ronly;
                bs.defaultValue = value;
                bs.Foreground = clr;
                bs.Background = WPFExtensions.ColorBackground;
                bs.Margin = new Thickness(0, 0, 0, 0);
                t.Contents.Children.Add(bs);
                bs.lbTitle = t.lbTitle;
                c = bs;
            }
            else if (typeof(T) == typeof(DarkTextBox))
            {
                // The inner box of a DarkTextBox is disabled as well as read-only when ronly is
                // set, so it can't take focus either.
                DarkTextBox ts = new DarkTextBox();
                if (name != "") ts.Name = name;
                ts.Value = value;
                ts.TB.IsReadOnly = ronly;
                ts.TB.IsEnabled = !ronly;
                ts.defaultValue = value;
                ts.Foreground = clr;
                ts.Background = WPFExtensions.ColorBackground;
                ts.Margin = new Thickness(0);
                t.Contents.Children.Add(ts);
                ts.lbTitle = t.lbTitle;
                c = ts;
            }
            else if (typeof(T) == typeof(TextBoxWithGetDist))
            {
                var ts = new TextBoxWithGetDist();
                if (name != "") ts.Name = name;
                ts.Value = value;
                ts.TB.IsReadOnly = ronly;
                ts.TB.IsEnabled = !ronly;
                ts.defaultValue = value;
                ts.Foreground = clr;
                ts.Background = WPFExtensions.ColorBackground;
                ts.Margin = new Thickness(0, 0, 0, 0);
                t.Contents.Children.Add(ts);
                ts.lbTitle = t.lbTitle;
                c = ts;
            }
            else if (typeof(T) == typeof(System.Windows.Controls.TextBox))
            {
                // A plain TextBox gets a right margin of 15 and no defaultValue or lbTitle link,
                // unlike the wrapper controls.
                TextBox ts = new TextBox();
                if (name != "") ts.Name = name;
                ts.Background = WPFExtensions.ColorBackground;
                ts.Text = value;
                ts.BorderBrush = null;
                ts.IsReadOnly = ronly;
                ts.Margin = new Thickness(0, 0, 15, 0);
                t.Contents.Children.Add(ts);
                c = ts;
            }
            else if (typeof(T) == typeof(System.Windows.Controls.Button))
            {
                // The button is registered through cmdUtils.AssignCMDAsync with empty arguments
                // before its content is set.
                Button bt = new Button();
                if (name != "") bt.Name = name;
                cmdUtils.AssignCMDAsync(bt, "", "");
                bt.Content = value;
                if (tooltip != "") bt.ToolTip = tooltip;
                bt.Foreground = clr;
                bt.Background = WPFExtensions.ColorBackground;
                bt.BorderBrush = null;
                bt.FontWeight = FontWeights.Bold;
                bt.Margin = new Thickness(0, 0, 0, 0);
                t.Contents.Children.Add(bt);
                c = bt;
            }
            else if (typeof(T) == typeof(CheckCombobox))
            {
                // CheckCombobox items are wrapped as SelectableObject entries. A non-empty value
                // missing from the list is appended whether or not the list is editable.
                var cb = new CheckCombobox();
                cb.CBList.IsEditable = editable;
                cb.IsEnabled = !ronly;
                cb.CBList.IsEnabled = !ronly;
                if (name != "") cb.Name = name;
                if (value != "" && LST.IndexOf(value) == -1) LST.Add(value);
                cb.CBList.ItemsSource = LST.Select(x => new SelectableObject<string>(x)).ToList();
                cb.Value = value;
                cb.defaultValue = value;
                if (tooltip != "") cb.ToolTip = tooltip;
                cb.Background = WPFExtensions.ColorBackground;
                cb.BorderBrush = null;
                cb.Margin = new Thickness(0);
                t.Contents.Children.Add(cb);
                cb.lbTitle = t.lbTitle;
                c = cb;
            }
            else if (typeof(T) == typeof(DarkCombobox))
            {
                DarkCombobox cs = new DarkCombobox();
                cs.CBList.IsEditable = editable;
                cs.IsEnabled = !ronly;
                cs.CBList.IsEnabled = !ronly;
                // Any "|" is removed from the control name; the separate parts are used further
                // down.
                if (name != "") cs.Name = name.Replace("|","");
                // DarkCombobox appends a missing value only when editable, so a non-editable list
                // can hold a Value that is not among its items.
                if (value != "" && LST.IndexOf(value) == -1 && editable) LST.Add(value);
                cs.CBList.ItemsSource = LST;
                cs.Value = value;
                cs.defaultValue = value;
                if (tooltip != "") cs.ToolTip = tooltip;
                cs.Background = WPFExtensions.ColorBackground;
                cs.BorderBrush = null;
                cs.Margin = new Thickness(0);
                t.Contents.Children.Add(cs);
                cs.lbTitle = t.lbTitle;
                // A name containing "|" names up to three inner lists. "A|B" sets the control name
                // to "AB", CBList to "A" and CBList1 to "B"; parts beyond the third are ignored.
                if (name.Any(new[] { "|" }))
                {
                    var ss = name.Split("|");
                    if(ss.Length > 0) cs.CBList.Name = ss[0];
                    if (ss.Length> 1) cs.CBList1.Name = ss[1];
                    if (ss.Length > 2) cs.CBList2.Name = ss[2];

                }
                c = cs;
            }
            else if (typeof(T) == typeof(SelectColorCombobox))
            {
                // The colour combobox receives the value and the editable flag through its
                // constructor, while its list stays non-editable.
                var cs = new SelectColorCombobox(value, editable);
                cs.CBList.IsEditable = false;
                cs.IsEnabled = !ronly;
                cs.CBList.IsEnabled = !ronly;
                if (name != "") cs.Name = name;
                if (tooltip != "") cs.ToolTip = tooltip;
                cs.Background = WPFExtensions.ColorBackground;
                cs.BorderBrush = null;
                cs.Margin = new Thickness(0);
                t.Contents.Children.Add(cs);
                c = cs;
            }
            else if (typeof(T) == typeof(ColorCombobox))
            {
                var cs = new ColorCombobox();
                // ColorCombobox receives the value and the choice list through TrySetColor before
                // any other settings are applied.
                cs.TrySetColor(value, LST);
                cs.CBList.IsEditable = false;
                cs.IsEnabled = !ronly;
                cs.CBList.IsEnabled = !ronly;
                if (name != "") cs.Name = name;
                if (tooltip != "") cs.ToolTip = tooltip;
                cs.Background = WPFExtensions.ColorBackground;
                cs.BorderBrush = null;
                cs.Margin = new Thickness(0);
                t.Contents.Children.Add(cs);
                c = cs;

            }
            else if (typeof(T) == typeof(System.Windows.Controls.ComboBox))
            {
                // A ComboBox request is served by a DarkCombobox whose text is set directly; it is
                // given no defaultValue or lbTitle.
                DarkCombobox cs = new DarkCombobox();
                cs.CBList.IsEditable = editable;
                cs.CBList.IsEnabled = !ronly;
                if (name != "") cs.Name = name;
                if (LST != null)
                {
                    if (value != "" && LST.IndexOf(value) == -1) LST.Add(value);
                    cs.CBList.ItemsSource = LST;
                }
                cs.CBList.Text = value;
                if (tooltip != "") cs.ToolTip = tooltip;
                cs.Background = WPFExtensions.ColorBackground;
                cs.BorderBrush = null;
                cs.Margin = new Thickness(0);
                t.Contents.Children.Add(cs);
                c = cs;
            }

            // The wrapper is placed with the same clamping as child grids, so the default row -1
            // lands on the row added above.
            Grid.SetRow(t, row < 0 || row >= gr.RowDefinitions.Count ? gr.RowDefinitions.Count - 1 : row);
            gr.Children.Add(t);
            return c as T;
        }

        #region ReadWriteCode 
        /// <summary>
        /// Copies values from controls keyed by property name into obj. A null conversion result,
        /// as for an unsupported property type, leaves the property as it was.
        /// </summary>
        public static void ReadProperties(this object obj, Dictionary<string, Control> Pros)
        {
            foreach (var prop in obj.GetType().GetProperties())
            {
                if (Pros.ContainsKey(prop.Name) && Pros[prop.Name] is Control cn)
                {
                    var cpos = ReadProperty(cn, prop.PropertyType);
                    if (cpos != null) prop.SetValue(obj, cpos);
                }
            }
        }
        /// <summary>
        /// Writes each matching property into its control as text. A property whose value is null
        /// is skipped, as in the UIElement overload.
        /// </summary>
        public static void UpdateUI(this object obj, Dictionary<string, Control> Pros)
        {
            foreach (var prop in obj.GetType().GetProperties())
            {
                if (Pros.ContainsKey(prop.Name) && Pros[prop.Name] is Control cn && prop.GetValue(obj) is not null)
                {
                    // Each written value is also passed to EDs.Princ together with the property
                    // name.
                    EDs.Princ("UpdateUI: " + prop.Name + " " + prop.GetValue(obj).ToString());
                    cn.SetValue(prop.GetValue(obj).ToString());
                }
            }
        }
        /// <summary>
        /// Looks up the control named prefix plus Name among the logical children of ui. It returns
        /// that control's text, or an empty string when no control matches; ui is expected to be a
        /// Control.
        /// </summary>
        public static string ReadProperty(this UIElement ui, string Name, string prefix = "")
        {
            var cs = (ui as Control).GetLogicalChildCollection<Control>();
            Control c = cs.FirstOrDefault(x => x.Name == prefix + Name);
            if (c != null) return ReadProperty(c, typeof(string)) as string;
            else return "";
        }
        /// <summary>
        /// T should be double, int, bool or string, the types ReadProperty converts; any other type
        /// yields null before the cast.
        /// </summary>
        public static T ReadProperty<T>(this Control o)
        {
            return (T)ReadProperty(o, typeof(T));
        }
		/// <summary>
		/// Rebinds each DarkCombobox and TextBoxWithGetDist to kpathnew, loading the value stored
		/// there under the dictionary key with the current text passed along. kpath is blank while
		/// the text is assigned and is set only afterwards. Other control types are left alone.
		/// </summary>
		public static void UpdateKpath(this Dictionary<string, Control> Pros, string kpathnew)
		{
            foreach (var item in Pros)
            {
                if(item.Value is DarkCombobox cb)
                {
                    cb.kpath = "";
                    cb.CBList.Text = Regs.Get<string>(kpathnew, item.Key, cb.CBList.Text, RegTFType.YesNo);
                    cb.kpath = kpathnew;
				}
                else if (item.Value is TextBoxWithGetDist tb)
                {
                    tb.kpath = "";
                    tb.TB.Text = Regs.Get<string>(kpathnew, item.Key, tb.TB.Text, RegTFType.YesNo);
                    tb.kpath = kpathnew;
                }
            }
		}
		/// <summary>
		/// Reads the control stored under name; a name missing from the dictionary makes the
		/// indexer throw KeyNotFoundException.
		/// </summary>
		public static T ReadProperty<T>(this Dictionary<string, Control> Pros, string name)
		{
			return (T)Pros[name].ReadProperty(typeof(T));
            
		}
		/// <summary>
		/// Reads a control's text and converts it to the type getindex. Types other than double,
		/// int, bool and string return null, which ReadProperties and ReadUI treat as no value.
		/// </summary>
		public static object ReadProperty(this Control o, Type getindex)
        {
            string res = "";
            if (o is TextBox tb) res = tb.Text;
            else if (o is TextBoxWithGetDist tbg) res = tbg.TB.Text;
            else if (o is DarkCombobox cb)
            {
				// When an int is wanted and the box text isn't an integer, the selected index is
				// used instead. With items "Yes" and "No" and "No" chosen, the result is 1.
				if (getindex == typeof(int) && !cb.TB.Text.IsInteger()) res = cb.CBList.SelectedIndex.ToString(); else res = cb.TB.Text;
			}
            else if (o is System.Windows.Controls.ComboBox cb1) res = cb1.Text;
            else if (o is DatePicker dp) res = dp.Text;
            else if (o is Expander exp) res = exp.IsExpanded.ToString();
            else if (o is lhPropertyBase lhc) res = lhc.Value;
            // The lhPropertyBase branch comes after the concrete types, so those read through their own
            // inner text boxes first.
            object cpos = null;
            // Conversion depends on the target type; for bool, res is tested against the listed
            // tokens with the Any extension.
            if (getindex == typeof(double)) cpos = res.ToDouble();
            else if (getindex == typeof(int)) cpos = res.ToInt();
            else if (getindex == typeof(bool)) cpos = res.Any(new[] { "true", "yes", "1", "co", "y" });
            else if (getindex == typeof(string)) cpos = res;
            return cpos;
        }


        /// <summary>
        /// Read From control to Object
        /// </summary>
        /// <param name="prefix">the Name of control before Property Name</param>
        public static void ReadUI(this object obj, UIElement ui, string prefix = "")
        {
            // Local switch: when set, the names of the available controls and each unmatched
            // property are printed.
            bool IsDebug = false;
            var cs = (ui as Control).GetLogicalChildCollection<Control>();
            string lastpros = "";
            try
            {
                if (IsDebug) lorlaVik.AutoCad.EDs.Princ("ReadUI cs: " + string.Join(",", cs.Select(x => x.Name)));
                // Only writable properties are filled. Names are compared case-insensitively with
                // the prefix prepended, so prefix "tb" and property Width match a control named
                // "TBWIDTH".
                foreach (var prop in obj.GetType().GetProperties().Where(x => x.CanWrite))
                {
                    lastpros = prop.Name;
                    var c = cs.FirstOrDefault(x => x.Name.ToUpper() == (prefix + prop.Name).ToUpper());
                    if (c != null)
                    {
                        var cpos = ReadProperty(c, prop.PropertyType);
                        if (cpos != null)
                        {
                            prop.SetValue(obj, cpos);
                            // Once a value is assigned, continue skips the not-found debug line.
                            continue;
                        }
                    }
                    if (IsDebug) lorlaVik.AutoCad.EDs.Princ("Not Found Control: " + prefix + prop.Name + " c=" + c);
                }
            }
            catch (Exception ex)
            {
                // Any exception ends the loop. Properties read before it keep their new values,
                // and lastpros names the property being handled when it happened.
                EDs.Princ("\n---------\nReadUI:  error at lastpros=" + lastpros +
                    "  typeof UI=" + ui.GetType() + "\nis Control=" + (ui as Control) + "\ncs=" + cs.Count() + " " + cs +
                    "\nError" + ex.Message + "\n---------\n");
            }
        }

        /// <summary>
        /// Read Object To UI
        /// </summary>
        /// <param name="prefix">The prefix to add in the name of controll</param>
        public static void UpdateUI(this object obj, UIElement ui, string prefix = "")
        {
            // Unlike ReadUI, the name match here is case-sensitive and read-only properties are
            // included; properties whose value is null are skipped.
            var cs = (ui as Control).GetLogicalChildCollection<Control>();
            foreach (var prop in obj.GetType().GetProperties())
            {
                if (prop.GetValue(obj) == null) continue;
                var c = cs.FirstOrDefault(x => x.Name == prefix + prop.Name);
                if (c != null) c.SetValue(prop.GetValue(obj).ToString());
            }
        }


        /// <summary>
        /// The order of these checks matters: the specific control types must be matched before the
        /// general ComboBox and lhPropertyBase branches would catch them.
        /// </summary>
        public static void SetValue(this Control o, string val)
        {
            if (o is TextBox tb) tb.Text = val;
            else if (o is TextBoxWithGetDist tbg) tbg.TB.Text = val;
            else if (o is DarkCombobox cb) cb.CBList.Text = val;
            else if (o is System.Windows.Controls.ComboBox cb1) cb1.Text = val;
            else if (o is DatePicker dp) dp.Text = val;
            else if (o is Expander exp) exp.IsExpanded = val.IsTrue();
            else if (o is lhPropertyBase lhc) lhc.Value = val;
        }
        /// <summary>
        /// Read Object To UI
        /// </summary>
        /// <param name="objs">Name,Control</param>
        public static void UpdateUI(this object obj, params object[] objs)
        {
            // objs is read as name, control pairs, so ("Width", tb1, "Height", tb2) gives two
            // entries. A pair that isn't a string followed by a Control is skipped, and a repeated
            // name makes Dictionary.Add throw.
            var list = new Dictionary<string, Control>();
            for (int i = 0; i < objs.Length;)
            {
                if (objs[i] is string Name && objs[i + 1] is Control c) list.Add(Name, c);
                i += 2;
            }
            UpdateUI(obj, list);
        }

        #endregion

        #region Show Or Hide Row of Property,  RowDefinitions.Height=0
        /// <summary>
        /// Hiding is showing with height 0, and 25 matches the row height the builder uses.
        /// </summary>
        public static void HideThisRow(this Control obj) => obj.ShowThisRow(0);
        public static void ShowThisRow(this Control obj, bool dk)
        {
            obj.ShowThisRow(dk ? 25 : 0);
        }
        /// <summary>
        /// Finds the enclosing lhProperty and sets both its height and the height of its grid row,
        /// so the row collapses or reappears without shifting the indexes of other rows. Failures
        /// are printed, not thrown, and a control outside an lhProperty is left as it is.
        /// </summary>
        public static void ShowThisRow(this Control obj, double height = 25)
        {
            try
            {
                var Parent = obj.GetParent<lhProperty>();
                if (Parent != null && Parent.Parent is Grid parentGrid)
                {
                    Parent.Height = height;
                    parentGrid.RowDefinitions[Grid.GetRow(Parent)].Height = new GridLength(Parent.Height);
                }
            }
            catch (Exception ex)
            {
                EDs.Princ("ShowThisRow: " + ex.Message);
            }
        }
        /// <summary>
        /// For child grids made by the Grid branch of the builder: the parent must be a Grid, and
        /// both the grid's own height and its row's height are set to 0.
        /// </summary>
        public static void HideThisRow(this Grid obj)
        {
            var Parent = obj.Parent as Grid;
            obj.Height = 0;
            Parent.RowDefinitions[Grid.GetRow(obj)].Height = new GridLength(0);
        }
        /// <summary>
        /// Counterpart of HideThisRow; pass the height to restore, such as the height the grid had
        /// before it was hidden.
        /// </summary>
        public static void ShowThisRow(this Grid obj, double height)
        {
            var Parent = obj.Parent as Grid;
            obj.Height = height;
            Parent.RowDefinitions[Grid.GetRow(obj)].Height = new GridLength(obj.Height);
        }
        #endregion
    }

}
