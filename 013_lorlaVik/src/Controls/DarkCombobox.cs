/*
 * A WPF composite control pairs a main combo box with up to two extra combo boxes and a pick
 * button that asks the AutoCAD editor for a distance, angle, block, line weight or layer. The
 * constructor hides the optional columns and binds the XAML parts to public and inherited fields.
 * ShowCBList1, ShowCBList2 and ShowBDist widen grid columns to reveal those parts. Handlers wired
 * on Loaded save the values to the store behind Regs under kpath, keyed by kname or else the
 * control's Name, with "1" and "2" added for the extra lists. A picked value goes through
 * UpdateValue, which sets the text, may add it to the list and saves the list via
 * UpdateHistoryPath.
 */
using Autodesk.AutoCAD.EditorInput;
using lorlaVik.AutoCad;
using lorlaVik.WPFs;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using UserControl = System.Windows.Controls.UserControl;
namespace lorlaVik.Controls
{
    public partial class DarkCombobox : lhPropertyBase
    {
        #region FoldersProperty
        /// <summary>
        /// Edited in place, this list belongs to this control alone: the constructor gives each
        /// control its own list, so changes made through another control are not seen here.
        /// </summary>
        public List<string> Folders
        {
            get { return (List<string>)GetValue(FoldersProperty); }
            set { SetValue(FoldersProperty, value); }
        }

        // Using a DependencyProperty as the backing store for Folders.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty FoldersProperty =
            DependencyProperty.Register(
                  typeof(DarkCombobox).ToString() + ".Folders"
                , typeof(List<string>), typeof(DarkCombobox)
                , new FrameworkPropertyMetadata(new List<string>()
                ));
        #endregion FoldersProperty
        public List<object> bMarkup = new List<object>();
        /// <summary>
        /// Gates the remove button: the selection, focus and text handlers show it only while this
        /// is true and the main combo box is editable.
        /// </summary>
        public bool bRemoveAvaiable = false;
        public ComboBox CBList = null;
        public ComboBox CBList1 = null;
        public ComboBox CBList2 = null;
        public Button bRemove = null;
        /// <summary>
        /// Registry path for the item history; while it is empty, UpdateHistoryPath saves nothing.
        /// </summary>
        public string HistoryPath = "";
        public TextBox TB1 = null;
        public TextBox TB2 = null;
        /// <summary>
        /// Chooses which editor prompt mBTN_MouseLeftButtonUp runs; it is set by ShowBDist or
        /// ShowBTN.
        /// </summary>
        PickType CurrentPickType = PickType.Distance;
        /// <summary>
        /// While these are equal, as with both at 0 by default, CheckMaxMinValue leaves the text
        /// colour unchanged.
        /// </summary>
        public double Maxval = 0D, Minval = 0;
        /// <summary>
        /// -100 marks "unset": at that value a picked distance is rounded to 10 decimals instead of
        /// to Precision.
        /// </summary>
        public int Precision = -100;

        /// <summary>
        /// The last two picked points in world coordinates and their rounded distance, kept after a
        /// Distance pick.
        /// </summary>
        public Autodesk.AutoCAD.Geometry.Point3d p1 = Autodesk.AutoCAD.Geometry.Point3d.Origin;
        public Autodesk.AutoCAD.Geometry.Point3d p2 = Autodesk.AutoCAD.Geometry.Point3d.Origin;
        public double Distance = 0D;
        public DarkCombobox() : base()
        {
            InitializeComponent();
            // The metadata default is a single list object shared by every instance, so each
            // control gets a fresh one here.
            SetCurrentValue(FoldersProperty, new List<string>());

            // The remove button, the pick column (index 3, width 0) and the pick buttons start
            // hidden; ShowBDist brings them back at 25 pixels.
            bRemoveIn.Visibility = Visibility.Hidden;
            grMain.ColumnDefinitions[3].Width = new GridLength(0);
            bDist.Visibility = Visibility.Hidden;
            BTN.Visibility = Visibility.Hidden;

            // Binds the inherited TB, BTN and GR fields and the public fields to the named XAML
            // parts, so the handlers below can use either name.
            TB = mTB;
            TB1 = mTB1;
            TB2 = mTB2;

            CBList = mCBList;
            CBList1 = mCBList1;
            CBList2 = mCBList2;

            BTN = mBTN;

            bRemove = bRemoveIn;
            GR = grMain;
            // Lets bindings that have no explicit source resolve against this control's own
            // properties, such as Folders.
            this.DataContext = this;
        }

