using lorlaVik.Controls;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    public static partial class Palettes
    {
        /// <summary>
        /// The title label of the row added most recently; every Add method here overwrites it, and
        /// it is shared by all panels.
        /// </summary>
        public static Label LastLabel;
        /// <summary>
        /// Yes/No list row that always goes in grid row 0.
        /// </summary>
        public static DarkCombobox AddYesNoProperty(this GroupProperties gr, string kpath, string name, string def, string title, string tooltip = "", bool ronly = false, bool editable = false)
        {
            var dc = new DarkCombobox();
            dc.kpath = kpath;
            dc.kname = name;
            dc.Value = def;
            dc.lbTitle.Content = title;
            dc.lbTitle.ToolTip = tooltip;
            // Editable also turns on IsReadOnly, so typed text has to match a list item instead of
            // being free text.
            dc.CBList.IsReadOnly = ronly || editable;
            dc.CBList.IsEditable = editable;
            dc.ShowBDist(PickType.None);
            dc.AssignMarkup("Yes", "No");
            gr.GMain.AddControlToGrid(dc, 0);
            LastLabel = dc.lbTitle;
            return dc;
        }

        /// <summary>
        /// Changes the bool default to "Yes" or "No" and then uses the string overload.
        /// </summary>
        public static DarkCombobox AddYesNoProperty(this GroupProperties gr, string kpath, string name, bool def, string title, string tooltip = "", bool ronly = false, bool editable = false)
        {
            return gr.AddYesNoProperty(kpath, name, def ? "Yes" : "No", title, tooltip, ronly, editable);
        }

        /// <summary>
        /// Same as the overload above, but it places the row at the given index, and the default is
        /// "Yes".
        /// </summary>
        public static DarkCombobox AddYesNoProperty(this GroupProperties gr, int row, string title, string tooltip, string name, string kpath, string def = "Yes", bool ronly = false, bool editable = false)
        {
            var dc = new DarkCombobox();
            dc.kpath = kpath;
            dc.kname = name;
            dc.Value = def;
            dc.lbTitle.Content = title;
            dc.lbTitle.ToolTip = tooltip;
            dc.CBList.IsReadOnly = ronly || editable;
            dc.CBList.IsEditable = editable;
            dc.ShowBDist(PickType.None);
            dc.AssignMarkup("Yes", "No");
            gr.GMain.AddControlToGrid(dc, row);
            LastLabel = dc.lbTitle;
            return dc;
        }

        /// <summary>
        /// Lists the integers from min to max, both included, as precision choices. With the
        /// defaults -1 and 5 there are 7 items. If min is greater than max, the list is empty.
        /// </summary>
        public static DarkCombobox AddPrecisionProperty(this GroupProperties gr, string kpath, string name, int def, string title, string tooltip, int min = -1, int max = 5, bool ronly = false, bool editable = false)
        {
            var dc = new DarkCombobox();
            dc.kpath = kpath;
            dc.kname = name;
            dc.Value = def.ToString();
            dc.lbTitle.Content = title;
            dc.lbTitle.ToolTip = tooltip;
            dc.CBList.IsReadOnly = ronly || editable;
            dc.Minval = min;
            dc.Maxval = max;
            dc.CBList.IsEditable = editable;

            dc.ShowBDist(PickType.None);
            List<object> objs = new List<object>();
            // The list is built from Minval and Maxval after they have been set, so the items
            // match the stored range.
            for (int i = Convert.ToInt32(dc.Minval); i <= Convert.ToInt32(dc.Maxval); i++)
            {
                objs.Add(i);
            }
            dc.AssignMarkup(objs);
            gr.GMain.AddControlToGrid(dc);
            LastLabel = dc.lbTitle;
            return dc;
        }

        /// <summary>
        /// Makes a control of type T with its parameterless constructor, so T must have one.
        /// </summary>
        public static T AddProperty1<T>(this GroupProperties gr, string title, string tooltip, string name, string value, IEnumerable<object> values, bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            var dc = (T)Activator.CreateInstance(typeof(T));
            // Plain buttons show the value as their caption; DarkButton is excluded, so it handles
            // its own content.
            if (dc is System.Windows.Controls.Primitives.ButtonBase b && b is not DarkButton)
            {
                b.Content = value;
            }
            dc.ToPiMarkup(name, value, ronly, editable);
            var lb = new Label() { Content = title };
            lb.ToolTip = tooltip;
            ToolTipService.SetToolTip(dc, tooltip);
            dc.AssignMarkup(values);
            // The control and its label are added to the same row index, with the control added
            // first; -1 is passed on as is.
            gr.GMain.AddControlToGrid(dc, row);
            gr.GMain.AddControlToGrid(lb, row);
            LastLabel = lb;
            return dc;
        }

        /// <summary>
        /// A button row whose only list value is its own caption.
        /// </summary>
        public static Button AddButton(this GroupProperties gr, string title, string tooltip, string name, string value, bool ronly = false, bool editable = true, int row = -1)
        {
            return gr.AddProperty1<DarkButton>(title, tooltip, name, value, new[] { value }, ronly, editable, row);
        }

        /// <summary>
        /// Collapsible section: clicking the header shows or hides the inner grid, and that grid is
        /// returned for filling.
        /// </summary>
        public static Grid AddGrid(this GroupProperties gr, string name)
        {
            var ss = new lhProperty();
            ss.kpath = name;
            // Empty value, and the text box and splitter are hidden, so only the header can be
            // seen.
            ss.Value = "";
            var dbo = new Grid();
            ss.Contents = dbo;
            ss.Splitter.Visibility = Visibility.Collapsed;
            ss.TB.Visibility = Visibility.Collapsed;
            ss.MouseLeftButtonUp += (s, e) =>
            {
                ss.Contents.Visibility = ss.Contents.Visibility == Visibility.Collapsed ? Visibility.Visible : Visibility.Collapsed;
            };
            gr.GMain.AddControlToGrid(ss);
            return dbo;
        }

        /// <summary>
        /// The value is the last part of kpath after the final backslash. For example, "A\\B\\C"
        /// gives "C"; a path with no backslash gives the whole string.
        /// </summary>
        public static T AddProperty1<T>(this GroupProperties gr, string kpath, string kname, string title, string tooltip = "", bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {
            var a = kpath.Split('\\');
            string k = a[a.Length - 1];
            return gr.AddProperty1<T>(title, tooltip, kname, k, _values, ronly, editable);
        }

        /// <summary>
        /// def is not used here; the value comes from kpath.
        /// </summary>
        public static T AddProperty<T>(this GroupProperties gr, string kpath, string kname, object def, string title, string tooltip = "", bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {
            T dc = gr.AddProperty1<T>(kpath, kname, title, tooltip, ronly, editable, _values);

            return dc;
        }

        /// <summary>
        /// def becomes the shown value through ToProper, and the row index is passed on.
        /// </summary>
        public static T AddProperty<T>(this GroupProperties gr, string kpath, string kname, object def, string title,
            string tooltip,
            IEnumerable<object> _values,
            bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            T dc = gr.AddProperty1<T>(title, tooltip, kname, def.ToProper(), _values, ronly, editable, row);
            return dc;
        }

        /// <summary>
        /// For plain buttons, the markup is applied only when the value is empty. Other controls
        /// always get it.
        /// </summary>
        public static T AddProperty<T>(this GroupProperties gr, int row, string title, string tooltip, string name, string value, bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {
            var dc = (T)Activator.CreateInstance(typeof(T));
            if (dc is System.Windows.Controls.Primitives.ButtonBase b && b is not DarkButton)
            {
                b.Content = value;
                if (value == "")
                {
                    dc.ToPiMarkup(name, value);

                }
                b.ToolTip = tooltip;

            }
            else
            {
                dc.ToPiMarkup(name, value);
            }
            var lb = new Label() { Content = title };
            lb.ToolTip = tooltip;
            ToolTipService.SetToolTip(dc, tooltip);

            // An empty list leaves any items already on the control as they are, and DarkButton
            // never gets a list.
            if (_values.Length > 0)
            {
                if (dc is not DarkButton)
                {
                    dc.AssignMarkup(_values);
                }
            }
            gr.GMain.AddControlToGrid(dc, row);
            gr.GMain.AddControlToGrid(lb, row);
            LastLabel = lb;
            return dc;
        }

        /// <summary>
        /// Add a <see cref="DarkCombobox"/> Yes/No
        /// </summary>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="kpath">Name Filter</param>
        /// <param name="name">Name of the property</param>
        /// <param name="def">Default value as <see cref="string"/></param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <returns><see cref="DarkCombobox"/> Yes/No</returns>
        public static DarkCombobox AddYesNoProperty(this Grid gr, string kpath, string name, string def, string title, string tooltip = "", bool ronly = false, bool editable = false)
        {
            // Same as the GroupProperties overload, but it adds straight to the grid passed in.
            var dc = new DarkCombobox();
            dc.kpath = kpath;
            dc.kname = name;
            dc.Value = def;
            dc.lbTitle.Content = title;
            dc.lbTitle.ToolTip = tooltip;
            dc.CBList.IsReadOnly = ronly || editable;
            dc.CBList.IsEditable = editable;
            dc.ShowBDist(PickType.None);
            dc.AssignMarkup("Yes", "No");
            gr.AddControlToGrid(dc, 0);
            LastLabel = dc.lbTitle;
            return dc;
        }

        /// <summary>
        /// Add a <see cref="DarkCombobox"/> Yes/No
        /// </summary>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="kpath">Name Filter</param>
        /// <param name="name">Name of the property</param>
        /// <param name="def">Default value as <see cref="bool"/></param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <returns><see cref="DarkCombobox"/> Yes/No</returns>
        public static DarkCombobox AddYesNoProperty(this Grid gr, string kpath, string name, bool def, string title, string tooltip = "", bool ronly = false, bool editable = false)
        {
            return gr.AddYesNoProperty(kpath, name, def ? "Yes" : "No", title, tooltip, ronly, editable);
        }

        /// <summary>
        /// Add a <see cref="DarkCombobox"/> Yes/No
        /// </summary>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="row">Row index where to inserte the property</param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="name">Name of the property</param>
        /// <param name="kpath">Name Filter</param>
        /// <param name="def">Default value as <see cref="string"/></param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <returns><see cref="DarkCombobox"/> Yes/No</returns>
        public static DarkCombobox AddYesNoProperty(this Grid gr, int row, string title, string tooltip, string name, string kpath, string def = "Yes", bool ronly = false, bool editable = false)
        {
            var dc = new DarkCombobox();
            dc.kpath = kpath;
            dc.kname = name;
            dc.Value = def;
            dc.lbTitle.Content = title;
            dc.lbTitle.ToolTip = tooltip;
            dc.CBList.IsReadOnly = ronly || editable;
            dc.CBList.IsEditable = editable;
            dc.ShowBDist(PickType.None);
            dc.AssignMarkup("Yes", "No");
            gr.AddControlToGrid(dc, row);
            LastLabel = dc.lbTitle;
            return dc;
        }

        /// <summary>
        /// Add a <see cref="DarkCombobox"/> with a list of decimals as unit <see cref="int"/>
        /// </summary>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="kpath">Name Filter</param>
        /// <param name="name">Name of the property</param>
        /// <param name="def">Default value as <see cref="int"/></param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="min">Minimum decimal</param>
        /// <param name="max">Maximum decimal</param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <returns><see cref="DarkCombobox"/></returns>
        public static DarkCombobox AddPrecisionProperty(this Grid gr, string kpath, string name, int def, string title, string tooltip, int min = -1, int max = 5, bool ronly = false, bool editable = false)
        {
            var dc = new DarkCombobox();
            dc.kpath = kpath;
            dc.kname = name;
            dc.Value = def.ToString();
            dc.lbTitle.Content = title;
            dc.lbTitle.ToolTip = tooltip;
            dc.CBList.IsReadOnly = ronly || editable;
            dc.Minval = min;
            dc.Maxval = max;
            dc.CBList.IsEditable = editable;

            dc.ShowBDist(PickType.None);
            List<object> objs = new List<object>();
            // The items run from Minval to Maxval, both included.
            for (int i = Convert.ToInt32(dc.Minval); i <= Convert.ToInt32(dc.Maxval); i++)
            {
                objs.Add(i);
            }
            dc.AssignMarkup(objs);
            gr.AddControlToGrid(dc);
            LastLabel = dc.lbTitle;
            return dc;
        }

        /// <summary>
        /// Add a <see cref="T"/> type property with a list of values
        /// </summary>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="name">Name of the property</param>
        /// <param name="value">Value as <see cref="string"/> of the property</param>
        /// <param name="values">List of values</param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <param name="row"><see cref="Grid"/> row index</param>
        /// <returns><see cref="T"/> type property</returns>
        public static T AddProperty1<T>(this Grid gr, string title, string tooltip, string name, string value, IEnumerable<object> values, bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            // T must have a parameterless constructor.
            var dc = (T)Activator.CreateInstance(typeof(T));
            if (dc is System.Windows.Controls.Primitives.ButtonBase b && b is not DarkButton)
            {
                b.Content = value;
            }
            dc.ToPiMarkup(name, value, ronly, editable);
            var lb = new Label() { Content = title };
            lb.ToolTip = tooltip;
            ToolTipService.SetToolTip(dc, tooltip);
            dc.AssignMarkup(values);
            gr.AddControlToGrid(dc, row);
            gr.AddControlToGrid(lb, row);
            LastLabel = lb;
            return dc;
        }

        /// <summary>
        /// Add a <see cref="T"/> type property
        /// </summary>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="name">Name of the property</param>
        /// <param name="value">Value as <see cref="string"/> of the property</param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <param name="row"><see cref="Grid"/> row index</param>
        /// <returns><see cref="T"/> type property</returns>
        public static T AddProperty1<T>(this Grid gr, string title, string tooltip, string name, string value, bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            // Same as the overload with a values list, but no list of items is assigned.
            var dc = (T)Activator.CreateInstance(typeof(T));
            if (dc is System.Windows.Controls.Primitives.ButtonBase b && b is not DarkButton)
            {
                b.Content = value;
            }
            dc.ToPiMarkup(name, value, ronly, editable);
            var lb = new Label() { Content = title };
            lb.ToolTip = tooltip;
            ToolTipService.SetToolTip(dc, tooltip);
            gr.AddControlToGrid(dc, row);
            gr.AddControlToGrid(lb, row);
            LastLabel = lb;
            return dc;
        }

        /// <summary>
        /// Add a <see cref="T"/> type property with a list of values
        /// </summary>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="kpath">Name Filter</param>
        /// <param name="kname">Name of the property</param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <param name="_values">Defualt value as <see cref="string"/> of the property and list of a values</param>
        /// <returns><see cref="T"/> type property</returns>
        public static T AddProperty1<T>(this Grid gr, string kpath, string kname, string title, string tooltip = "", bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {
            // The last part after the final backslash becomes the shown value.
            var a = kpath.Split('\\');
            string k = a[a.Length - 1];
            return gr.AddProperty1<T>(title, tooltip, kname, k, _values, ronly, editable);
        }

        /// <summary>
        /// Add a <see cref="T"/> type property with a list of values
        /// </summary>
        /// <typeparam name="T"><see cref="Type"/> to add</typeparam>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="kpath">Name Filter</param>
        /// <param name="kname">Name of the property</param>
        /// <param name="def">Default value as <see cref="object"/> of the property</param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <param name="_values">Defualt value as <see cref="string"/> of the property and list of a values</param>
        /// <returns><see cref="T"/> type property</returns>
        public static T AddProperty<T>(this Grid gr, string kpath, string kname, object def, string title, string tooltip = "", bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {
            // def is not used; the value comes from kpath.
            T dc = gr.AddProperty1<T>(kpath, kname, title, tooltip, ronly, editable, _values);

            return dc;
        }

        /// <summary>
        /// Add a <see cref="T"/> type property with a list of values
        /// </summary>
        /// <typeparam name="T"><see cref="Type"/> to add</typeparam>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="kpath">Name Filter</param>
        /// <param name="kname">Name of the property</param>
        /// <param name="def">Default value as <see cref="object"/> of the property</param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="_values">List of a values</param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <param name="row"><see cref="Grid"/> row index</param>
        /// <returns><see cref="T"/> type property</returns>
        public static T AddProperty<T>(this Grid gr, string kpath, string kname, object def, string title,
            string tooltip,
            IEnumerable<object> _values,
            bool ronly = false, bool editable = true, int row = -1) where T : DependencyObject
        {
            // def is changed to text with ToProper and shown as the value.
            T dc = gr.AddProperty1<T>(title, tooltip, kname, def.ToProper(), _values, ronly, editable, row);
            return dc;
        }

        /// <summary>
        /// Add a <see cref="T"/> type property with a list of values
        /// </summary>
        /// <typeparam name="T"><see cref="Type"/> to add</typeparam>
        /// <param name="gr"><see cref="Grid"/> container</param>
        /// <param name="row"><see cref="Grid"/> row index</param>
        /// <param name="title">Title of the property</param>
        /// <param name="tooltip">Tooltip for the property propmpt</param>
        /// <param name="name">Name of the property</param>
        /// <param name="value">Value as <see cref="string"/> of the property</param>
        /// <param name="ronly">Read Only</param>
        /// <param name="editable">Allow edit the value of the property</param>
        /// <param name="_values">List of a values</param>
        /// <returns><see cref="T"/> type property</returns>
        public static T AddProperty<T>(this Grid gr, int row, string title, string tooltip, string name, string value, bool ronly = false, bool editable = true, params object[] _values) where T : DependencyObject
        {
            // For plain buttons, the markup is applied only when the value is empty.
            var dc = (T)Activator.CreateInstance(typeof(T));
            if (dc is System.Windows.Controls.Primitives.ButtonBase b && b is not DarkButton)
            {
                b.Content = value;
                if (value == "")
                {
                    dc.ToPiMarkup(name, value);

                }
                b.ToolTip = tooltip;

            }
            else
            {
                dc.ToPiMarkup(name, value);
            }
            var lb = new Label() { Content = title };
            lb.ToolTip = tooltip;
            ToolTipService.SetToolTip(dc, tooltip);

            // DarkButton never gets a list, and an empty list leaves the items as they are.
            if (_values.Length > 0)
            {
                if (dc is not DarkButton)
                {
                    dc.AssignMarkup(_values);
                }
            }
            gr.AddControlToGrid(dc, row);
            gr.AddControlToGrid(lb, row);
            LastLabel = lb;
            return dc;
        }
    }
}
