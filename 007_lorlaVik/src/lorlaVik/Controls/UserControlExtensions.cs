/*
 * Extension methods that move values between plain objects and property controls. Controls are
 * matched by dictionary key, by the name prefix + expander name + property name, or by kname.
 * Booleans travel as "Yes" or "No" through the dictionary and control readers. Strings are
 * converted to a property's type with Convert.ChangeType. Other helpers fill combo boxes from a
 * TBLib library and show or hide a grid's first row.
 */
using lorlaVik.AutoCad.Tbls;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    public static class PaletteSetExtensions
    {
        /// <summary>
        /// Gives each combo box the same library items and pick type.
        /// </summary>
        public static void AssignChange(this TBType tbt, params DarkCombobox[] dcbs)
        {
            foreach (var dcb in dcbs)
            {
                dcb.AssignChange(tbt);
            }
        }

        public static void AssignChange(this DarkCombobox d, TBType tbt)
        {
            {
                // The library list is copied into a List<object> so it can go to AssignMarkup.
                d.AssignMarkup(TBLib.TBLibraries[tbt].GetList().ToList<object>());
            }
            // CAejeP picks a block (Block1); every other table type uses Emptyblock.
            d.ShowBDist(tbt == TBType.CAejeP ? PickType.Block1 : PickType.Emptyblock);
        }
    }

    public static partial class Palettes
    {
        #region ReadProperties

        /// <summary>
        /// Only public properties whose name is a key are set. A matching key must belong to a
        /// writable property, because SetValue needs a setter.
        /// </summary>
        public static void ReadProperties(this object obj, Dictionary<string, Control> Pros)
        {
            foreach (var item in obj.GetType().GetProperties())
            {
                if (Pros.ContainsKey(item.Name))
                {
                    item.SetValue(obj, Pros[item.Name].ReadProperty(item.PropertyType));
                }
            }
        }

        #endregion ReadProperties

        #region UpdateControls

        /// <summary>
        /// A bool property becomes "Yes" or "No"; other values go through string concatenation, so
        /// null becomes "". A bool? property is not typeof(bool) and shows "True" instead.
        /// </summary>
        public static void UpdateUI(this object obj, Dictionary<string, Control> Pros)
        {
            foreach (var item in obj.GetType().GetProperties())
            {
                if (Pros.ContainsKey(item.Name))
                {
                    Pros[item.Name].SetValue(item.PropertyType == typeof(bool) ?
                    (((bool)item.GetValue(obj!)!) ? "Yes" : "No") : (item.GetValue(obj) + ""));
                }
            }
        }

        /// <summary>
        /// Only DarkCombobox children are searched, within each Expander in order, and the first
        /// match wins. Example: prefix "p", expander "Gen" and Name "Width" look for "pGenWidth".
        /// With no match the result is "".
        /// </summary>
        public static string ReadProperty(this UIElement ui, string Name, string prefix = "")
        {
            var ns = ui.FindLogicalChild<System.Windows.Controls.Expander>();
            foreach (var n in ns)
            {
                var ss = ui.FindFirstLogicalChildByName<DarkCombobox>(prefix + n.Name + Name);
                if (ss != null)
                {
                    return ss.Value;
                }
            }
            return "";
        }

        /// <summary>
        /// Only the exact text "Yes" reads as true. The int and double branches do the same as the
        /// general case. Convert.ChangeType uses the current culture and throws on text it cannot
        /// parse, such as "" for int. Any other control type yields default(T).
        /// </summary>
        public static T ReadProperty<T>(this Control o)
        {
            if (o is DarkCombobox dw)
            {
                if (typeof(T) == typeof(bool))
                {
                    return (T)(object)(dw.Value == "Yes");
                }
                else if (typeof(T) == typeof(int))
                {
                    return (T)Convert.ChangeType(dw.Value, typeof(T));
                }
                else if (typeof(T) == typeof(double))
                {
                    return (T)Convert.ChangeType(dw.Value, typeof(T));
                }
                return (T)Convert.ChangeType(dw.Value, typeof(T));
            }
            else if (o is TextBoxWithGetDist tb)
            {
                if (typeof(T) == typeof(bool))
                {
                    return (T)(object)(tb.Value == "Yes");
                }
                else if (typeof(T) == typeof(int))
                {
                    return (T)Convert.ChangeType(tb.Value, typeof(T));
                }
                else if (typeof(T) == typeof(double))
                {
                    return (T)Convert.ChangeType(tb.Value, typeof(T));
                }
                return (T)Convert.ChangeType(tb.Value, typeof(T));
            }
            return default;
        }

        public static void UpdateKpath(this Dictionary<string, Control> Pros, string kpathnew)
        {
            // The keys are copied first, and only DarkCombobox and TextBoxWithGetDist entries are
            // updated. No default is passed, so the base UpdateKpath stores the current Value as
            // defaultValue.
            var kp = Pros.Select(x => x.Key).ToList();
            for (int i = 0; i < kp.Count; i++)
            {
                if (Pros[kp[i]] is DarkCombobox dc)
                {
                    dc.UpdateKpath(kpathnew);
                }
                else if (Pros[kp[i]] is TextBoxWithGetDist tb)
                {
                    tb.UpdateKpath(kpathnew);
                }
            }
        }

        public static T ReadProperty<T>(this Dictionary<string, Control> Pros, string name)
        {
            // A missing name throws KeyNotFoundException from the dictionary indexer.
            return Pros[name].ReadProperty<T>();
        }

        /// <summary>
        /// Non-generic twin of ReadProperty&lt;T&gt; that returns a boxed value, used by
        /// ReadProperties. Other control types give null.
        /// </summary>
        public static object ReadProperty(this Control o, Type getindex)
        {
            if (o is DarkCombobox dw)
            {
                if (getindex == typeof(bool))
                {
                    return dw.Value == "Yes";
                }
                else if (getindex == typeof(int))
                {
                    return Convert.ChangeType(dw.Value, typeof(int));
                }
                else if (getindex == typeof(double))
                {
                    return Convert.ChangeType(dw.Value, typeof(double));
                }
                return Convert.ChangeType(dw.Value, getindex);
            }
            else if (o is TextBoxWithGetDist tb)
            {
                if (getindex == typeof(bool))
                {
                    return tb.Value == "Yes";
                }
                else if (getindex == typeof(int))
                {
                    return Convert.ChangeType(tb.Value, typeof(int));
                }
                else if (getindex == typeof(double))
                {
                    return Convert.ChangeType(tb.Value, typeof(double));
                }
                return Convert.ChangeType(tb.Value, getindex);
            }
            return default;
        }


        /// <summary>
        /// Every writable public property gets a value. When no control matches, the text is "",
        /// and a property that is not a string is left as it is.
        /// </summary>
        public static void ReadUI(this object obj, UIElement ui, string prefix = "")
        {
            PropertyInfo[] properties = obj.GetType().GetProperties();
            foreach (var item in properties)
            {
                if (!item.CanWrite) continue;
                // The lookup follows ReadProperty(UIElement, ...), so only DarkCombobox values are
                // read.
                var ss = ui.ReadProperty(item.Name, prefix);
                if (ss == "" && item.PropertyType != typeof(string)) continue;
                item.SetValue(obj, Convert.ChangeType(ss, item.PropertyType));
            }
        }

        public static void UpdateUI(this object obj, UIElement ui, string prefix = "")
        {
            var ns = ui.FindLogicalChild<System.Windows.Controls.Expander>();
            var properties = obj.GetType().GetProperties();
            foreach (var n in ns)
            {
                foreach (var item in properties)
                {
                    // For an indexed property, the type of its first index parameter is appended.
                    // Example: Item(int) looks for the name "ItemSystem.Int32".
                    string name = (item.GetIndexParameters().Length > 0) ? item.Name + item.GetIndexParameters().First().ParameterType : item.Name;
                    var ss = ui.FindFirstLogicalChildByName<DarkCombobox>(prefix + n.Name + name);
                    if (ss != null)
                    {
                        // Concatenation turns a bool into "True" or "False" here, unlike the
                        // dictionary overload.
                        ss.Value = (item.GetValue(obj!)!) + "";
                    }
                }
            }
        }

        public static void SetValue(this Control o, string val)
        {
            // Other control types are ignored.
            if (o is DarkCombobox dw)
            {
                dw.Value = val;
            }
            else if (o is TextBoxWithGetDist tb)
            {
                tb.Value = val;
            }
            else if (o is Button b)
            {
                b.Content = val;
            }
        }

        public static void UpdateUI(this object obj, params object[] objs)
        {
            // Arguments come in pairs: a string value followed by its control. Each even position
            // must therefore hold a string for the cast to succeed.
            if (objs.Length % 2 != 0)
            {
                throw new ArgumentException("Invalid number of arguments. Expecting 'Name' followed by an 'Object'.");
            }

            for (int i = 0; i < objs.Length; i += 2)
            {
                var v = (string)objs[i];
                var o = objs[i + 1];
                if (o is TextBoxWithGetDist tb)
                {
                    tb.Value = v;
                }
                if (o is DarkCombobox dw)
                {
                    dw.Value = v;
                }
            }
            // This pass runs after the pairs and overwrites any control whose kname matches a
            // property. Example: ("5", tb) with tb.kname "Width" and obj.Width 7 ends as "7". The
            // string arguments fail both type tests and are skipped.
            var properties = obj.GetType().GetProperties();
            foreach (var item in properties)
            {
                foreach (var ss in objs)
                {
                    if (ss is TextBoxWithGetDist tb)
                    {
                        if (tb.kname == item.Name)
                        {
                            tb.Value = (item.GetValue(obj)) + "";
                        }
                    }
                    else if (ss is DarkCombobox dw)
                    {
                        if (dw.kname == item.Name)
                        {
                            dw.Value = (item.GetValue(obj)!) + "";
                        }
                    }
                }
            }
        }
        #endregion UpdateControls

        #region Visibility Rows

        public static void ShowThisRow(this System.Windows.Controls.Control obj, bool dk)
        {
            if (dk)
            {
                ShowThisRow(obj, 25);
            }
            else
            {
                // A null parent is passed on and ignored by HideThisRow.
                HideThisRow(obj.GetParent<DarkCombobox>()?.GR);
            }
        }

        public static void ShowThisRow(this System.Windows.Controls.Control obj, double height = 25)
        {
            var ss = obj.GetParent<DarkCombobox>();
            if (ss != null)
            {
                if (ss.GR != null)
                {
                    // Setting MinHeight, Height and MaxHeight to one value fixes row 0 at that
                    // height. The grid must have at least one RowDefinition.
                    ss.GR.RowDefinitions[0].MinHeight = height;
                    ss.GR.RowDefinitions[0].Height = new GridLength(height);
                    ss.GR.RowDefinitions[0].MaxHeight = height;
                    ss.GR.RowDefinitions[0].UpdateLayout();
                    ss.GR.Visibility = Visibility.Visible;
                }
            }
        }

        public static void HideThisRow(this System.Windows.Controls.Grid obj)
        {
            if (obj != null)
            {
                // Zeroing all three limits keeps the row at no height whatever its content. The
                // grid is also collapsed, and a null grid is ignored.
                obj.RowDefinitions[0].MinHeight = 0;
                obj.RowDefinitions[0].Height = new GridLength(0);
                obj.RowDefinitions[0].MaxHeight = 0;
                obj.RowDefinitions[0].UpdateLayout();
                obj.Visibility = Visibility.Collapsed;
            }
        }

        public static void ShowThisRow(this System.Windows.Controls.Grid obj, double height)
        {
            if (obj != null)
            {
                // The inverse of HideThisRow, for a grid already in hand.
                obj.RowDefinitions[0].MinHeight = height;
                obj.RowDefinitions[0].Height = new GridLength(height);
                obj.RowDefinitions[0].MaxHeight = height;
                obj.RowDefinitions[0].UpdateLayout();
                obj.Visibility = Visibility.Visible;
            }
        }

        #endregion Visibility Rows

    }

}