        /// <summary>
        /// Reveals column 1 at star width and renames the list. When vals is empty, the items and
        /// Value1 stay as they were. An empty val restores the saved value: for a control named
        /// "Layer" with no kname, the key is "Layer1".
        /// </summary>
        public void ShowCBList1(string name, IEnumerable<string> vals, string val = "", bool editable = false)
        {
            CBList1.Name = name;
            grMain.ColumnDefinitions[1].Width = new GridLength(1, GridUnitType.Star);
            CBList1.IsEditable = editable;
            if (vals.Any())
            {
                CBList1.ItemsSource = vals;
                Value1 = String.IsNullOrEmpty(val) ? Regs.Get<string>(kpath, (kname != null && kname != "" ? kname : this.Name) + "1") : val;
            }
        }
        /// <summary>
        /// Same as the named overload, but leaves CBList1's name unchanged.
        /// </summary>
        public void ShowCBList1(IEnumerable<string> vals, string val = "", bool editable = false)
        {
            grMain.ColumnDefinitions[1].Width = new GridLength(1, GridUnitType.Star);
            CBList1.IsEditable = editable;
            if (vals.Any())
            {
                CBList1.ItemsSource = vals;
                Value1 = (string.IsNullOrEmpty(val)) ? Regs.Get<string>(kpath, (kname != null && kname != "" ? kname : this.Name) + "1") : val;
            }
        }

        /// <summary>
        /// Column 2 counterpart of ShowCBList1; it reads the saved value under the key ending in
        /// "2".
        /// </summary>
        public void ShowCBList2(string name, IEnumerable<string> vals, string val = "", bool editable = false)
        {
            CBList2.Name = name;
            grMain.ColumnDefinitions[2].Width = new GridLength(1, GridUnitType.Star);
            CBList2.IsEditable = editable;
            if (vals.Any())
            {
                CBList2.ItemsSource = vals;
                Value2 = String.IsNullOrEmpty(val) ? Regs.Get<string>(kpath, (kname != null && kname != "" ? kname : this.Name) + "2") : val;
            }
        }
        public void ShowCBList2(IEnumerable<string> vals, string val = "", bool editable = false)
        {
            grMain.ColumnDefinitions[2].Width = new GridLength(1, GridUnitType.Star);
            CBList2.IsEditable = editable;
            if (vals.Any())
            {
                CBList2.ItemsSource = vals;
                Value2 = (string.IsNullOrEmpty(val)) ? Regs.Get<string>(kpath, (kname != null && kname != "" ? kname : this.Name) + "2") : val;
            }
        }

        /// <summary>
        /// Sets the pick type and opens the button column but, unlike ShowBDist, leaves both
        /// buttons' visibility as it is.
        /// </summary>
        void ShowBTN(PickType pk = PickType.None)
        {
            CurrentPickType = pk;
            grMain.ColumnDefinitions[3].Width = new GridLength(25);
        }
        /// <summary>
        /// Without a label, the caption follows the pick type: Angle with no tooltip gives "⌮" and
        /// the tooltip "Click to get Angle"; the name-picking types get "...".
        /// </summary>
        public void ShowBDist(PickType pt = PickType.Distance, string label = "", string tooltip = "")
        {
            bDist.Visibility = Visibility.Visible;
            BTN.Visibility = Visibility.Visible;

            grMain.ColumnDefinitions[3].Width = new GridLength(25);
            CurrentPickType = pt;
            if (label != "") BTN.Content = label;
            else if (pt == PickType.BlockName || pt == PickType.Layername || pt == PickType.LineWeight) BTN.Content = "...";
            else if (pt == PickType.Angle) BTN.Content = "⌮";
            else if (pt == PickType.Distance) BTN.Content = "⌱";
            else BTN.Content = "🗘";

            if (tooltip != "" || CurrentPickType != PickType.None) BTN.ToolTip = tooltip != "" ? tooltip : "Click to get " + CurrentPickType.ToString();
            // neu la bieu hien nhieu layer, thi shows thanh...
            if (CurrentPickType == PickType.MultipleLayername && label == "")
            {
                // Each call adds another handler. Once the text is not empty, "+" shows that the
                // next pick appends a layer.
                TB.TextChanged += (s1, e1) => BTN.Content = (TB.Text != "") ? "+" : "...";
            }
        }

        /// <summary>
        /// Items.Remove works only when items were added directly. With ItemsSource set, WPF
        /// throws, so the fallback builds a new source of distinct non-empty strings without the
        /// selected one. Either way the text is cleared and the button hidden.
        /// </summary>
        private void bRemove_MouseLeftButtonUp(object sender, RoutedEventArgs e)
        {
            if (CBList.SelectedItem != null && CBList.SelectedItem.ToString() != "")
            {
                try
                {
                    CBList.Items.Remove(CBList.SelectedItem);
                }
                catch
                {
                    try
                    {
                        List<string> v = new List<string>();
                        foreach (object item in CBList.ItemsSource)
                        {
                            if (item is string x && x.Length > 0 && x != CBList.SelectedItem.ToString()
                                && !v.Contains(x)) v.Add(x);
                        }
                        CBList.ItemsSource = v;
                    }
                    catch { }
                }
            }
            CBList.Text = "";
            bRemove.Visibility = Visibility.Hidden;
        }

