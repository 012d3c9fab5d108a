using lorlaVik.IO;
using System;
using System.Linq;
using System.Security.AccessControl;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Xml.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using lorlaVik.AutoCad;

namespace lorlaVik.Controls
{
#if false // a copy of PickType in lorlaVik.Controls.cs, which the build takes
    /// <summary>
    /// Selects what the button beside the text box does when clicked; each control keeps one value
    /// per button.
    /// </summary>
    public enum PickType
    {
        None,
        Distance,
        Coordinates,
        Angle,
        BlockName,
        GetFile,
        Textstring,
        Layername,
        LineWeight,
        LineType,
        Clear,
        Copy,
        MultipleLayername
    }
#endif
    /// <summary>
    /// Interaction logic for TextBoxWithGetDist.xaml
    /// </summary>
    public partial class TextBoxWithGetDist : lhPropertyBase
    {
        // Filter for readfile
        public string Filter1 { get; set; }
        public string Filter2 { get; set; }
        public Label BTN2 = null;
        public TextBox TB1 = null;
        public TextBox TB2 = null;
        public GridSplitter GrSplitter = null;
        private bool bDistAvaiable = false;
        private bool bDist2Avaiable = false;
        public double Maxval = 0;
        public double Minval = 0;
        /// <summary>
        /// -100 means "not set"; distance picks then round to 10 decimals instead.
        /// </summary>
        public int Precision = -100;
        public Point3d p1 = Point3d.Origin;
        public Point3d p2 = Point3d.Origin;
        public double Distance = 0;
        private PickType CurrentPickType = PickType.Distance;
        private PickType CurrentPickType2 = PickType.Distance;
        public TextBoxWithGetDist()
        {
            InitializeComponent();

            // The base class exposes TB, BTN and GR, so the named template parts are handed over
            // before any handler uses them.
            TB = mTB;
            TB1 = mTB1;
            TB2 = mTB2;
            BTN = mBTN;
            BTN2 = mBTN2;
            GrSplitter = mS2;
            GR = gbMain;

            Value = "";
            Value1 = "";
            // Every edit is written to the registry at once under kname (or the control Name when
            // kname is empty); nothing is stored while kpath is empty.
            TB.TextChanged += (s, e) =>
            {
                Value = TB.Text;
                if (kpath != "") Regs.Set(kpath, (kname != null && kname != "") ? kname : Name, TB.Text, RegTFType.YesNo);
                CheckMaxMinValue();
            };
            // The second and third boxes share the same registry key with "TB1" or "TB2" appended,
            // so they never overwrite the main value.
            TB1.TextChanged += (s, e) =>
            {
                Value1 = TB1.Text;
                if (kpath != "") Regs.Set(kpath, ((kname != null && kname != "") ? kname : Name) + "TB1", TB1.Text, RegTFType.YesNo);
            };
            TB2.TextChanged += (s, e) =>
            {
                Value2 = TB2.Text;
                if (kpath != "") Regs.Set(kpath, ((kname != null && kname != "") ? kname : Name) + "TB2", TB2.Text, RegTFType.YesNo);
            };

            // Both flags are false here, so the buttons start hidden and their columns collapsed
            // until ShowBDist or ShowBDist2 is called.
            bDist.Visibility = bDistAvaiable ? Visibility.Visible : Visibility.Hidden;
            BTN.Visibility = bDistAvaiable ? Visibility.Visible : Visibility.Hidden;
            BTN2.Visibility = bDist2Avaiable ? Visibility.Visible : Visibility.Hidden;

            gbMain.ColumnDefinitions[5].Width = bDistAvaiable ? new GridLength(25) : new GridLength(0);
            gbMain.ColumnDefinitions[6].Width = bDist2Avaiable ? new GridLength(25) : new GridLength(0);

            this.DataContext = this;
        }
        /// <summary>
        /// Range check runs only when Maxval and Minval differ; with both left at 0 the colour is
        /// never changed.
        /// </summary>
        public void CheckMaxMinValue()
        {
            if (Maxval != Minval)
                TB.Foreground = Maths.Inside(Maths.ToDouble(TB.Text), Minval, Maxval) ? System.Windows.Media.Brushes.White : System.Windows.Media.Brushes.Red;
        }
        /// <summary>
        /// Shows the first button, gives it a default glyph for the pick type unless a label is
        /// passed, and keeps the file filter for GetFile.
        /// </summary>
        public void ShowBDist(PickType pt = PickType.Distance,
            string label = "", string tooltip = "",
            string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            CurrentPickType = pt;
            bDist.Visibility = Visibility.Visible;
            BTN.Visibility = Visibility.Visible;
            gbMain.ColumnDefinitions[5].Width = new GridLength(25);
            if (pt == PickType.BlockName ||
                pt == PickType.Layername ||
                pt == PickType.Textstring ||
                pt == PickType.MultipleLayername)
                BTN.Content = label != "" ? label : "...";
            else if (pt == PickType.Angle)
                BTN.Content = label != "" ? label : "⌮";
            else if (pt == PickType.Distance || pt == PickType.Coordinates)
                BTN.Content = label != "" ? label : "⌱";
            else if (pt == PickType.Clear)
                BTN.Content = label != "" ? label : "🗙";
            else
                BTN.Content = label != "" ? label : "🗘";

            // A tooltip is set whenever a type other than None is chosen, using the enum name as
            // the default text.
            if (tooltip != "" || CurrentPickType != PickType.None)
                BTN.ToolTip = tooltip != "" ? tooltip : "Click to get " + CurrentPickType.ToString();

            Filter1 = filter;
        }
        /// <summary>
        /// Same as ShowBDist for the second button, except MultipleLayername falls through to the
        /// default glyph here.
        /// </summary>
        public void ShowBDist2(PickType pt = PickType.Distance,
            string label = "", string tooltip = "",
            string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            CurrentPickType2 = pt;
            bDist2.Visibility = Visibility.Visible;
            BTN2.Visibility = Visibility.Visible;
            gbMain.ColumnDefinitions[6].Width = new GridLength(25);
            if (pt == PickType.BlockName ||
                pt == PickType.Layername ||
                pt == PickType.Textstring)
                BTN2.Content = label != "" ? label : "...";
            else if (pt == PickType.Angle)
                BTN2.Content = label != "" ? label : "⌮";
            else if (pt == PickType.Distance || pt == PickType.Coordinates)
                BTN2.Content = label != "" ? label : "⌱";
            else if (pt == PickType.Clear)
                BTN2.Content = label != "" ? label : "🗙";
            else
                BTN2.Content = label != "" ? label : "🗘";

            if (tooltip != "" || CurrentPickType2 != PickType.None)
                BTN2.ToolTip = tooltip != "" ? tooltip : "Click to get " + CurrentPickType2.ToString();

            Filter2 = filter;
        }
        /// <summary>
        /// Column 2 holds TB1; it is 0 wide in the XAML, so TB1 stays invisible until one of these
        /// overloads is called.
        /// </summary>
        public void ShowTB1(GridLength gr, double min)
        {
            gbMain.ColumnDefinitions[2].Width = gr;
            gbMain.ColumnDefinitions[2].MinWidth = min;
        }
        public void ShowTB1(double min = 0)
        {
            gbMain.ColumnDefinitions[2].Width = new GridLength(1, GridUnitType.Star);
            // MinWidth is only set for values above a small tolerance, so the default 0 leaves any
            // earlier minimum in place.
            if (min > 0.00001) gbMain.ColumnDefinitions[2].MinWidth = min;
        }
        private void Button_Click(object sender, MouseButtonEventArgs e)
        {
            Border b = sender as Border;
            // The clicked Border is told apart by a "2" in its name, so bDist2 reads the second
            // pick type and filter.
            var t = b.Name.Any("2") ? CurrentPickType2 : CurrentPickType;
            var ed = Curs.Editor;

            if (t == PickType.Distance)
            {
                var options = new PromptPointOptions("\nSpecify first point:");
                options.AllowNone = true;
                var result = ed.GetPoint(options);
                if (result.Status == PromptStatus.OK)
                {
                    // Stored in WCS, while the second prompt's rubber band uses the raw UCS value
                    // as its base point.
                    p1 = result.Value.ToWCS();
                    options = new PromptPointOptions(" Specify second point:");
                    options.AllowNone = true;
                    options.BasePoint = result.Value;
                    options.UseBasePoint = true;
                    result = ed.GetPoint(options);
                    if (result.Status == PromptStatus.OK)
                    {
                        p2 = result.Value.ToWCS();
                        // Example: with Precision unset, a 3.14159265358979 distance is rounded to
                        // 10 places, giving 3.1415926536.
                        Distance = p1.DistanceTo(p2).Round(Precision > -100 ? Precision : 10);
                        TB.Text = Distance.ToString();
                        EDs.WriteLine("Distance: " + TB.Text);
                    }
                }
            }
            else if(t == PickType.Coordinates)
            {
                var options = new PromptPointOptions("\nSpecify a point:");
                options.AllowNone = true;
                var result = ed.GetPoint(options);
                if (result.Status == PromptStatus.OK)
                {
                    p1 = result.Value.ToWCS();
                    // Coordinates are formatted by Sysvar.Luprec and written to Value, Value1 and
                    // Value2 rather than to the text boxes.
                    Value = Sysvar.Luprec(p1.X, -1);
                    Value1 = Sysvar.Luprec(p1.Y, -1);
                    Value2 = Sysvar.Luprec(p1.Z, -1);
                }
            }
            else if (t == PickType.Angle)
            {
                var options = new PromptAngleOptions("\nSpecify angle:");
                options.AllowNone = true;
                var result = ed.GetAngle(options);
                // GetAngle returns radians; the box shows degrees, e.g. π/2 becomes 90.
                if (result.Status == PromptStatus.OK)
                    TB.Text = (result.Value * 180 / Math.PI).Round(5).ToString();
            }
            else if(t == PickType.BlockName)
            {
                var st = Gets.GetBlock();
                if (st != "") TB.Text = st;
            }
            else if (t == PickType.LineWeight)
            {
                var st = Gets.GetLineWeight();
                if (st != "") TB.Text = st;
            }
            else if (t == PickType.LineType)
            {
                var st = Gets.GetLineType();
                if (st != "") TB.Text = st;
            }
            else if (t == PickType.Textstring)
            {
                var st = Gets.GetText();
                if (st != "") TB.Text = st;
            }
            else if (t == PickType.Layername)
            {
                var st = Gets.GetLayerName();
                if (st != "") TB.Text = st;
            }
            else if (t == PickType.MultipleLayername)
            {
                var st = Gets.GetLayerName();
                // A layer already in the comma list is not added again, so repeated picks leave
                // the value unchanged.
                if (st == "" || Value.Split(",").Any(st)) return;
                Value = Value == "" ? st : Value + "," + st;
            }
            else if (t == PickType.GetFile)
            {
                var l = lorlaVik.IO.Files.GetPath(kpath,
                    Name, false, "", TB.Text, b.Name.Any("2") ? Filter2 : Filter1);
                // Only the first returned path is used; an empty result leaves the text as it was.
                if (l.Any()) TB.Text = l.FirstOrDefault();
            }
            else if (t == PickType.Clear) TB.Text = "";
            else if (t == PickType.Copy) System.Windows.Clipboard.SetText(TB.Text);
        }
    }
}
