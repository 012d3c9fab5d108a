/*
 * Builds labelled property rows on a GroupProperties panel or a plain Grid, and moves values
 * between those rows, stored settings and the public properties of plain objects. The
 * GroupProperties overloads mirror the Grid ones and hand the row building to the Grid version
 * through gr.GR. The kpath overloads first look up a value through Regs.Get, then create the row
 * and record kpath on the created control. Reading goes through ReadProperty(Control, Type), which
 * turns a control's text into a double, int, bool or string, and writing goes through SetValue.
 * ShowThisRow and HideThisRow resize a row by setting both the element height and its grid row
 * height.
 */
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    public static partial class Palettes
    {
        static List<Grid> AddedGrids = new List<Grid>();
        static string kpath0 = @"MIVELIA\Common\PropertyPalette";
        public static Label LastLabel = new Label();

        public static DarkCombobox AddYesNoProperty(this GroupProperties gr, string kpath, string name, string def, string title, string tooltip = "",
            bool ronly = false, bool editable = false)
        {
            // The string default is passed through unchanged, so it should be "Yes" or "No" to
            // match one of the two offered choices.
            return AddProperty<DarkCombobox>(gr, kpath, name, def, title, tooltip, new List<string>() { "Yes", "No" }, ronly, editable);
        }

        public static DarkCombobox AddYesNoProperty(this GroupProperties gr, string kpath, string name, bool def, string title, string tooltip = "",
   bool ronly = false, bool editable = false)
        {

            // A bool default is mapped to the matching choice text, e.g. true becomes "Yes".
            return AddProperty<DarkCombobox>(gr, kpath, name, def ? "Yes" : "No", title, tooltip, new List<string>() { "Yes", "No" }, ronly, editable);

        }

        public static DarkCombobox AddYesNoProperty(this GroupProperties gr, int row,  string title, string tooltip, string name, string kpath, string def = "Yes",
    bool ronly = false, bool editable = false)
        {
            // Unlike the kpath-first overloads, this one reads the stored value itself through
            // Regs.Get and places the row at the given row index, then attaches kpath to the
            // returned combobox.
            var xa = AddProperty<DarkCombobox>(gr,row,title, tooltip, name, Regs.Get<string>(kpath, name, def),ronly,editable, "Yes", "No");
            xa.kpath = kpath;
            return xa;        
        }

        /// <summary>
        /// Builds the text for precision levels from min to max. A negative level is shown as a
        /// power of ten and a non-negative one as zero with that many decimals.
        /// </summary>
        public static DarkCombobox AddPrecisionProperty(this GroupProperties gr, string kpath, string name, int def, string title, string tooltip,int min=-1,int max=5,bool ronly=false,bool editable=false)
        {
            List<string> items = new List<string>();
            for (int i = min; i <= max; i++)
            {
                // With the defaults min = -1 and max = 5, the loop yields "10", then "0", "0.0"
                // and so on up to "0.00000" (the decimal mark follows the current culture).
                var xa1 = i < 0 ? Math.Pow(10, Math.Abs(i)).ToString() : 0.0.ToString("N" + i.ToString());
                items.Add(xa1);
            }
            // The default is formatted the same way as the list entries, so def = 2 gives "0.00"
            // and def = -2 gives "100".
            var xa = def < 0 ? Math.Pow(10, Math.Abs(def)).ToString() : 0.0.ToString("N" + def.ToString());
            return AddProperty<DarkCombobox>(gr, kpath, name, xa, title, tooltip, ronly, editable, items);
        }
        public static T AddProperty1<T>(this GroupProperties gr, string title, string tooltip, string name, string value, IEnumerable<object> values,
               bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            // The values sequence is turned into an array so that it fills the params slot of the
            // row-index overload.
            return AddProperty<T>(gr, row, title, tooltip, name, value, ronly, editable, values.ToArray());
        }

        public static Button AddButton(this GroupProperties gr,  string title, string tooltip, string name, string value,
            bool ronly = false, bool editable = true, int row = -1)
        {
            // A button row is built through the same general path as any other property, with
            // value passed as its content text.
            return AddProperty<Button>(gr, row, title, tooltip, name, value, ronly, editable);
        }

        public static Grid AddGrid( this GroupProperties gr, string name)
        {
            // A grid row gets no title, tooltip or value; -1 is passed as the row argument to the
            // row-index overload.
            return AddProperty<Grid>(gr, -1, "", "", name, "");
        }
        /// <summary>
        /// The first of the supplied values serves as the default, so with no values the default is
        /// null.
        /// </summary>
        public static T AddProperty1<T>(this GroupProperties gr, string kpath, string kname, string title, string tooltip = "",
            bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
            => AddProperty<T>(gr, kpath, kname, _values.FirstOrDefault(), title, tooltip, ronly, editable, _values);
        public static T AddProperty<T>(this GroupProperties gr, string kpath, string kname, object def, string title, string tooltip = "",
            bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {

            // An empty kpath skips the stored lookup and uses def directly; otherwise Regs.Get is
            // asked for kname under kpath, with def passed along.
            object f = kpath == "" ? def : Regs.Get<object>(kpath, kname, def);
            string f0 = (f)?.ToString() ?? "";

            // When the default is a double and one of the offered values is numerically equal to
            // the found value (compared through Eq with 1e-7), that value object replaces it. This
            // way the row shows the option's own text rather than the number's.
            if (def is double && _values.Any(x => Maths.CDouble(x).Eq(Maths.ToDouble(f0), 1e-7)))
                f = _values.FirstOrDefault(x => Maths.CDouble(x).Eq(Maths.ToDouble(f0), 1e-7));
            // The new row goes after the existing rows, because the current row count is used as
            // its index.
            var ac = AddProperty<T>(gr, gr.GR.RowDefinitions.Count, title, tooltip, kname, f?.ToString() ?? "", ronly, editable, _values);
            // kpath is attached only after the control exists and only when it is non-empty.
            if (ac is lhPropertyBase lh2 && kpath != "")
                lh2.kpath = kpath;
            return ac;

        }

        /// <summary>
        /// Same flow as the params overload, except that the caller picks the row. Here f0 and
        /// f.ToString() are called without a null check.
        /// </summary>
        public static T AddProperty<T>(this GroupProperties gr, string kpath, string kname,
            object def, string title, string tooltip,IEnumerable<object>_values, bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            object f = kpath == "" ? def : Regs.Get<object>(kpath, kname, def);
            string f0 = (f).ToString();

            if (def is double && _values.Any(x => Maths.CDouble(x).Eq(Maths.ToDouble(f0), 1e-7)))
                f = _values.FirstOrDefault(x => Maths.CDouble(x).Eq(Maths.ToDouble(f0), 1e-7));
            var ac = AddProperty<T>(gr, row, title, tooltip, kname, f.ToString(),ronly,editable,_values);
            if (ac is lhPropertyBase lh2 && kpath != "")
                lh2.kpath = kpath;
            return ac;

        }

        /// <summary>
        /// Forwards to the Grid overload on the panel's inner grid gr.GR.
        /// </summary>
        public static T AddProperty<T>(this GroupProperties gr, int row, string title, string tooltip, string name, string value,
            bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
            => AddProperty<T>(gr.GR,row,title,tooltip,name,value, ronly, editable, _values);


        public static DarkCombobox AddYesNoProperty(this Grid gr, string kpath, string name, string def, string title, string tooltip = "",
            bool ronly = false, bool editable = false)
        {
            // Grid-based counterpart of the GroupProperties Yes/No helpers. It follows the same
            // order: stored lookup first, then row creation.
            return AddProperty<DarkCombobox>(gr, kpath, name, def, title, tooltip,new List<string>() { "Yes", "No" } , ronly, editable);

        }
        public static DarkCombobox AddYesNoProperty(this Grid gr, string kpath, string name, bool def, string title, string tooltip = "",
            bool ronly = false, bool editable = false)
        {

            return AddProperty<DarkCombobox>(gr, kpath, name, def ? "Yes" : "No", title, tooltip, new List<string>() { "Yes", "No" }, ronly, editable);
        }
        public static DarkCombobox AddYesNoProperty(this Grid gr, int row, string title, string tooltip, string name, string kpath, string def = "Yes",
             bool ronly = false, bool editable = false)
        {
            var xa = AddProperty<DarkCombobox>(gr, row, title, tooltip, name, Regs.Get<string>(kpath, name, def),ronly,editable, "Yes", "No");
            xa.kpath = kpath;
            return xa;
        }

        public static DarkCombobox AddPrecisionProperty(this Grid gr, string kpath, string name, int def, string title, string tooltip, int min = -1, int max = 5, bool ronly = false, bool editable = false)
        {
            List<string> items = new List<string>();
            for (int i = min; i <= max; i++)
            {
                var xa1 = i < 0 ? Math.Pow(10, Math.Abs(i)).ToString() : 0.0.ToString("N" + i.ToString());
                items.Add(xa1);
            }
            var xa = def < 0 ? Math.Pow(10, Math.Abs(def)).ToString() : 0.0.ToString("N" + def.ToString());
            // The list of precision texts is passed after ronly and editable, and the formatted
            // default goes in as def.
            return AddProperty<DarkCombobox>(gr,kpath,name,xa, title, tooltip, ronly, editable, items);
        }
        public static T AddProperty1<T>(this Grid gr,string title, string tooltip, string name, string value, IEnumerable<object> values,
               bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            return AddProperty<T>(gr, row, title, tooltip, name, value, ronly, editable, values.ToArray());

        }

        public static T AddProperty1<T>(this Grid gr, string title, string tooltip, string name, string value,
            bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            return AddProperty<T>(gr, row, title, tooltip, name, value, ronly, editable);
        }
        public static T AddProperty1<T>(this Grid gr, string kpath, string kname, string title, string tooltip="",
           bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
            => AddProperty<T>(gr, kpath, kname, _values.FirstOrDefault(), title, tooltip, ronly, editable, _values);

        public static T AddProperty<T>(this Grid gr, string kpath, string kname, object def, string title, string tooltip = "",
           bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {

            // As in the GroupProperties version, an empty kpath means def is used as is and
            // nothing is read from storage.
            object f = kpath == "" ? def : Regs.Get<object>(kpath, kname, def);
            string f0 = (f)?.ToString() ?? "";

            if (def is double && _values.Any(x => Maths.CDouble(x).Eq(Maths.ToDouble(f0), 1e-7)))
                f = _values.FirstOrDefault(x => Maths.CDouble(x).Eq(Maths.ToDouble(f0), 1e-7));
            // The row index is the grid's current row count, which appends the row at the bottom.
            T ac = AddProperty<T>(gr, gr.RowDefinitions.Count, title, tooltip, kname, f?.ToString() ?? "", ronly, editable, _values);
            if (ac is lhPropertyBase lh2 && kpath != "")
                lh2.kpath = kpath;
            return ac;

        }

        public static T AddProperty<T>(this Grid gr, string kpath, string kname, object def, string title, string tooltip, IEnumerable<object> _values,
            bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            // An empty kpath uses def directly; otherwise Regs.Get is asked for kname under kpath
            // with def passed along. The caller chooses the row here.
            object f = kpath == "" ? def : Regs.Get<object>(kpath, kname, def);
            string f0 = (f).ToString();

            if (def is double && _values.Any(x => Maths.CDouble(x).Eq(Maths.ToDouble(f0), 1e-7)))
                f = _values.FirstOrDefault(x => Maths.CDouble(x).Eq(Maths.ToDouble(f0), 1e-7));
            T ac = AddProperty<T>(gr, row, title, tooltip, kname, f.ToString(), ronly, editable, _values);
            if (ac is lhPropertyBase lh2 && kpath != "")
                lh2.kpath = kpath;
            return ac;

        }

        /// <summary>
        /// Copies control values into obj's public properties whose names are keys in Pros. Each
        /// control is read as the property's type, and a null result leaves the property unchanged,
        /// which covers every type other than double, int, bool and string.
        /// </summary>
        public static void ReadProperties(this object obj, Dictionary<string, Control> Pros)
        {
            Control Value;
            foreach (System.Reflection.PropertyInfo p in obj.GetType().GetProperties())
            {
                if (Pros.ContainsKey(p.Name) && (Value = Pros[p.Name]) is not null)
                {
                    var havg = Value.ReadProperty(p.PropertyType);
                    if (havg is not null)
                        p.SetValue(obj, havg, null);
                }
            }
        }
        /// <summary>
        /// Updates UI from object
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="Pros"></param>
        public static void UpdateUI(this object obj, Dictionary<string, Control> Pros)
        {
            // Only the string form of each value is pushed to the control, and each update is
            // reported through EDs.Princ.
            Control Value;
            foreach (System.Reflection.PropertyInfo p in obj.GetType().GetProperties())
            {
                if (Pros.ContainsKey(p.Name) && (Value = Pros[p.Name]) is not null && p.GetValue(obj) is not null)
                {
                    // Mapped properties holding null are skipped, because ToString is called on them.
                    EDs.Princ("UpdateUI: " + p.Name + " " + p.GetValue(obj).ToString());
                    Value.SetValue(p.GetValue(obj).ToString());
                }
            }
        }

        /// <summary>
        /// Looks for a logical child named prefix + Name, with exact case, and returns its text. If
        /// no such child exists, it returns an empty string.
        /// </summary>
        public static string ReadProperty(this UIElement ui, string Name,string prefix="")
        {
            var controls = (ui as Control).GetLogicalChildCollection<Control>();
            Control ct = controls.FirstOrDefault(x => x.Name == prefix + Name);
            if (ct is not null)
                return ct.ReadProperty(typeof(string)) as string;
            return "";
        }
        /// <summary>
        /// Reads Property from UI
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="o"></param>
        /// <returns></returns>
        public static T ReadProperty<T>(this Control o)
        {
            // The cast throws if T is not one of the types that ReadProperty(Control, Type)
            // converts to, since that method returns null for the others.
            return (T)o.ReadProperty(typeof(T));
        }
        /// <summary>
        /// replaces kpath
        /// </summary>
        /// <param name="Pros"></param>
        /// <param name="kpathnew"></param>
        public static void UpdateKpath(this Dictionary<string, Control> Pros,string kpathnew)
        {
            // For each combobox or distance text box, kpath is cleared while the text is replaced
            // and only afterward set to kpathnew. The text comes from Regs.Get under the new path,
            // with the current text passed as the fallback. Other control kinds are left
            // untouched.
            foreach (var item in Pros)
            {
                if (item.Value is DarkCombobox db)
                {
                    db.kpath = "";
                    db.CBList.Text = Regs.Get<string>(kpathnew, item.Key, db.CBList.Text);
                    db.kpath = kpathnew;
                
                }else
                if (item.Value is TextBoxWithGetDist db1)
                {
                    db1.kpath = "";
                    db1.TB.Text = Regs.Get<string>(kpathnew, item.Key, db1.TB.Text);
                    db1.kpath = kpathnew;

                }

            }
        }

        public static T ReadProperty<T>(this Dictionary<string, Control> Pros, string name)
        {

            // A name missing from Pros throws, because the dictionary indexer is used.
            return (T)Pros[name].ReadProperty(typeof(T));


        }

        /// <summary>
        /// Each check below is a separate if, so a later match overwrites the text taken by an
        /// earlier one.
        /// </summary>
        public static object ReadProperty(this Control o, Type getindex)
        {
            string value = "";
            if (o is TextBox tb)
                value = tb.Text;
            if (o is TextBoxWithGetDist tb1)
                value = tb1.TB.Text;
            if (o is DarkCombobox db)
            {
                // For an int target a combobox gives its selected index instead of its text, e.g.
                // "No" selected in a Yes/No list reads as 1.
                if (getindex == typeof(int))
                    value = db.CBList.SelectedIndex.ToString();
                else
                    value = db.TB.Text;
            }
            if (o is DatePicker cmb3)
                value = cmb3.Text;
            // An Expander gives "True" or "False" from IsExpanded.
            if (o is Expander ex)
                value = ex.IsExpanded.ToString();
            object val = null;
            // The text is converted by target type. Bool is true when value.Any matches any listed
            // token, and every other type returns null.
            if (getindex == typeof(double))
                val = Maths.ToDouble(value);
            else if (getindex == typeof(int))
                val = Maths.ToInt(value);
            else if (getindex == typeof(bool))
                val = value.Any(new string[] { "true", "yes", "1", "co", "y" });
            else if (getindex == typeof(string))
                val = value;
            return val;
        }


        /// <summary>
        /// Reads UI to obj
        /// </summary>
        /// <param name="obj"></param>
        public static void ReadUI(this object obj, UIElement ui,string prefix="")
        {
            // The UI element is treated as a Control in order to collect its logical children.
            var controls = (ui as Control).GetLogicalChildCollection<Control>();
            try
            {
                foreach (System.Reflection.PropertyInfo p in obj.GetType().GetProperties())
                {
                    // Matching here ignores case, unlike UpdateUI(UIElement), which compares names
                    // exactly.
                    if ((controls.FirstOrDefault(x => x.Name.ToUpper() == (prefix+p.Name).ToUpper()) is Control Value))
                    {
                        var val = Value.ReadProperty(p.PropertyType);
                        if (val is not null)
                            p.SetValue(obj, val, null);

                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception ends the loop and is reported through EDs.Msg. Properties already
                // set before the failure keep their new values.
                EDs.Msg("typeof UI="+ui.GetType()?.ToString() + "\nis Control="+(ui as Control)?.ToString() +"\ncs="+ controls.Count().ToString()+ " " +controls?.ToString()+"\nError"+ex.Message);
            }
            
        }
        /// <summary>
        /// Updates UI from object
        /// </summary>
        /// <param name="obj"></param>
        public static void UpdateUI(this object obj, UIElement ui,string prefix="")
        {
                var controls = (ui as Control).GetLogicalChildCollection<Control>();
            foreach (System.Reflection.PropertyInfo p in obj.GetType().GetProperties())
            {
                // Properties holding null are skipped before any control lookup, because ToString
                // is called on the value.
                if (p.GetValue(obj) is null)
                {
                    continue;
                }
                if ((controls.FirstOrDefault(x => x.Name == prefix+p.Name) is  Control Value))
                {

                    Value.SetValue(p.GetValue(obj).ToString());
                }
            }
        }

        /// <summary>
        /// Writes the string into the part of the control that ReadProperty reads. An Expander
        /// opens when val.IsTrue() holds, and unknown control types are ignored.
        /// </summary>
        public static void SetValue(this Control o, string val)
        {
            if (o is TextBox tb)
                tb.Text = val;
            if (o is TextBoxWithGetDist tb1)
                tb1.TB.Text = val;
           
            if (o is DarkCombobox db)
                db.CBList.Text = val;
            if (o is DatePicker cmb3)
                cmb3.Text = val;
            if (o is Expander ex)
                ex.IsExpanded = val.IsTrue();
           
            
        }

        /// <summary>
        /// Expects alternating name and control arguments, e.g. ("Width", tbW, "Flag", cbF). A pair
        /// whose types do not match is skipped, and a repeated name throws from Dictionary.Add.
        /// </summary>
        public static void UpdateUI(this object obj, params object[] objs)
        {
            Dictionary<string, Control> Pros = new Dictionary<string, Control>();
            int i = 0;
            while (i < objs.Length)
            {
                if (objs[i] is string s && objs[i + 1] is Control c)
                {
                    Pros.Add(s, c);
                }
                i += 2;
            }
            obj.UpdateUI(Pros);
        }

        public static void ShowThisRow(this Control obj,  bool dk)
        {
            // True shows the row at the standard height of 25, and false collapses it to 0.
            ShowThisRow(obj, dk ? 25 : 0);
        }

        public static void ShowThisRow(this Control obj,double height=25)
        {
            try
            {
                // The row is the nearest lhProperty ancestor of the control. Nothing changes
                // unless that ancestor sits directly in a Grid.
                var lhpro = obj.GetParent<lhProperty>();
                if (lhpro is not null && lhpro.Parent is Grid gr)
                {
                    lhpro.Height = height;
                    // The element height and its grid row height are kept equal, so the row really
                    // shrinks or grows rather than only its content.
                    gr.RowDefinitions[Grid.GetRow(lhpro)].Height = new GridLength(lhpro.Height);
                }

            }
            catch (Exception ex)
            {
                // Failures, such as a row index outside the parent's row definitions, are only
                // reported through EDs.Princ.
                EDs.Princ("ShowThisRow: " + ex.Message);
            }
        }

        public static void HideThisRow(this Grid obj)
        {
            // The grid must sit directly inside another Grid, and its own row in that parent is
            // collapsed to zero height.
            var pr = obj.Parent as Grid;
            obj.Height = 0;
            pr.RowDefinitions[Grid.GetRow(obj)].Height = new GridLength(0);
        }
        /// <summary>
        /// Counterpart of HideThisRow(Grid): it sets the grid and its row in the parent Grid to the
        /// same given height.
        /// </summary>
        public static void ShowThisRow(this Grid obj,double height)
        {
            var pr = obj.Parent as Grid;
            obj.Height = height;
            pr.RowDefinitions[Grid.GetRow(obj)].Height = new GridLength(obj.Height);
        }
    }

}