        /// <summary>
        /// Two argument forms. If any argument is a string, they are read as (text, brush) pairs,
        /// and the brush whose text matches TB case-insensitively colours the list; a trailing
        /// unpaired element is skipped by the loop bound. Otherwise the brushes are indexed by
        /// SelectedIndex. Each call adds another handler.
        /// </summary>
        public void AssignMarkup(params object[] objs)
        {
            TB.TextChanged += (s1, e1) =>
            {

                if (objs.Any(x => x is string))
                {
                    for (int i = 0; i < objs.Length - 1; i += 2)
                    {
                        if (objs[i] is string x && objs[i + 1] is SolidColorBrush y)
                        {
                            if (TB.Text.ToUpper() == x.ToUpper()) CBList.Foreground = y;
                        }
                    }
                }
                else
                {
                    int k = CBList.SelectedIndex;
                    if (k > -1 && k < objs.Length) CBList.Foreground = objs[k] as SolidColorBrush;
                }
            };
        }

        private void CBList_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Nothing is saved when kpath is empty or nothing is selected.
            if (kpath != "" && CBList.SelectedIndex > -1) Regs.Set(kpath, (kname != null && kname != "" ? kname : this.Name), CBList.SelectedItem.ToString());
            if (bRemoveAvaiable && CBList.IsEditable && CBList.SelectedItem != null && CBList.SelectedItem.ToString() != "") bRemove.Visibility = Visibility.Visible;
        }

        // neu focus va text co noi dung
        private void CBList_GotFocus(object sender, RoutedEventArgs e)
        {
            // Attached to the whole control's GotFocus in DCB_Loaded, so focus reaching any child
            // part triggers it.
            if (bRemoveAvaiable && CBList.Text != "" && CBList.IsEditable) 
                bRemove.Visibility = Visibility.Visible;
        }

        private void CBList_LostFocus(object sender, RoutedEventArgs e)
        {
            if (bRemoveAvaiable && CBList.Text != "" && CBList.IsEditable) 
                bRemove.Visibility = Visibility.Hidden;
        }

        /// <summary>
        /// The handlers are attached only when the control is loaded, so the saving and range
        /// checks apply only to changes made after that.
        /// </summary>
        private void DCB_Loaded(object sender, RoutedEventArgs e)
        {
            CBList.SelectionChanged += CBList_SelectionChanged;
            TB.TextChanged += TB_TextChanged;
            TB1.TextChanged += TB1_TextChanged;
            TB2.TextChanged += TB2_TextChanged;
            this.GotFocus += CBList_GotFocus;
            this.LostFocus += CBList_LostFocus;
        }

