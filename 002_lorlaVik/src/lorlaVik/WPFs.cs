/*
 * WPF helpers for the plugin's panels: extension methods find cells and children in the logical
 * and visual trees, and bind checkboxes and expanders to values kept through Regs so their state
 * persists. Other helpers fill combo boxes with names from AutoCAD's layer, dimension style, text
 * style and block data. Expander helpers attach their Expanded and Collapsed handlers first and
 * then apply the stored state, so the handlers size the grid rows they control. Static brushes
 * hold shared panel colours.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows.Data;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace lorlaVik
{
    public static partial class WPFs
    {
        /// <summary>
        /// Returns the DataGridCell hosting the column's content for the given item, or null when
        /// the column has produced no content for it.
        /// </summary>
        public static DataGridCell GetDataGridCell(this DataGridCellInfo cellInfo)
        {
            FrameworkElement cellContent = cellInfo.Column.GetCellContent(cellInfo.Item);
            if (cellContent != null)
            {
                return (DataGridCell)cellContent.Parent;
            }
            return null;
        }
        /// <summary>
        /// The stored value name defaults to the checkbox's own Name when _kname is empty. The
        /// stored value, or def when absent, sets IsChecked, and the optional captions replace
        /// Content to match that state.
        /// </summary>
        public static void AssignUpdater(this CheckBox cb, string kpath, string _kname = "", bool def = true, string textiftrue = "", string textiffalse = "")
        {
            string kname = _kname != "" ? _kname : cb.Name;
            cb.IsChecked = Regs.Get(kpath, kname, def);

            if (cb.IsChecked.GetValueOrDefault() && textiftrue != "") cb.Content = textiftrue;
            if (!cb.IsChecked.GetValueOrDefault() && textiffalse != "") cb.Content = textiffalse;

            // These handlers are attached after IsChecked was loaded, so loading never writes the
            // value back; every later user change stores the new state under the same path and
            // name.
            cb.Checked += (s, e) => { Regs.Set(kpath, kname, cb.IsChecked.GetValueOrDefault()); if (textiftrue != "") cb.Content = textiftrue; };
            cb.Unchecked += (s, e) => { Regs.Set(kpath, kname, cb.IsChecked.GetValueOrDefault()); if (textiffalse != "") cb.Content = textiffalse; };
        }
        /// <summary>
        /// objs is read as a sequence in which an Expander immediately followed by a Grid controls
        /// that grid's row. The loop advances by one, so in ex1, g1, ex2, g2 the pair g1, ex2 is
        /// tested and skipped. State is stored under the expander's Name.
        /// </summary>
        public static void AssignExpanderOld(this Grid gbMain, string kpath, params object[] objs)
        {
            if (objs.Length > 1)
            {
                for (int i = 0; i < objs.Length - 1; i++)
                {
                    if (objs[i] is Expander ex && objs[i + 1] is Grid gb)
                    {
                        
                        var kvp = new KeyValuePair<Expander, Grid>(ex, gb);
                        Grid gbParent = gb.Parent as Grid;
                        if (gbParent == null) gbParent = gbMain;
                        
                        // The expanded height is the sum of the child grid's row heights plus 2,
                        // e.g. rows of 20 and 30 give 52. Only the numeric part of each height is
                        // used, so Auto or star rows add their raw value. An expander collapsed in
                        // the markup starts at 0.
                        kvp.Value.Height = kvp.Key.IsExpanded ? kvp.Value.RowDefinitions.Select(x => x.Height.Value).Sum() + 2 : 0;
                        // The row holding the grid in its parent Grid, or in gbMain when the
                        // parent is not a Grid, gets the pixel height just computed.
                        gbParent.RowDefinitions[Grid.GetRow(kvp.Value)].Height = new GridLength(kvp.Value.Height);
                        kvp.Key.Expanded += (s, e) =>
                        {
                            Regs.Set(kpath, kvp.Key.Name, kvp.Key.IsExpanded);
                            kvp.Value.Height = kvp.Value.RowDefinitions.Select(x => x.Height.Value).Sum() + 2;
                            gbParent.RowDefinitions[Grid.GetRow(kvp.Value)].Height = new GridLength(kvp.Value.Height);

                        };
                        kvp.Key.Collapsed += (s, e) =>
                        {
                            Regs.Set(kpath, kvp.Key.Name, kvp.Key.IsExpanded);
                            kvp.Value.Height = 0;
                            gbParent.RowDefinitions[Grid.GetRow(kvp.Value)].Height = new GridLength(kvp.Value.Height);
                            
                        };
                        // Setting IsExpanded last raises Expanded or Collapsed when the stored state
                        // differs from the markup's, which fires the handlers above, sizes the row
                        // and rewrites the same registry value. Otherwise no event fires and the
                        // row keeps the size set above.
                        kvp.Key.IsExpanded = Regs.Get(kpath, kvp.Key.Name, true);
                    }
                }
            }
        }
        /// <summary>
        /// Each GroupProperties in objs shows or hides the n rows directly below its own row. With
        /// n = 2 and the group at row 3, rows 4 and 5 become Auto when expanded and 0 pixels when
        /// collapsed. State is kept under _kpath plus the enclosing UserControl's type name, or
        /// "Expander" when there is none, keyed by the group's Name.
        /// </summary>
        public static void AssignExpanderNextRow(this Grid gbMain, string _kpath, int n = 1, params object[] objs)
        {
            if (objs == null || objs.Length == 0) return;
            var parent = gbMain.GetParentControl<UserControl>();
            string parentName = parent == null ? "Expander" : parent.GetType().Name;
            string kpath = _kpath + @"\" + parentName;
            for (int i = 0; i < objs.Length; i++)
            {
                var item = objs[i];
                if (item is GroupProperties gp)
                {
                    
                    Grid gbParent = gp.Parent as Grid;
                    if (gbParent == null) gbParent = gbMain;
                    gp.EX.Expanded += (s, e) =>
                    {
                        Regs.Set(kpath, gp.Name, gp.EX.IsExpanded);
                        // Each row index is Grid.GetRow(gp) + j + 1, so the parent grid must
                        // define at least n rows after the group's row.
                        for(int j = 0; j < n; j++) gbParent.RowDefinitions[Grid.GetRow(gp) + j + 1].Height = new GridLength(1, GridUnitType.Auto);
                    };
                    gp.EX.Collapsed += (s, e) =>
                    {
                        Regs.Set(kpath, gp.Name, gp.EX.IsExpanded);
                        for(int j = 0; j < n; j++) gbParent.RowDefinitions[Grid.GetRow(gp) + j + 1].Height = new GridLength(0d, GridUnitType.Pixel);
                    };
                    gp.EX.IsExpanded = Regs.Get(kpath, gp.Name, true);
                    // The rows are sized here explicitly because setting IsExpanded raises an
                    // event only when the value changes, which leaves the case where the stored
                    // state equals the current one.
                    for(int j = 0; j < n; j++) gbParent.RowDefinitions[Grid.GetRow(gp) + j + 1].Height = gp.EX.IsExpanded ? new GridLength(1, GridUnitType.Auto) : new GridLength(0, GridUnitType.Pixel); 
                }
            }
            
        }
        /// <summary>
        /// An Expander followed by a Grid toggles that grid's row between Auto and 0 pixels. The
        /// state is stored as "ExpanderName.GridName" under the same path scheme as
        /// AssignExpanderNextRow. A GroupProperties item hands the combined path to its own
        /// AssignExpander.
        /// </summary>
        public static void AssignExpander(this Grid gbMain, string _kpath, params object[] objs)
        {
            if (objs == null || objs.Length == 0) return;
            var parent = gbMain.GetParentControl<UserControl>();
            string parentName = parent == null ? "Expander" : parent.GetType().Name;

            string kpath = _kpath + @"\" + parentName;
            for (int i = 0; i < objs.Length; i++)
            {
                // The index check keeps objs[i + 1] in range on the last item. The Grid of a pair
                // is visited again on the next pass and is only tested against GroupProperties.
                if (i < objs.Length - 1 && objs[i] is Expander e0 && objs[i + 1] is Grid g0)
                {
                    Grid gbParent = g0.Parent as Grid;
                    if (gbParent == null) gbParent = gbMain;
                    e0.Expanded += (s, e) =>
                    {
                        Regs.Set(kpath, e0.Name + "." + g0.Name, e0.IsExpanded);
                        gbParent.RowDefinitions[Grid.GetRow(g0)].Height = new GridLength(1, GridUnitType.Auto);
                    };
                    e0.Collapsed += (s, e) =>
                    {
                        Regs.Set(kpath, e0.Name + "." + g0.Name, e0.IsExpanded);
                        gbParent.RowDefinitions[Grid.GetRow(g0)].Height = new GridLength(0d, GridUnitType.Pixel);
                    };
                    // No row sizing follows this line, so when the stored state equals the
                    // markup's no event fires and the row keeps its markup height.
                    e0.IsExpanded = Regs.Get(kpath, e0.Name + "." + g0.Name, true);
                }
                else if (objs[i] is GroupProperties gp)
                {
                    gp.AssignExpander(kpath);

                }
            }
        }
        public static T GetLogicalChild<T>(this DependencyObject parent, string childname) where T : DependencyObject
        {
            var children = new List<T>();
            // The list is filled by the two-argument GetLogicalChildCollection overload and then
            // searched.
            GetLogicalChildCollection(parent, children);
            // FrameworkElement instances are matched by Name, so a named Grid or Panel is found
            // too. A missing name returns null.
            return children.FirstOrDefault(x => x is FrameworkElement c && c.Name == childname);
        }

        public static List<T> GetLogicalChildCollection<T>(this DependencyObject parent) where T : DependencyObject
        {
            var children = new List<T>();
            GetLogicalChildCollection(parent, children);
            return children;
        }
        
        /// <summary>
        /// Walks depth first and lazily: each child of type T is yielded before its own
        /// descendants, and the walk continues below matches. A null root yields nothing.
        /// </summary>
        public static IEnumerable<T> FindVisualChildren<T>(this DependencyObject depObj) where T : DependencyObject
        {
            if (depObj != null)
            {
                for (int i = 0; i < System.Windows.Media.VisualTreeHelper.GetChildrenCount(depObj); i++)
                {
                    DependencyObject child = System.Windows.Media.VisualTreeHelper.GetChild(depObj, i);
                    if (child != null && child is T)
                        yield return (T)child;
                    foreach (T childOfChild in FindVisualChildren<T>(child))
                        yield return childOfChild;
                }
            }
        }

        /// <summary>
        /// The bitmap is encoded as BMP into memory and decoded into a BitmapImage. OnLoad makes
        /// WPF read all pixels during EndInit, so the image stays usable after the stream is
        /// disposed when the using block ends.
        /// </summary>
        public static BitmapImage BitmapToImageSource(this System.Drawing.Bitmap bitmap)
        {
            using (var memory = new MemoryStream())
            {
                bitmap.Save(memory, System.Drawing.Imaging.ImageFormat.Bmp);
                memory.Position = 0;

                var bitmapImage = new BitmapImage();
                bitmapImage.BeginInit();
                bitmapImage.StreamSource = memory;
                bitmapImage.CacheOption = BitmapCacheOption.OnLoad;
                bitmapImage.EndInit();

                return bitmapImage;
            }
        }
        /// <summary>
        /// Filters the given names by case-insensitive substring, so match "door" keeps "DOOR_A"
        /// and "Side Door". An empty match keeps every name, and the result is sorted.
        /// </summary>
        public static List<string> GetBlockNames(List<string> AllBlocks, string match = "")
        {
            var bc = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.Blocks;
            List<string> names = new List<string>();
            foreach (string item in AllBlocks)
            {
                if (match == "" || item.ToUpper().Contains(match.ToUpper()))
                {
                    names.Add(item);
                }
            }
            names.Sort();
            return names;
        }
        public static List<string> GetBlockNames(string match = "")
        {
            var bc = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.Blocks;
            List<string> names = new List<string>();
            foreach (var item in bc)
            {
                // Each name is read through the item's property descriptors from AutoCAD's UI
                // binding collection of blocks.
                string name = (string)item.GetProperties()["Name"].GetValue(item);
                if (match == "" || name.ToUpper().Contains(match.ToUpper()))
                {
                    names.Add(name);
                }
            }
            names.Sort();
            return names;
        }
        public static List<string> GetDimStyles()
        {
            var bc = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.DimensionStyles;
            List<string> names = new List<string>();
            foreach (var item in bc)
            {
                string name = (string)item.GetProperties()["Name"].GetValue(item);
                names.Add(name);
            }
            names.Sort();
            return names;
        }

        /// <summary>
        /// These brushes are created once, when the class is initialized, from ARGB hex strings and
        /// shared by every caller.
        /// </summary>
        public static System.Windows.Media.SolidColorBrush ColorTitleBackground = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FF2E3440");
        public static System.Windows.Media.SolidColorBrush ColorBackground = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FF3B4453");
        public static System.Windows.Media.SolidColorBrush ColorForeground = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FF89CBFA");
        public static System.Windows.Media.SolidColorBrush ColorForegroundGrey = (System.Windows.Media.SolidColorBrush)new BrushConverter().ConvertFrom("#FFD9DBDD");

        public static List<string> GetLayerNames()
        {
            var bc = Autodesk.AutoCAD.ApplicationServices.Application.UIBindings.Collections.Layers;
            List<string> names = new List<string>();
            foreach (var item in bc) names.Add((string)item.GetProperties()["Name"].GetValue(item));
            names.Sort();
            return names;
            
        }

        /// <summary>
        /// Maps each layer record in the working database's layer table to a brush built from the
        /// R, G and B of its colour. Layer names are unique in the table, so Add does not meet a
        /// duplicate key.
        /// </summary>
        public static Dictionary<string, SolidColorBrush> GetLayerBrushes()
        {
            var db = HostApplicationServices.WorkingDatabase;

            var dicresult = new Dictionary<string,SolidColorBrush>();
            var names = GetLayerNames();
            using (OpenCloseTransaction tr = db.TransactionManager.StartOpenCloseTransaction())
            {
                LayerTable lt = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead);
                LayerTable layerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead) as LayerTable;

                foreach (ObjectId layerID in layerTable)
                {
                    LayerTableRecord layer = tr.GetObject(layerID, OpenMode.ForWrite) as LayerTableRecord;
                    var color = layer.Color.ColorValue;
                    var mediaColor = System.Windows.Media.Color.FromRgb(color.R, color.G, color.B);
                    dicresult.Add(layer.Name, new System.Windows.Media.SolidColorBrush(mediaColor));
                }
            }
            return dicresult;

        }

        /// <summary>
        /// Stores the key, the layer name, of the selected pair under the control's Name, and
        /// nothing when no item is selected. Items must be KeyValuePair&lt;string,
        /// SolidColorBrush&gt; entries.
        /// </summary>
        public static void SetLayerCombobox(string path, ComboBox control)
        {
            if(control.SelectedIndex > -1)
            {
                var selected = (KeyValuePair<string, SolidColorBrush>)control.SelectedItem;
                Regs.Set(path, control.Name, selected.Key);
            }
        }
        /// <summary>
        /// Falls back to the current layer from the CLAYER system variable when no name is stored
        /// or the stored layer is not in Layers. First throws when even that name is absent.
        /// </summary>
        public static KeyValuePair<string, SolidColorBrush> GetLayerCombobox(string path, ComboBox control, Dictionary<string, SolidColorBrush>Layers)
        {
            var layerName = Regs.Get(path, control.Name, Sysvar.String("clayer"));
            if(!Layers.ContainsKey(layerName)) layerName = Sysvar.String("clayer");
            return Layers.First(l => l.Key == layerName);
        }
        
        /// <summary>
        /// Writes the combo box's current Text, not its selected item, under its Name through
        /// ModifyRegistry at path.
        /// </summary>
        public static void Set(string path, ComboBox control)
        {
            string kname = control.Name;
            string kvalue = control.Text;
            ModifyRegistry mdr = new ModifyRegistry(path);
            mdr.Write(kname, kvalue);
        }
        

        /// <summary>
        /// Fills the combo box with the record names of the table whose id is given, trying it in
        /// turn as a layer, dimension style, text style and block table. It then shows the stored
        /// name when a record matched it, or else selects the first item.
        /// </summary>
        public static void TableToControl(ObjectId tableid, string kpath, ComboBox control)
        {
            string kname = control.Name;
            var Doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database database = Doc.Database;

            bool match = false;

            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                // First we try it as a Layer Table
                LayerTable lt = transaction.GetObject(tableid, OpenMode.ForRead) as LayerTable;
                if (!(lt is null))
                {
                    foreach (var id in lt)
                    {
                        var o = transaction.GetObject(id, OpenMode.ForRead) as LayerTableRecord;
                        control.Items.Add(o.Name);
                        // The fallback compared against differs per table: "0" for layers,
                        // "Standard" for dimension and text styles, and "None" for blocks.
                        if (o.Name == Regs.Get(kpath, kname, "0")) match = true;
                    }
                }
                else
                {
                    // then try it as a DimStyle Table
                    DimStyleTable ds = transaction.GetObject(tableid, OpenMode.ForRead) as DimStyleTable;
                    if (!(ds is null))
                    {
                        foreach (var id in ds)
                        {
                            var o = (DimStyleTableRecord)transaction.GetObject(id, OpenMode.ForRead);
                            control.Items.Add(o.Name);
                            if (o.Name == Regs.Get(kpath, kname, "Standard")) match = true;
                        }
                    }
                    else
                    {
                        // then try it as a TextStyle Table
                        TextStyleTable ts = transaction.GetObject(tableid, OpenMode.ForRead) as TextStyleTable;
                        if (!(ts is null))
                        {
                            foreach (var id in ts)
                            {
                                var o = transaction.GetObject(id, OpenMode.ForRead) as TextStyleTableRecord;
                                control.Items.Add(o.Name);
                                if (o.Name == Regs.Get(kpath, kname, "Standard")) match = true;

                            }
                        }
                        else
                        {
                            // then try it as a Block Table
                            BlockTable bt = transaction.GetObject(tableid, OpenMode.ForRead) as BlockTable;
                            if (!(bt is null))
                            {
                                foreach (var id in bt)
                                {
                                    var o = transaction.GetObject(id, OpenMode.ForRead) as BlockTableRecord;
                                    // Layout blocks are skipped, and so is any name containing
                                    // "*", such as anonymous blocks, so neither appears in the
                                    // list.
                                    if (o.IsLayout) continue;
                                    if (o.Name.Contains("*"))
                                    {
                                        continue;
                                    }
                                    else
                                    {
                                        control.Items.Add(o.Name);
                                        if (o.Name == Regs.Get(kpath, kname, "None")) match = true;
                                    }
                                }
                            }
                        }
                    }
                }
                transaction.Commit();
            }

            // When no record matched and the table yielded no names, nothing is selected and the
            // control stays empty.
            if(match) control.Text = Regs.Get(kpath, kname, "None");
            else
            {
                if (control.Items.Count > 0) control.SelectedIndex = 0;
            }

        }
        
    }
}
