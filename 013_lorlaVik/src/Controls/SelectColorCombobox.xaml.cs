/*
 * Runs a colour-picking combobox that offers ByLayer, ByBlock, a fixed range of indexed colours
 * and optional "Copy Color..." and "Select Color..." entries. The constructor builds the colour
 * list, adds a passed-in colour if it is new, and makes the shared ColorCombo select that entry.
 * The two special entries behave as commands rather than values: choosing one reverts to the last
 * real colour, then either reads an entity's colour or opens AutoCAD's colour dialog and selects
 * the result. OldLayer holds the last real choice for these reverts, and Value carries the
 * selected entry's Key.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.ApplicationServices.Core;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;

namespace lorlaVik.Controls
{
    /// <summary>
    /// SelectColorCombobox.xaml에 대한 상호 작용 논리
    /// </summary>
    public partial class SelectColorCombobox : lhPropertyBase
    {
        /// <summary>
        /// HistoryPath left as "" turns off history saving in UpdateHistoryPath.
        /// </summary>
        public bool bRemoveAvaiable = false;
        public ComboBox CBList = null;
        public Button bRemove = null;
        public string HistoryPath = "";
        /// <summary>
        /// Set by ShowBDist; it drives the default tooltip text.
        /// </summary>
        PickType CurrentPickType = PickType.Distance;
        public SelectColorCombobox(string color = "",bool CopyButton = false,bool SelectColor=true,
            bool bylayer=true,bool byblock=true,bool by1to10 = true)
        {
            {
                InitializeComponent();

                // The pick-button column starts at zero width and is only widened by ShowBDist.
                this.grMain.ColumnDefinitions[1].Width = new GridLength(0);

                this.TB = ColorCombo.TB;
                this.CBList = ColorCombo.CBList;
                this.BTN = this.mBTN;

                var colors = new List<AutoCad.lhColor>();
                if (bylayer) colors.Add(new AutoCad.lhColor(256, ""));
                if (byblock) colors.Add(new AutoCad.lhColor(0, ""));
                if (by1to10)
                {
                    // The loop bound is exclusive, so this adds indices 1 through 9.
                    for (int i = 1; i < 10; i++)
                        colors.Add(new AutoCad.lhColor((short)i, ""));
                }
                if (CopyButton) colors.Add(new AutoCad.lhColor("Copy Color...", Images.ToImageSource(Properties.Resources.Copy24), 2147483646));
                if (SelectColor)
                    colors.Add(new AutoCad.lhColor("Select Color...", Images.ToImageSource(Properties.Resources.Color), int.MaxValue));
                // A passed colour is used only when it is at least two characters long and fails
                // the "color..." check; otherwise the first built entry becomes the initial
                // choice.
                var Layer = !color.Any("color...") && color.Length >= 2 ? new AutoCad.lhColor(color) : colors.FirstOrDefault();
                if (Layer.Key == null || Layer.Key.Length==0) Layer = colors.FirstOrDefault();
                // A new colour is inserted before the last entry, then the whole list is reordered
                // by IsByAci, ShortIndex and Key.
                if (!colors.Any(x => x.Key == Layer.Key)) { colors.Insert(colors.Count - 1, Layer); colors = colors.OrderBy(x => x.IsByAci).ThenBy(x => x.ShortIndex).ThenBy(x => x.Key).ToList(); }
                // Re-points Layer to the instance held in the list so the combobox's selection
                // matches an actual item.
                Layer = colors.FirstOrDefault((x) => x.Key == Layer.Key);
                ColorCombo.OldLayer = Layer;

                CBList.SelectionChanged += CBList_SelectionChanged;
                ColorCombo.Layers = colors;
                ColorCombo.Layer = Layer;
            }
            Value = ColorCombo.Layer == null ? "" : ColorCombo.Layer.Key;
            this.DataContext = this;
        }

        private void CBList_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // SelectedIndex is -1 when the selection is cleared, and that case is ignored.
            if (CBList.SelectedIndex>-1)
            {
                
                string curr = CBList.SelectedItem.ToString();
                if (curr.Any("Copy Color..."))
                {
                    // The command entry is replaced at once by the previous real colour so "Copy
                    // Color..." does not remain selected, including when the user cancels.
                    ColorCombo.Layer = ColorCombo.OldLayer;
                    if (MessageBox.Show("Select object to get Color information", "vallaVan", MessageBoxButton.YesNoCancel) == MessageBoxResult.Yes)
                    {
                        Editor ed = AutoCad.EDs.ED();
                        ObjectId id = AutoCad.Selects.SelectSingle(ed);
                        if (id != ObjectId.Null)
                        {
                            var layer = ColorCombo.OldLayer;
                            // The entity is only read; the transaction is committed after its
                            // colour is captured.
                            using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                            {
                                Entity ent = tr.GetObject(id, OpenMode.ForRead) as Entity;
                                if (ent != null)
                                    layer = new AutoCad.lhColor(ent);
                                tr.Commit();
                            }
                            // Colours are matched by Key, so a picked colour is appended only once
                            // and repeated picks reselect the existing entry.
                            if (!ColorCombo.Layers.Any(x => x.Key == layer.Key)) ColorCombo.Layers.Add(layer);
                            ColorCombo.Layer = ColorCombo.Layers.FirstOrDefault((x) => x.Key == layer.Key);
                            Value = ColorCombo.Layer == null ? "" : ColorCombo.Layer.Key;
                        }
                    }
                }
                else if (curr.Any("select color..."))
                {
                    var colorDlg = new Autodesk.AutoCAD.Windows.ColorDialog();
                    colorDlg.IncludeByBlockByLayer = true;
                    var result = colorDlg.ShowDialog();
                    if (result == System.Windows.Forms.DialogResult.OK)
                    {
                        var layer = ColorCombo.OldLayer;
                        // ByLayer and ByBlock reuse the list's index 256 and index 0 entries when
                        // present, so they are not added a second time.
                        if (colorDlg.Color.IsByAci)
                            layer = new AutoCad.lhColor(colorDlg.Color.ColorIndex, "");
                        else if (colorDlg.Color.IsByLayer)
                            layer = ColorCombo.Layers.FirstOrDefault((x) => x.ColorIndex == 256) ?? new AutoCad.lhColor(256, "");
                        else if (colorDlg.Color.IsByBlock)
                            layer = ColorCombo.Layers.FirstOrDefault((x) => x.ColorIndex == 0) ?? new AutoCad.lhColor(0, "");
                        else
                            layer = new AutoCad.lhColor(colorDlg.Color);
                        if (!ColorCombo.Layers.Any(x => x.Key == layer.Key)) ColorCombo.Layers.Add(layer);
                        ColorCombo.Layer = ColorCombo.Layers.FirstOrDefault((x) => x.Key == layer.Key);
                    }
                    else ColorCombo.Layer = ColorCombo.OldLayer;
                    Value = ColorCombo.Layer == null ? "" : ColorCombo.Layer.Key;
                }
                else
                {   
                    // An ordinary choice re-sorts the list by ShortIndex then Key, without the
                    // IsByAci key the constructor uses.
                    ColorCombo.Layers = ColorCombo.Layers.OrderBy(x => x.ShortIndex).ThenBy(x => x.Key).ToList();
                    // With a registry path set, the choice is stored under kname, or under the
                    // control's Name when kname is empty.
                    if (kpath != "")
                       Regs.Set(kpath, kname != null && kname != "" ? kname : this.Name, ColorCombo.Layer.ToString(), RegTFType.YesNo);
                    // Only ordinary choices update OldLayer, the colour both command entries fall
                    // back to.
                    ColorCombo.OldLayer = ColorCombo.Layer;
                    Value = ColorCombo.Layer == null ? "" : ColorCombo.Layer.Key;
                }
            }
        }

        /// <summary>
        /// Widens the button column to 25 and, when no label is given, picks a glyph by pick type;
        /// for example PickType.Angle yields "⌮".
        /// </summary>
        public void ShowBDist(PickType pt = PickType.Distance, string label = "" , string tooltip = "")
        {
            this.bDist.Visibility = Visibility.Visible;
            this.grMain.ColumnDefinitions[1].Width = new GridLength(25);
            CurrentPickType = pt;
            if (label != "") BTN.Content = label;
            else
            {
                if (pt == PickType.BlockName || pt == PickType.Layername) BTN.Content = "...";
                else if (pt == PickType.Angle) BTN.Content = "⌮";
                else if (pt == PickType.Distance) BTN.Content = "⌱";
                else if (pt == PickType.lhColor) BTN.Content = "?";
                else BTN.Content = "🗘";
            }
            // Without an explicit tooltip, the enum name builds the text; PickType.Angle gives
            // "Click to get Angle".
            if (tooltip != "" || CurrentPickType != PickType.None)
                BTN.ToolTip = (tooltip != "" ? tooltip : "Click to get " + CurrentPickType.ToString());
        }

        public void UpdateHistoryPath()
        {
            if (this.HistoryPath != "")
            {
                var lis = CBList.ItemsSource;
                // A null ItemsSource means items were added directly, so they are read from Items
                // instead.
                if (lis == null)
                {
                    List<string> newls = new List<string>();
                    foreach (var item in CBList.Items)
                        newls.Add(item.ToString());
                    Regs.SetStrings(this.HistoryPath, newls, 30);
                }
                else
                {
                    var ls = lis.Cast<string>().ToList();
                    Regs.SetStrings(this.HistoryPath, ls, 30);
                }
            }
        }

        /// <summary>
        /// Same entity-pick flow as the "Copy Color..." entry; a successful pick selects the
        /// entity's colour and returns early.
        /// </summary>
        private void mBTN_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            Editor ed = AutoCad.Curs.Editor;
            string str = "";
            ColorCombo.Layer = ColorCombo.OldLayer;
            if (MessageBox.Show("Select object to get Color information", "vallaVan", MessageBoxButton.YesNoCancel) == MessageBoxResult.Yes)
            {
                ObjectId id = lorlaVik.AutoCad.Selects.SelectSingle(ed);
                if (id != ObjectId.Null)
                {
                    var layer = ColorCombo.OldLayer;
                    using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                    {
                        Entity ent = tr.GetObject(id, OpenMode.ForRead) as Entity;
                        if (ent != null)
                            layer = new AutoCad.lhColor(ent);
                        tr.Commit();
                    }
                    if (!ColorCombo.Layers.Any(x => x.Key == layer.Key)) ColorCombo.Layers.Add(layer);
                    ColorCombo.Layer = ColorCombo.Layers.FirstOrDefault((x) => x.Key == layer.Key);
                    return;
                }
            }
            UpdateValue(str);

        }
        
        /// <summary>
        /// Adds the entity's colour when its Key is new and selects it, without touching Value or
        /// OldLayer.
        /// </summary>
        public void UpdateColor(Entity ent)
        {
            var layer = new AutoCad.lhColor(ent);
            if (!ColorCombo.Layers.Any(x => x.Key == layer.Key)) ColorCombo.Layers.Add(layer);
            ColorCombo.Layer = ColorCombo.Layers.FirstOrDefault((x) => x.Key == layer.Key);
        }
        void UpdateValue(string str)
        {
            // An empty string leaves the text, the list and the history unchanged.
            if (str != "")
            {
                this.CBList.Text = str;
                // New text is added to the list only while the remove button is visible.
                if (bRemove.Visibility == System.Windows.Visibility.Visible)
                {
                    var lis = CBList.ItemsSource;
                    if (lis == null)
                    {
                        if (!CBList.Items.Contains(str))
                        {
                            CBList.Items.Add(str);
                        }
                    }
                    else
                    {
                        var ls = lis.Cast<string>().ToList();
                        if (!ls.Contains(str))
                        {
                            ls.Add(str);
                            // Assigning a new list to ItemsSource makes the combobox show the
                            // added entry.
                            CBList.ItemsSource = ls;
                        }
                    }
                }
                UpdateHistoryPath();
            }
        }
    }
}
