/*
 * Extension and helper methods that tie WPF controls in an AutoCAD add-in to stored settings and
 * drawing data. Check boxes, expanders and grid splitters read their saved state through Regs,
 * apply it, and attach handlers that write every later change back, so a setting survives between
 * sessions. Tree searches find named or typed children in the logical or visual tree. Other
 * helpers read block, layer and dimension style names from AutoCAD UI bindings or from drawing
 * symbol tables, build colour brushes, and fill or save combo boxes.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using lorlaVik.Controls;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using TextBox = System.Windows.Controls.TextBox;
using System.ComponentModel;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Windows.Data;
using System.Windows.Controls.Primitives;
using Autodesk.AutoCAD.Windows;
using Acad = Autodesk.AutoCAD.ApplicationServices.Application;
using ComboBox = System.Windows.Controls.ComboBox;
using DocumentCollectionEventHandler = Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventHandler;
using lorlaVik.AutoCad;

namespace lorlaVik.WPFs
{
    public static class WPFExtensions
    {
        /// <summary>
        /// GetCellContent gives the element shown for the item in that column, and its Parent is
        /// the cell; when no content exists for the item the result is null.
        /// </summary>
        public static DataGridCell GetDataGridCell(this DataGridCellInfo cellInfo)
        {
            var cellContent = cellInfo.Column.GetCellContent(cellInfo.Item);
            if (cellContent != null)
                return (DataGridCell)cellContent.Parent;
            return null;
        }

        /// <summary>
        /// The key name defaults to the check box's Name. The label is swapped only for the
        /// non-empty texts passed in, and a null (indeterminate) state is saved as false.
        /// </summary>
        public static void AssignUpdater(this CheckBox cb, string kpath, string _kname = "", bool def = true, string textiftrue = "", string textiffalse = "")
        {
            var kname = _kname != "" ? _kname : cb.Name;

            // The stored state is applied before the handlers are attached, so loading it writes
            // nothing back.
            cb.IsChecked = Regs.Get(kpath, kname, def, RegTFType.YesNo);
            if (cb.IsChecked == true && textiftrue != "") cb.Content = textiftrue;
            if (cb.IsChecked != true && textiffalse != "") cb.Content = textiffalse;

            cb.Checked += (s, e) =>
            {
                Regs.Set(kpath, kname, cb.IsChecked == true, RegTFType.YesNo);
                if (textiftrue != "") cb.Content = textiftrue;
            };
            cb.Unchecked += (s, e) =>
            {
                Regs.Set(kpath, kname, cb.IsChecked == true, RegTFType.YesNo);
                if (textiffalse != "") cb.Content = textiffalse;
            };
        }

        /// <summary>
        /// Pairs each Expander with the Grid that directly follows it in objs: for [ex1, g1, ex2,
        /// g2] the pairs are (ex1, g1) and (ex2, g2), while (g1, ex2) is skipped. Each expander's
        /// state is stored under its own Name directly in kpath.
        /// </summary>
        public static void AssignExpanderOld(this Grid gbMain, string kpath, params object[] objs)
        {
            if (objs.Length > 1)
            {
                for (int n = 0; n < objs.Length - 1; n++)
                {
                    (Expander ex, Grid g) pair;
                    if (objs[n] is Expander && objs[n + 1] is Grid)
                    {
                        pair.ex = (Expander)objs[n];
                        pair.g = (Grid)objs[n + 1];

                        // A grid whose parent is not a Grid has its row looked up in gbMain
                        // instead.
                        Grid gbParent = pair.g.Parent as Grid;
                        if (gbParent == null) gbParent = gbMain;
                        // Sums each row's Height.Value plus 2. Rows of 20, 20 and 30 pixels give
                        // 72. Star and Auto rows add their factor (1 for Auto), not a pixel size.
                        // An expander collapsed in the markup starts at 0.
                        pair.g.Height = pair.ex.IsExpanded ? pair.g.RowDefinitions.Select(x => x.Height.Value).Sum() + 2 : 0;
                        // The parent row is given the same fixed pixel height as the grid, so the
                        // row grows and shrinks with it.
                        gbParent.RowDefinitions[Grid.GetRow(pair.g)].Height = new GridLength(pair.g.Height);
                        pair.ex.Expanded += (s, e) =>
                        {
                            Regs.Set(kpath, pair.ex.Name, pair.ex.IsExpanded, RegTFType.YesNo);
                            pair.g.Height = pair.g.RowDefinitions.Select(x => x.Height.Value).Sum() + 2;
                            gbParent.RowDefinitions[Grid.GetRow(pair.g)].Height = new GridLength(pair.g.Height);
                        };
                        pair.ex.Collapsed += (s, e) =>
                        {
                            Regs.Set(kpath, pair.ex.Name, pair.ex.IsExpanded, RegTFType.YesNo);
                            pair.g.Height = 0;
                            gbParent.RowDefinitions[Grid.GetRow(pair.g)].Height = new GridLength(pair.g.Height);

                        };
                        // Set after the handlers are attached, so a change from the current state
                        // runs them and sizes the row; without a change the row keeps the size
                        // set above.
                        pair.ex.IsExpanded = Regs.Get(kpath, pair.ex.Name, true, RegTFType.YesNo);
                    }
                }
            }
        }
        /// <summary>
        /// Shows or hides the row just below each GroupProperties item: Auto height when expanded,
        /// 0 pixels when collapsed. The parent grid must have a row at the item's row + 1. Items of
        /// other types in objs are ignored.
        /// </summary>
        public static void AssignExpanderNextRow(this Grid gbMain, string _kpath, params object[] objs)
        {
            if (objs == null || objs.Length == 0) return;

            UserControl uc = gbMain.GetParentControl<UserControl>();
            // With no enclosing UserControl the settings share the fixed subkey "Expander".
            string ucname = uc == null ? "Expander" : uc.GetType().Name;

            // A base path of "Settings" inside a control of type MainPanel gives
            // "Settings\MainPanel", so each control type keeps its own expander states.
            string kpath = _kpath + "\\" + ucname;

            for (int i = 0; i < objs.Length; i++)
            {
                var obj = objs[i];

                if (obj is GroupProperties gp)
                {
                    Grid gbParent = gp.Parent as Grid;
                    if (gbParent == null) gbParent = gbMain;

                    gp.EX.Expanded += (s, e) =>
                    {
                        Regs.Set(kpath, gp.Name, gp.EX.IsExpanded, RegTFType.YesNo);
                        gbParent.RowDefinitions[Grid.GetRow(gp) + 1].Height = new GridLength(1, GridUnitType.Auto);
                    };

                    gp.EX.Collapsed += (s, e) =>
                    {
                        Regs.Set(kpath, gp.Name, gp.EX.IsExpanded, RegTFType.YesNo);
                        gbParent.RowDefinitions[Grid.GetRow(gp) + 1].Height = new GridLength(0, GridUnitType.Pixel);
                    };

                    // Setting IsExpanded after the handlers are attached runs them only when the
                    // stored state differs from the current one.
                    gp.EX.IsExpanded = Regs.Get(kpath, gp.Name, true, RegTFType.YesNo);
                    // Sizes the row directly as well, because an unchanged state raises no event.
                    gbParent.RowDefinitions[Grid.GetRow(gp) + 1].Height = gp.EX.IsExpanded ? new GridLength(1, GridUnitType.Auto) : new GridLength(0, GridUnitType.Pixel);
                }
            }
        }

        /// <summary>
        /// Each Expander followed by a Grid controls that grid's own row, Auto or 0 pixels. The
        /// stored key joins both names, such as "exMain.gbMain", so one expander used with two
        /// grids keeps two states. GroupProperties items pass the combined path on to their own
        /// AssignExpander.
        /// </summary>
        public static void AssignExpander(this Grid gbMain, string _kpath, params object[] objs)
        {
            if (objs == null || objs.Length == 0) return;

            UserControl uc = gbMain.GetParentControl<UserControl>();
            string ucname = uc == null ? "Expander" : uc.GetType().Name;

            string kpath = _kpath + "\\" + ucname;

            for (int i = 0; i < objs.Length; i++)
            {
                // The bound check stops objs[i + 1] from reading past the end. A grid already used
                // as the second half of a pair is met again at i + 1, where it matches neither
                // branch.
                if (i < objs.Length - 1 && objs[i] is Expander ex && objs[i + 1] is Grid g)
                {
                    Grid gbParent = g.Parent as Grid;
                    if (gbParent == null) gbParent = gbMain;

                    ex.Expanded += (s, e) =>
                    {
                        Regs.Set(kpath, ex.Name + "." + g.Name, ex.IsExpanded, RegTFType.YesNo);
                        gbParent.RowDefinitions[Grid.GetRow(g)].Height = new GridLength(1, GridUnitType.Auto);
                    };
                    ex.Collapsed += (s, e) =>
                    {
                        Regs.Set(kpath, ex.Name + "." + g.Name, ex.IsExpanded, RegTFType.YesNo);
                        gbParent.RowDefinitions[Grid.GetRow(g)].Height = new GridLength(0, GridUnitType.Pixel);
                    };
                    // No row size is set here, so when the stored state equals the current one the
                    // row keeps the height it had before.
                    ex.IsExpanded = Regs.Get(kpath, ex.Name + "." + g.Name, true, RegTFType.YesNo);
                }
                else if (objs[i] is GroupProperties gp) { gp.AssignExpander(kpath); }
            }
        }

        /// <summary>
        /// Shares one pair of star widths among several splitters in matching grids. The splitter
        /// must sit between two columns, since column - 1 and column + 1 are used. With c1 = 1 and
        /// c2 = 3 the left column gets 1* and the right 3*.
        /// </summary>
        public static void AssignSplitter(this List<GridSplitter> spls, string kpath, string kname, double c1, double c2)
        {
            List<double> splitterwidth = Regs.Get(kpath, kname, $"{c1},{c2}").SplitToDouble();
            // A stored value that yields fewer than two numbers is replaced with the defaults.
            if (splitterwidth.Count < 2) Regs.Set(kpath, kname, $"{c1},{c2}");

            // Read again so the loop sees the defaults if they were just written.
            splitterwidth = Regs.Get(kpath, kname, $"{c1},{c2}").SplitToDouble();
            foreach (var splt in spls)
            {
                if (splitterwidth.Count >= 2)
                {
                    var gbGrammar = splt.GetParentControl<Grid>();
                    int spltcolumn = Grid.GetColumn(splt);
                    gbGrammar.ColumnDefinitions[spltcolumn - 1].Width = new GridLength(splitterwidth[0], GridUnitType.Star);
                    gbGrammar.ColumnDefinitions[spltcolumn + 1].Width = new GridLength(splitterwidth[1], GridUnitType.Star);
                }
                // On each drag step the dragged splitter's neighbour widths are saved and copied
                // to the same column indices in every other splitter's grid, keeping all the grids
                // in line.
                splt.DragDelta += new DragDeltaEventHandler((s1, e1) =>
                {
                    if (s1 is GridSplitter s)
                    {
                        var gb = s.GetParentControl<Grid>();
                        int column = Grid.GetColumn(s);
                        // The saved numbers are the Width.Value of each column, whatever unit the
                        // drag has left it in.
                        Regs.Set(kpath, kname, $"{gb.ColumnDefinitions[column - 1].Width.Value},{gb.ColumnDefinitions[column + 1].Width.Value}");
                        foreach (var opt in spls.Except(s))
                        {
                            var gbx = opt.GetParentControl<Grid>();
                            gbx.ColumnDefinitions[column - 1].Width = gb.ColumnDefinitions[column - 1].Width;
                            gbx.ColumnDefinitions[column + 1].Width = gb.ColumnDefinitions[column + 1].Width;
                        }
                    }
                });
            }
        }

        /// <summary>
        /// Collects every logical descendant of type T first, then returns the first with the given
        /// Name, or null when there is none.
        /// </summary>
        public static T GetLogicalChild<T>(this DependencyObject parent, string childname) where T : DependencyObject
        {
            var logicalCollection = new List<T>();
            parent.GetLogicalChildCollection(logicalCollection);
            // Only FrameworkElement children can match by name, so panels and text blocks are
            // found too.
            return logicalCollection.FirstOrDefault(x => (((x as FrameworkElement)?.Name) == childname));
        }
        public static List<T> GetLogicalChildCollection<T>(this DependencyObject parent) where T : DependencyObject
        {
            var logicalCollection = new List<T>();
            parent.GetLogicalChildCollection(logicalCollection);
            return logicalCollection;
        }

        /// <summary>
        /// Walks the logical tree depth first, adding a match before its own descendants. Children
        /// that are not DependencyObjects, such as plain strings, are skipped, while the walk still
        /// goes through non-T nodes.
        /// </summary>
        private static void GetLogicalChildCollection<T>(this DependencyObject parent, List<T> logicalCollection) where T : DependencyObject
        {
            var children = LogicalTreeHelper.GetChildren(parent);
            foreach (object child in children)
                if (child is DependencyObject)
                {
                    var depChild = child as DependencyObject;
                    if (child is T)
                    {
                        logicalCollection.Add(child as T);
                    }
                    depChild.GetLogicalChildCollection(logicalCollection);
                }
        }
        /// <summary>
        /// Lazily yields every visual descendant of type T in depth-first order, each node before
        /// its children. A null start yields nothing.
        /// </summary>
        public static IEnumerable<T> FindVisualChildren<T>(this DependencyObject depObj) where T : DependencyObject
        {
            if (depObj != null)
            {
                for (int i = 0; i < VisualTreeHelper.GetChildrenCount(depObj); i++)
                {
                    DependencyObject child = VisualTreeHelper.GetChild(depObj, i);
                    if (child != null && child is T) yield return (T)child;
                    foreach (T childOfChild in FindVisualChildren<T>(child)) yield return childOfChild;
                }
            }
        }
        /// <summary>
        /// Searches the visual tree depth first and returns the first T whose Name matches, or the
        /// first T at all when childName is null or empty. It descends only into children that are
        /// not T, so a T nested inside another T is never reached.
        /// </summary>
        public static T FindChild<T>(this DependencyObject parent, string childName) where T : DependencyObject
        {
            if (parent == null) return null;
            T foundChild = null;
            int childrenCount = VisualTreeHelper.GetChildrenCount(parent);
            for (int i = 0; i < childrenCount; i++)
            {
                var child = VisualTreeHelper.GetChild(parent, i);
                T childType = child as T;
                if (childType == null)
                {
                    foundChild = FindChild<T>(child, childName);
                    if (foundChild != null) break;
                }
                else if (!string.IsNullOrEmpty(childName))
                {
                    var frameworkElement = child as FrameworkElement;
                    if (frameworkElement != null && frameworkElement.Name == childName)
                    {
                        foundChild = (T)child;
                        break;
                    }
                }
                else
                {
                    foundChild = (T)child;
                    break;
                }
            }
            return foundChild;
        }
        /// <summary>
        /// Builds the image path as folder\blockname.bmp. When ExtractThumbnail returns false,
        /// ExtractThumbnailF is tried with the full drawing path, and then the bitmap is loaded
        /// from that path either way. The folder must be absolute, because a relative path cannot
        /// form the Uri.
        /// </summary>
        public static void PictureLoadF(System.Windows.Controls.Image ptname, string blkname, string bmpfolder, string fulldwg, bool grayF)
        {
            var path = bmpfolder + "\\" + blkname + ".bmp";
            if (!Tbls.ExtractThumbnail(blkname, bmpfolder))
                Tbls.ExtractThumbnailF(blkname, fulldwg, bmpfolder);

            ptname.Source = new BitmapImage(new Uri(path));
        }

        /// <summary>
        /// Filters by case-insensitive substring through ToUpper, so "door" keeps both "DOOR_01"
        /// and "Front-Door"; an empty match keeps every name. The result is sorted.
        /// </summary>
        public static List<string> GetBlockNames(List<string> AllBlocks, string match = "")
        {
            List<string> blocks = new List<string>();
            foreach (string blkName in AllBlocks)
            {
                if (match == "" || blkName.ToUpper().Contains(match.ToUpper()))
                    blocks.Add(blkName);
            }
            blocks.Sort();
            return blocks;
        }

        /// <summary>
        /// Reads each block's "Name" property through the AutoCAD UI binding collection instead of
        /// a list passed in, then applies the same filter and sort.
        /// </summary>
        public static List<string> GetBlockNames(string match = "")
        {
            var uiBinding = Acad.UIBindings;
            var dataItems = uiBinding.Collections.Blocks;

            List<string> blocks = new List<string>();
            foreach (ICustomTypeDescriptor item in dataItems)
            {
                var nameProperty = item.GetProperties()["Name"];
                var blkName = (string)nameProperty.GetValue(item);
                if (match == "" || blkName.ToUpper().Contains(match.ToUpper()))
                    blocks.Add(blkName);
            }
            blocks.Sort();
            return blocks;
        }

        /// <summary>
        /// Returns every dimension style name from the UI bindings, sorted, with no filter.
        /// </summary>
        public static List<string> GetDimStyles()
        {
            var uiBinding = Acad.UIBindings;
            var dataItems = uiBinding.Collections.DimensionStyles;

            List<string> names = new List<string>();
            foreach (ICustomTypeDescriptor item in dataItems)
            {
                var nameProperty = item.GetProperties()["Name"];
                var sName = (string)nameProperty.GetValue(item);
                names.Add(sName);
            }
            names.Sort();
            return names;
        }

        /// <summary>
        /// Returns every layer name from the UI bindings, sorted.
        /// </summary>
        public static List<string> GetLayerNames()
        {
            var uiBinding = Acad.UIBindings;
            var dataItems = uiBinding.Collections.Layers;

            List<string> layerNames = new List<string>();
            foreach (ICustomTypeDescriptor item in dataItems)
            {
                var nameProperty = item.GetProperties()["Name"];
                layerNames.Add((string)nameProperty.GetValue(item));
            }
            layerNames.Sort();
            return layerNames;
        }

        /// <summary>
        /// Maps each layer in the working database to a brush built from the red, green and blue
        /// values of its colour. An open-close transaction is enough because the layers are only
        /// read.
        /// </summary>
        public static Dictionary<string, SolidColorBrush> GetLayerBrushes()
        {
            var db = HostApplicationServices.WorkingDatabase;
            Dictionary<string, SolidColorBrush> layers = new Dictionary<string, SolidColorBrush>();
            var layerNames = GetLayerNames();
            using (var tr = db.TransactionManager.StartOpenCloseTransaction())
            {
                LayerTable lt = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead);
                if (tr.GetObject(db.LayerTableId, OpenMode.ForRead) is LayerTable layerTable)
                {
                    foreach (ObjectId layerId in layerTable)
                    {
                        if (tr.GetObject(layerId, OpenMode.ForRead) is LayerTableRecord ltr)
                        {
                            System.Drawing.Color col = ltr.Color.ColorValue;
                            System.Windows.Media.Color mCol = System.Windows.Media.Color.FromRgb(col.R, col.G, col.B);
                            layers.Add(ltr.Name, new SolidColorBrush(mCol));
                        }
                    }
                }
            }
            return layers;
        }

        public static Dictionary<string, SolidColorBrush> GetColorBrushes()
        {
            var acCols = new Dictionary<string, SolidColorBrush>();

            // Indices 1 to 255 are each keyed by ColorName; Add throws if two indices give the
            // same name.
            for (int n = 1; n < 256; n++)
            {
                acCols.Add(n.ColorName(), n.SolidBrush());
            }
            return acCols;
        }
        /// <summary>
        /// Starts with ByLayer and ByBlock, both shown as white, then adds indices 1 to n - 1. For
        /// n = 8 that makes 9 entries, and for n of 1 or less only the two fixed ones.
        /// </summary>
        public static Dictionary<string, object> GetColorBrushes(int n)
        {
            var acCols = new Dictionary<string, object>() { { "ByLayer", Brushes.White }, { "ByBlock", Brushes.White } };

            for (int m = 1; m < n; m++)
            {
                acCols.Add(m.ColorName(), m.SolidBrush());
            }
            return acCols;
        }

        /// <summary>
        /// Nothing is saved while no item is selected. The items must be KeyValuePair&lt;string,
        /// SolidColorBrush&gt;, or the cast throws.
        /// </summary>
        public static void SetLayerCombobox(string path, ComboBox control)
        {
            if (control.SelectedIndex > -1)
            {
                KeyValuePair<string, SolidColorBrush> v = (KeyValuePair<string, SolidColorBrush>)control.SelectedItem;
                Regs.Set(path, control.Name, v.Key);
            }
        }

        public static KeyValuePair<string, SolidColorBrush> GetLayerCombobox(string path, ComboBox control, Dictionary<string, SolidColorBrush> Layers)
        {
            // Falls back to the current layer from the clayer system variable when no name is
            // stored or the stored layer is missing. First throws if that layer is also absent
            // from Layers.
            var layerName = Regs.Get(path, control.Name, Sysvar.String("clayer"));
            if (!Layers.ContainsKey(layerName)) layerName = Sysvar.String("clayer");
            return Layers.First(l => l.Key == layerName);
        }

        /// <summary>
        /// Saves the combo box's typed or selected text under its Name in the given path.
        /// </summary>
        public static void Set(string path, ComboBox control)
        {
            var key = control.Name;
            var value = control.Text;

            ModifyRegistry r = new ModifyRegistry(path);
            r.Write(key, value);
        }

        /// <summary>
        /// Appends the records of whichever symbol table tableid names to the combo box, testing
        /// for layer, dimension style, text style and block tables in that order. Items are added
        /// without clearing the existing ones. has0 records whether the stored name is among them;
        /// the default key value differs by table: "0" for layers, "Standard" for styles and "None"
        /// for blocks.
        /// </summary>
        public static void TableToControl(ObjectId tableid, string kpath, ComboBox control)
        {
            var key = control.Name;
            var doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;

            bool has0 = false;

            using (var tr = db.TransactionManager.StartTransaction())
            {
                if (tr.GetObject(tableid, OpenMode.ForRead) is LayerTable lt)
                {
                    foreach (ObjectId layerId in lt)
                    {
                        LayerTableRecord ltr = (LayerTableRecord)tr.GetObject(layerId, OpenMode.ForRead);
                        control.Items.Add(ltr.Name);
                        if (ltr.Name == Regs.Get(kpath, key, "0")) has0 = true;

                    }
                }
                else if (tr.GetObject(tableid, OpenMode.ForRead) is DimStyleTable dt)
                {
                    foreach (ObjectId styleId in dt)
                    {
                        DimStyleTableRecord dtr = (DimStyleTableRecord)tr.GetObject(styleId, OpenMode.ForRead);
                        control.Items.Add(dtr.Name);
                        if (dtr.Name == Regs.Get(kpath, key, "Standard")) has0 = true;
                    }
                }
                else if (tr.GetObject(tableid, OpenMode.ForRead) is TextStyleTable tt)
                {
                    foreach (ObjectId styleId in tt)
                    {
                        TextStyleTableRecord dtr = tr.GetObject(styleId, OpenMode.ForRead) as TextStyleTableRecord;
                        control.Items.Add(dtr.Name);
                        if (dtr.Name == Regs.Get(kpath, key, "Standard")) has0 = true;

                    }
                }

                else if (tr.GetObject(tableid, OpenMode.ForRead) is BlockTable bt)
                {
                    foreach (ObjectId atrId in bt)
                    {
                        var br = tr.GetObject(atrId, OpenMode.ForRead) as BlockTableRecord;
                        // Layout blocks and names containing "*" are left out, so the list holds
                        // only named blocks a user could insert.
                        if (br.IsLayout) continue;
                        if (br.Name.Contains("*")) continue;
                        control.Items.Add(br.Name);
                        if (br.Name == Regs.Get(kpath, key, "None")) has0 = true;
                    }
                }
                // Committed although only read from, which ends the transaction normally.
                tr.Commit();
            }
            // The stored name is shown when it exists in the table; otherwise the first item is
            // selected, and an empty list leaves the selection as it is.
            if (has0) control.Text = Regs.Get(kpath, key, "None");
            else if (control.Items.Count > 0) control.SelectedIndex = 0;
        }

        /// <summary>
        /// Theme brushes parsed once from hex strings when the class is first used; every caller
        /// gets the same instances.
        /// </summary>
        public static System.Windows.Media.SolidColorBrush ColorTitleBackground = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FF2E3440");
        public static System.Windows.Media.SolidColorBrush ColorBackground = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FF3B4453");
        public static System.Windows.Media.SolidColorBrush ColorForeground = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FF89CBFA");
        public static System.Windows.Media.SolidColorBrush ColorForegroundGrey = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FFD9DBDD");

        public static SolidColorBrush PropertyTitle = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FFd9dbdd");
        public static SolidColorBrush PropertyValueEditable = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#fff5f5f5");
        public static SolidColorBrush PropertyValueUnEditable = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FF989da4");
    }
}