        private void TB_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Saves the main value under the base key, may show the remove button, then re-checks
            // the range colour.
            if (kpath != "") Regs.Set(kpath, (kname != null && kname != "" ? kname : this.Name), Value);
            if (bRemoveAvaiable && CBList.Text != "" && CBList.IsEditable) bRemove.Visibility = Visibility.Visible;
            CheckMaxMinValue();
        }
        public void CheckMaxMinValue()
        {
            // Example: Minval 0, Maxval 100 and text "150" turn the text red; a value inside the
            // range restores white.
            if (Maxval != Minval) CBList.Foreground = (Maths.Inside(Value.ToDouble(), Minval, Maxval)) ? Brushes.White : Brushes.Red;
        }
        /// <summary>
        /// Writes under the key ending in "1", the same key ShowCBList1 reads back when given no
        /// value.
        /// </summary>
        private void TB1_TextChanged(object sender, TextChangedEventArgs e)
        { if (kpath != "") Regs.Set(kpath, (kname != null && kname != "" ? kname : this.Name) + "1", Value1); }
        private void TB2_TextChanged(object sender, TextChangedEventArgs e)
        { if (kpath != "") Regs.Set(kpath, (kname != null && kname != "" ? kname : this.Name) + "2", Value2); }

        /// <summary>
        /// Takes the list from ItemsSource when set, else from Items, and passes it with 30 to
        /// Regs.SetStrings. Cast&lt;string&gt; requires every item in ItemsSource to be a string.
        /// </summary>
        public void UpdateHistoryPath()
        {
            if (HistoryPath != "")
            {
                System.Collections.IEnumerable x = CBList.ItemsSource;
                if (x == null)
                {
                    List<string> y = new List<string>();
                    foreach (object item in CBList.Items) y.Add(item.ToString());
                    Regs.SetStrings(HistoryPath, y, 30);
                    return;
                }
                List<string> l = x.Cast<string>().ToList();
                Regs.SetStrings(HistoryPath, l, 30);
            }
        }
        /// <summary>
        /// Each branch fills val. A cancelled or empty pick leaves it "", and UpdateValue then
        /// changes nothing.
        /// </summary>
        private void mBTN_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            Editor ed = Curs.Editor;
            string val = "";
            if (CurrentPickType == PickType.Distance)
            {
                // The second prompt rubber-bands from the first point; both points are converted
                // with ToWCS before measuring.
                PromptPointOptions pop = new PromptPointOptions("\nSpecify first point:");
                pop.AllowNone = true;
                PromptPointResult ppr = ed.GetPoint(pop);
                if (ppr.Status == PromptStatus.OK)
                {
                    p1 = ppr.Value.ToWCS();
                    pop = new PromptPointOptions(" Specify second point:");
                    pop.AllowNone = true;
                    pop.BasePoint = ppr.Value;
                    pop.UseBasePoint = true;
                    ppr = ed.GetPoint(pop);
                    if (ppr.Status == PromptStatus.OK)
                    {
                        p2 = ppr.Value.ToWCS();
                        // With Precision at -100, a distance is rounded to 10 decimals.
                        Distance = DoubleExtensions.Round(p1.DistanceTo(p2), Precision > -100 ? Precision : 10);
                        val = Distance.ToString();
                        EDs.WriteLine("Distance: " + val);
                    }
                }
            }
            else if (CurrentPickType == PickType.Angle)
            {
                PromptAngleOptions pao = new PromptAngleOptions("\nSpecify angle:");
                pao.AllowNone = true;
                PromptDoubleResult pdr = ed.GetAngle(pao);
                if (pdr.Status == PromptStatus.OK)
                    val = (DoubleExtensions.Round(pdr.Value * 180 / Math.PI, 5).ToString());
            }
            else if (CurrentPickType == PickType.BlockName)
            {
                val = Gets.GetBlock(false);
            }
            else if (CurrentPickType == PickType.LineWeight)
            {
                val = Gets.GetLineWeight(false);
            }
            else if (CurrentPickType == PickType.Layername)
            {
                val = Gets.GetLayerName(false);
            }
            else if (CurrentPickType == PickType.MultipleLayername)
            {
                val = Gets.GetLayerName(false);
                // Returns without change when nothing is picked or the name is already among the
                // comma-separated names. Otherwise it appends: Value "A,B" and pick "C" give
                // "A,B,C".
                if (val == "" || Value.Split(',').Any(val)) return;
                val = (Value == "") ? val : Value + "," + val;
            }
            else if (CurrentPickType == PickType.Layernames)
            {
                // Repeats the layer prompt until it returns empty, skips duplicates and updates
                // Value after each new name, so the text shows progress during picking.
                List<string> x = new List<string>();
                for (string v = Gets.GetLayerName(false); v != ""; v = Gets.GetLayerName(false))
                {
                    if (!x.Contains(v))
                    {
                        x.Add(v);
                        Value = string.Join(",", x);
                    }
                }
                val = x.Join(",");
            }
            UpdateValue(val);

        }

        /// <summary>
        /// An empty string is ignored. The value joins the list only while the remove button is
        /// visible, and then the history is saved.
        /// </summary>
        public void UpdateValue(string str)
        {
            if (str != "")
            {
                CBList.Text = str;
                if (bRemove.Visibility == Visibility.Visible)
                {
                    // Mirrors the two cases in bRemove: add to Items when there is no ItemsSource,
                    // otherwise replace ItemsSource with an extended copy.
                    System.Collections.IEnumerable x = CBList.ItemsSource;
                    if (x == null)
                    {
                        if (!CBList.Items.Contains(str))
                        {
                            CBList.Items.Add(str);
                        }
                    }
                    else
                    {
                        List<string> y = x.Cast<string>().ToList();
                        if (!y.Contains(str))
                        {
                            y.Add(str);
                            CBList.ItemsSource = y;
                        }
                    }
                }

                UpdateHistoryPath();
            }
        }

        /// <summary>
        /// Applies the RandomItemSource extension to each of the three combo boxes.
        /// </summary>
        public void RandomItemSource()
        {
            CBList.RandomItemSource();
            CBList1.RandomItemSource();
            CBList2.RandomItemSource();
        }
    }
}
