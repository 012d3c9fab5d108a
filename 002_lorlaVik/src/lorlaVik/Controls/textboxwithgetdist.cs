/*
 * Provides a WPF input field whose text is mirrored into Value and saved to the registry under a
 * key path as it changes, with an optional second text box saved alongside. One or two small
 * buttons stay hidden until ShowBDist or ShowBDist2 sets a pick mode. Button_Click then fills the
 * text from an AutoCAD prompt: a measured distance, an angle, a block, layer, text or line-weight
 * pick, a file path, or a pipe-joined list. When a min and max are set, the text turns red while
 * its number is outside that range.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Interaction logic for TextBoxWithGetDist.xaml
    /// </summary>
    public partial class TextBoxWithGetDist : lhPropertyBase
    {
        public string Value1 { get; set; }
        public string Filter1 { get; set; }
        public string Filter2 { get; set; }
        public Label BTN2 = null;
        public TextBox TB1 = null;
        /// <summary>
        /// Both start false, so the pick-button columns are collapsed until ShowBDist or ShowBDist2
        /// turns them on.
        /// </summary>
        bool bDistAvaiable = false, bDist2Avaiable = false;
        /// <summary>
        /// Equal values, such as the default 0 and 0, switch the range colouring off.
        /// </summary>
        public double Maxval = 0, Minval = 0;
        /// <summary>
        /// -100 means no precision was set, in which case picked distances are rounded to 10
        /// decimals.
        /// </summary>
        public int Precision = -100;
        /// <summary>
        /// WCS points of the last distance pick, kept after Button_Click for other code to read.
        /// </summary>
        public Point3d p1 = Point3d.Origin, p2 = Point3d.Origin;
        public double Distance = 0;
        private PickType CurrentPickType = PickType.Distance, CurrentPickType2 = PickType.Distance;
        public TextBoxWithGetDist()
        {
            InitializeComponent();
            TB = mTB;
            TB1 = mTB1;
            BTN = mBTN;
            BTN2 = mBTN2;
            GR = gbMain;
            Value = "";
            // The setting name is kname when it is non-empty, otherwise the control's Name.
            // Nothing is saved when kpath is empty.
            TB.TextChanged += (s, e) =>
            {
                Value = TB.Text;
                if (kpath != "") Regs.Set<string>(kpath, kname != null && kname != "" ? kname : Name, TB.Text, RegTFType.YesNo);
                CheckMaxMinValue();
            };
            TB1.TextChanged += (s, e) =>
            {
                // The second text box is saved under the same setting name with "TB1" appended.
                Regs.Set<string>(kpath, (kname != null && kname != "" ? kname : Name) + "TB1", TB1.Text, RegTFType.YesNo);
            };
            bDist.Visibility = bDistAvaiable ? Visibility.Visible : Visibility.Collapsed;
            mBTN.Visibility = bDistAvaiable ? Visibility.Visible : Visibility.Collapsed;
            mBTN2.Visibility = bDist2Avaiable ? Visibility.Visible : Visibility.Collapsed;
            // Column 1 holds the second text box and stays at zero width until ShowTB1 is called.
            gbMain.ColumnDefinitions[1].Width = new GridLength(0);
            gbMain.ColumnDefinitions[2].Width = bDistAvaiable ? new GridLength(25) : new GridLength(0);
            gbMain.ColumnDefinitions[3].Width = bDist2Avaiable ? new GridLength(25) : new GridLength(0);
            DataContext = this;
        }
        public void CheckMaxMinValue()
        {
            if (Maxval != Minval)
            {
                // Example: with Minval 0 and Maxval 10, "12" turns the text red and "5" black.
                TB.Foreground = Maths.Inside(Maths.ToDouble(TB.Text), Minval, Maxval) ? Brushes.Black : Brushes.Red;
            }
        }
        /// <summary>
        /// Also sets which prompt the first button runs. Without a label, the button shows a glyph
        /// chosen by the pick type.
        /// </summary>
        public void ShowBDist(PickType pt = PickType.Distance, string label = "", string tooltip = "", string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            CurrentPickType = pt;
            bDist.Visibility = Visibility.Visible;
            mBTN.Visibility = Visibility.Visible;
            gbMain.ColumnDefinitions[2].Width = new GridLength(25);
            if (pt == PickType.Textstring || pt == PickType.BlockName || pt == PickType.Layername) mBTN.Content = label != "" ? label : "...";
            else if (pt == PickType.Angle) mBTN.Content = label != "" ? label : "⌮";
            else if (pt == PickType.Distance) mBTN.Content = label != "" ? label : "⌱";
            else if (pt == PickType.Clear) mBTN.Content = label != "" ? label : "🗙";
            else mBTN.Content = label != "" ? label : "🗘";

            // A default "Click to get ..." tooltip is given for every type except ShowDialog,
            // which gets a tooltip only when one is passed.
            if (tooltip != "" || CurrentPickType != PickType.ShowDialog) mBTN.ToolTip = tooltip != "" ? tooltip : "Click to get " + CurrentPickType.ToString();
            Filter1 = filter;
        }
        /// <summary>
        /// Same as ShowBDist but for the second button, whose mode and file filter are stored
        /// separately.
        /// </summary>
        public void ShowBDist2(PickType pt = PickType.Distance, string label = "", string tooltip = "", string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            bDist2.Visibility = Visibility.Visible;
            mBTN2.Visibility = Visibility.Visible;
            gbMain.ColumnDefinitions[3].Width = new GridLength(25);
            if (pt == PickType.Textstring || pt == PickType.BlockName || pt == PickType.Layername) mBTN2.Content = label != "" ? label : "...";
            else if (pt == PickType.Angle) mBTN2.Content = label != "" ? label : "⌮";
            else if (pt == PickType.Distance) mBTN2.Content = label != "" ? label : "⌱";
            else if (pt == PickType.Clear) mBTN2.Content = label != "" ? label : "🗙";
            else mBTN2.Content = label != "" ? label : "🗘";
            CurrentPickType2 = pt;
            if (tooltip != "" || CurrentPickType2 != PickType.ShowDialog) mBTN2.ToolTip = tooltip != "" ? tooltip : "Click to get " + CurrentPickType2.ToString();
            Filter2 = filter;
        }
        public void ShowTB1(GridLength gr, double min)
        {
            gbMain.ColumnDefinitions[1].Width = gr;
            gbMain.ColumnDefinitions[1].MinWidth = min;
        }
        /// <summary>
        /// Gives the second text box a star-sized share of the row, with a minimum width only when
        /// min is positive.
        /// </summary>
        public void ShowTB1(double min = 0)
        {
            gbMain.ColumnDefinitions[1].Width = new GridLength(1, GridUnitType.Star);
            if (min > 0) gbMain.ColumnDefinitions[1].MinWidth = min;
        }

        /// <summary>
        /// One handler serves both buttons; a border whose name contains "2" runs the second
        /// button's pick type.
        /// </summary>
        private void Button_Click(object sender, MouseButtonEventArgs e)
        {
            Border bo = sender as Border;
            PickType CUR = bo.Name.Any("2") ? CurrentPickType2 : CurrentPickType;
            Editor ed = Active.Editor;
            if (CUR == PickType.Distance)
            {
                PromptPointOptions ppo = new("\nSpecify first point:");
                ppo.AllowNone = true;
                var ppr = ed.GetPoint(ppo);
                if (ppr.Status == PromptStatus.OK)
                {
                    p1 = ppr.Value.ToWCS();
                    // The second prompt rubber-bands from the first point, and the distance is
                    // taken between the two points after converting to WCS.
                    ppo = new(" Specify second point:");
                    ppo.AllowNone = true;
                    ppo.BasePoint = ppr.Value;
                    ppo.UseBasePoint = true;
                    ppr = ed.GetPoint(ppo);
                    if (ppr.Status == PromptStatus.OK)
                    {
                        p2 = ppr.Value.ToWCS();
                        // Example: with Precision 2, points 3.14159 apart give "3.14" in the box.
                        Distance = p1.DistanceTo(p2).Round(Precision > -100 ? Precision : 10);
                        TB.Text = Distance.ToString();
                        EDs.WriteLine("Distance: " + TB.Text);
                    }
                }
            }
            else if (CUR == PickType.Angle)
            {
                PromptAngleOptions pao = new("\nSpecify angle:");
                pao.AllowNone = true;
                var pdr = ed.GetAngle(pao);
                // The prompt returns radians, converted here to degrees at 5 decimals, e.g. π/2
                // becomes 90.
                if (pdr.Status == PromptStatus.OK) TB.Text = (pdr.Value * 180 / Math.PI).Round(5).ToString();
            }
            else if (CUR == PickType.BlockName)
            {
                var a = Gets.GetBlock(false);
                // An empty result leaves the current text unchanged; the same holds for the other
                // single picks below.
                if (a != "") TB.Text = a;
            }
            else if (CUR == PickType.LineWeight)
            {
                var a = Gets.GetLineWeight(false);
                if (a != "") TB.Text = a;
            }
            else if (CUR == PickType.Textstring)
            {
                var a = Gets.GetText(false);
                if (a != "") TB.Text = a;
            }
            else if (CUR == PickType.Layername)
            {
                var a = Gets.GetLayerName(false);
                if (a != "") TB.Text = a;
            }
            else if (CUR == PickType.GetFile)
            {
                // The second button uses its own file filter, and only the first returned path is
                // kept.
                var files = Files.GetPath(kpath, Name, false, "", TB.Text, bo.Name.Any("2") ? Filter2 : Filter1);
                if (files.Any()) TB.Text = files.FirstOrDefault();
            }
            else if (CUR == PickType.MultipleLayername)
            {
                // Picks repeat until an empty result. Each new name is appended to Value, not to
                // the text box, with "|" between names and repeats skipped: Value "A" plus picks
                // "B" and "A" becomes "A|B".
                for (string a = Gets.GetLayerName(false); a != ""; a = Gets.GetLayerName(false))
                {
                    if (!Value.Split("|").Contains(a)) Value += (Value == "" ? a : "|" + a);
                }
            }
            else if (CUR == PickType.MultipleBlockName)
            {
                for (string a = Gets.GetBlock(false); a != ""; a = Gets.GetBlock(false))
                {
                    if (!Value.Split("|").Contains(a)) Value += (Value == "" ? a : "|" + a);
                }
            }
            else if (CUR == PickType.Clear) TB.Text = "";
        }
    }
}
