/*
 * A WPF input row for an AutoCAD add-in: a main text box, two side text boxes and up to two pick
 * buttons whose grid columns stay at zero width until ShowBDist or ShowBDist2 reveals them. Each
 * text box copies its text into its value property and, when kpath is non-empty, into the registry
 * under kname or the control's Name. A click on either button reads the pick type stored by the
 * matching Show call and runs an AutoCAD prompt, dialog or clipboard action for it. Most branches
 * leave their result in the main text box.
 */
using lorlaVik.AutoCad;

using System;
using System.Linq;
using System.IO;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Input;

using AcColor = Autodesk.AutoCAD.Colors.Color;
using AcExc = Autodesk.AutoCAD.Runtime.Exception;
using Win = System.Windows;
using DialogResult = System.Windows.Forms.DialogResult;
using Path = System.IO.Path;
using Polyline = Autodesk.AutoCAD.DatabaseServices.Polyline;
using DataTable = System.Data.DataTable;
using Image = System.Windows.Controls.Image;
using lorlaVik.IO;
using static lorlaVik.Regs;

namespace lorlaVik.Controls
{
    /// <summary>
    /// DarkTextBox.xaml에 대한 상호 작용 논리
    /// </summary>
    public partial class DarkTextBox : lhPropertyBase
    {
        /// <summary>
        /// File dialog filters for the GetFile, DWG and GetSavePath picks; ShowBDist sets Filter1
        /// and ShowBDist2 sets Filter2, and Button_Click uses Filter2 when the clicked border's
        /// name passes Any("2").
        /// </summary>
        public string Filter1 { get; set; }
        public string Filter2 { get; set; }

        public Label BTN2 = null;
        public TextBox TB1 = null;
        public TextBox TB2 = null;
        public GridSplitter GrSplitter = null;
        /// <summary>
        /// Both start false, so the constructor hides the pick buttons and zeroes their columns;
        /// ShowBDist and ShowBDist2 set them true.
        /// </summary>
        private bool                    bDistAvaiable = false;
             bool                    bDist2Avaiable = false;
        /// <summary>
        /// Range for CheckMaxMinValue; while the two are equal, as with the default 0 and 0, no
        /// colour check runs.
        /// </summary>
        public                      double Maxval = 0, Minval = 0;
        /// <summary>
        /// -100 means unset, and Distance picks then round to 10 places; any larger value is passed
        /// to Round instead.
        /// </summary>
        public                      int Precision = -100;
        /// <summary>
        /// Last picked points after ToWCS; a Distance pick sets both, a Coordinates pick sets only
        /// p1.
        /// </summary>
        public                      Autodesk.AutoCAD.Geometry.Point3d p1 = Autodesk.AutoCAD.Geometry.Point3d.Origin;
        public                      Autodesk.AutoCAD.Geometry.Point3d p2 = Autodesk.AutoCAD.Geometry.Point3d.Origin;
        public                      double Distance = 0.0;
        /// <summary>
        /// Pick modes for the first and second button; Distance until ShowBDist or ShowBDist2
        /// replaces them.
        /// </summary>
        private PickType CurrentPickType = PickType.Distance;
        private PickType CurrentPickType2 = PickType.Distance;

        public DarkTextBox()
        {
            InitializeComponent();

            TB  = mTB;
            TB1 = mTB1;
            TB2 = mTB2;
            BTN = mBTN;
            BTN2 = mBTN2;
            GrSplitter = mS2;
            GR = gbMain;

            // TB, TB1, TB2 가 할당된 이후에 등록해줄 것
            Value  = "";
            Value1 = "";

            // Every edit updates Value, saves the text when kpath is set, and recolours the text
            // through CheckMaxMinValue.
            TB.TextChanged += new TextChangedEventHandler((s, e) => {
                Value = TB.Text;
                if (kpath != "") Regs.Set<string>(kpath, kname != null && kname != "" ? kname : Name, TB.Text, RegTFType.YesNo);
                CheckMaxMinValue();
            });
            TB1.TextChanged += new TextChangedEventHandler((s, e) => {
                Value1 = TB1.Text;
                // The side boxes reuse the main key with TB1 or TB2 appended, so a control named
                // Width saves WidthTB1, and they skip the range check.
                if (kpath != "") Regs.Set<string>(kpath, (kname != null && kname != "" ? kname : Name) + "TB1", TB1.Text, RegTFType.YesNo);
            });
            TB2.TextChanged += new TextChangedEventHandler((s, e) => {
                Value2 = TB2.Text;
                if (kpath != "") Regs.Set<string>(kpath, (kname != null && kname != "" ? kname : Name) + "TB2", TB2.Text, RegTFType.YesNo);
            });

            bDist.Visibility = bDistAvaiable ? Visibility.Visible: Visibility.Hidden;
            BTN.Visibility = bDistAvaiable ? Visibility.Visible : Visibility.Hidden;
            BTN2.Visibility = bDist2Avaiable ? Visibility.Visible : Visibility.Hidden;
            GrSplitter.Visibility = Visibility.Hidden;
            // Columns 5 and 6 hold the pick buttons; width 0 removes them from the layout, since
            // Hidden alone still reserves their space.
            gbMain.ColumnDefinitions[5].Width = bDistAvaiable ? new GridLength(25) : new GridLength(0);
            gbMain.ColumnDefinitions[6].Width = bDist2Avaiable ? new GridLength(25) : new GridLength(0);

            // Prints each column width through EDs.Princ after the splitter is dragged.
            mS2.DragCompleted += (s1, e1) =>
            {
                EDs.Princ("DragCompleted gbMain.ColumnDefinitions: ", "");
                foreach (var c in gbMain.ColumnDefinitions)
                {
                    EDs.Princ("    c=" + c.Width.ToString(), "");
                }
            };
            // XAML bindings resolve against the control itself.
            DataContext = this;
        }

        public void CheckMaxMinValue()
        {
            if (Maxval != Minval) TB.Foreground = Maths.Inside(TB.Text.ToDouble(), Minval, Maxval) ? Brushes.White : Brushes.Red;
        }

        /// <summary>
        /// Reveals the first pick button, stores its pick type and filter, and prints the column
        /// widths. A non-empty label becomes the caption; otherwise a symbol is chosen by pick
        /// type. Unless the type is None with no tooltip given, the tooltip defaults to "Click to
        /// get" plus the type name, so ShowBDist(PickType.Angle) shows ⌮ with tooltip "Click to get
        /// Angle".
        /// </summary>
        public void ShowBDist(PickType pt = PickType.Distance, string label = "", string tooltip = "", string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            CurrentPickType = pt;
            bDist.Visibility = Visibility.Visible;
            BTN.Visibility = Visibility.Visible;
            bDistAvaiable = true;
            gbMain.ColumnDefinitions[5].Width = new GridLength(25);
            EDs.Princ("ShowBDist gbMain.ColumnDefinitions: ", "");
            foreach (var c in gbMain.ColumnDefinitions) EDs.Princ("    c=" + c.Width.ToString(), "");

            if (pt == PickType.BlockName | 
                pt == PickType.Layername | 
                pt == PickType.Textstring | 
                pt == PickType.MultipleLayername) BTN.Content = label != "" ? label : "...";
            else if (pt == PickType.Angle) BTN.Content = label != "" ? label : "⌮";
            else if (pt == PickType.Distance | 
                     pt == PickType.Coordinates) BTN.Content = label != "" ? label : "⌱";
            else if (pt == PickType.Clear) BTN.Content = label != "" ? label : "🗙";
            else BTN.Content = label != "" ? label : "🗘";
            if (tooltip != "" || CurrentPickType != PickType.None) BTN.ToolTip = tooltip != "" ? tooltip : "Click to get " + CurrentPickType.ToString();
            Filter1 = filter;
        }

        /// <summary>
        /// Does what ShowBDist does for the second button, using column 6 and Filter2, but without
        /// printing widths.
        /// </summary>
        public void ShowBDist2(PickType pt = PickType.Distance, string label = "", string tooltip = "", string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            CurrentPickType2 = pt;
            bDist2.Visibility = Visibility.Visible;
            BTN2.Visibility = Visibility.Visible;
            bDist2Avaiable = true;
            gbMain.ColumnDefinitions[6].Width = new GridLength(25);

            // Unlike ShowBDist, MultipleLayername is not listed here, so for it this button falls
            // through to the last branch and shows 🗘.
            if (pt == PickType.BlockName |
                pt == PickType.Layername |
                pt == PickType.Textstring) BTN2.Content = label != "" ? label : "...";
            else if (pt == PickType.Angle) BTN2.Content = label != "" ? label : "⌮";
            else if (pt == PickType.Distance |
                     pt == PickType.Coordinates) BTN2.Content = label != "" ? label : "⌱";
            else if (pt == PickType.Clear) BTN2.Content = label != "" ? label : "🗙";
            else BTN2.Content = label != "" ? label : "🗘";
            if (tooltip != "" || CurrentPickType2 != PickType.None) BTN2.ToolTip = tooltip != "" ? tooltip : "Click to get " + CurrentPickType2.ToString();
            Filter2 = filter;
        }

        /// <summary>
        /// Sets column 2 to the given width and minimum, and shows the splitter only if TB1 is
        /// visible at that moment.
        /// </summary>
        public void ShowTB1(GridLength gr, double min)
        {
            gbMain.ColumnDefinitions[2].Width = gr;
            gbMain.ColumnDefinitions[2].MinWidth = min;
            GrSplitter.Visibility = TB1.Visibility;
        }

        /// <summary>
        /// Makes column 2 take star space and always shows the splitter; MinWidth changes only for
        /// min above 0.00001, so the default 0 leaves it as it was.
        /// </summary>
        public void ShowTB1(double min = 0)
        {
            gbMain.ColumnDefinitions[2].Width = new GridLength(1, GridUnitType.Star);
            GrSplitter.Visibility = Visibility.Visible;
            if (min > 0.00001) gbMain.ColumnDefinitions[2].MinWidth = min;
        }

        /// <summary>
        /// Serves both pick borders and runs one branch for the chosen pick type. Cancelled prompts
        /// and empty picks leave the text unchanged, but GetSavePath writes back whatever it
        /// returns.
        /// </summary>
        private void Button_Click(object sender, MouseButtonEventArgs e)
        {
            Border b = sender as Border;
            PickType prop = (b.Name.Any("2")) ? CurrentPickType2 : CurrentPickType;

            Autodesk.AutoCAD.EditorInput.Editor ed = AutoCad.Curs.Editor;

            // Two prompts, the second drawing from the first point; for example (0,0,0) and
            // (3,4,0) with Precision unset give 5.
            if (prop == PickType.Distance)
            {
                var opt = new Autodesk.AutoCAD.EditorInput.PromptPointOptions("\nSpecify first point:") { AllowNone = true };
                var pr = ed.GetPoint(opt);
                if (pr.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                {
                    p1 = pr.Value.ToWCS();
                    opt = new Autodesk.AutoCAD.EditorInput.PromptPointOptions(" Specify second point:") { AllowNone = true
                    , BasePoint = pr.Value
                    , UseBasePoint = true
                    };
                    pr = ed.GetPoint(opt);
                    // Cancelling here keeps the new p1 but leaves p2, Distance and the text as
                    // they were.
                    if (pr.Status != Autodesk.AutoCAD.EditorInput.PromptStatus.OK) return;

                    p2 = pr.Value.ToWCS();
                    Distance = p1.DistanceTo(p2).Round(Precision > -100 ? Precision : 10);
                    TB.Text = Distance.ToString();
                    ("Distance: " + TB.Text).WriteLine();
                }
            }
            else if(prop == PickType.Coordinates)
            {
                var opt = new Autodesk.AutoCAD.EditorInput.PromptPointOptions("\nSpecify a point:") { AllowNone = true };
                var pr = ed.GetPoint(opt);
                if (pr.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                {
                    p1 = pr.Value.ToWCS();
                    // X, Y and Z go to Value, Value1 and Value2 as strings formatted by
                    // Sysvar.Luprec.
                    Value = Sysvar.Luprec(p1.X);
                    Value1 = Sysvar.Luprec(p1.Y);
                    Value2 = Sysvar.Luprec(p1.Z);
                }
            }
            else if(prop == PickType.Angle)
            {
                var opt = new Autodesk.AutoCAD.EditorInput.PromptAngleOptions("\nSpecify angle:") { AllowNone = true };
                var pr = ed.GetAngle(opt);
                // GetAngle returns radians, so the value is converted to degrees and rounded to 5
                // places; π/2 gives 90.
                if (pr.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK) TB.Text = (pr.Value * 180 / Math.PI).Round(5).ToString();
            }
            else if(prop == PickType.BlockName)
            {
                // Here and in the next branches through Layername, an empty result leaves the text
                // unchanged.
                string t = AutoCad.Gets.GetBlock();
                if (t != "") TB.Text = t;
            }
            else if(prop == PickType.LineWeight)
            {
                string t = AutoCad.Gets.GetLineWeight();
                if (t != "") TB.Text = t;
            }
            else if(prop == PickType.LineType)
            {
                string t = AutoCad.Gets.GetLineType();
                if (t != "") TB.Text = t;
            }
            else if(prop == PickType.Textstring || prop == PickType.Text || prop == PickType.Text3d)
            {
                string t = AutoCad.Gets.GetText();
                if (t != "") TB.Text = t;
            }
            else if (prop == PickType.Layername)
            {
                string t = AutoCad.Gets.GetLayerName();
                if (t != "") TB.Text = t;
            }
            else if (prop == PickType.GetFile || prop == PickType.DWG)
            {
                // Opens a file dialog seeded with the current text and this button's filter,
                // keeping only the first returned path.
                List<string> getFiles = IO.Files.GetPath(kpath, Name, false, "", TB.Text, (b.Name.Any("2") ? Filter2 : Filter1));
                if (getFiles.Any()) TB.Text = getFiles.FirstOrDefault();

            }

            else if (prop == PickType.GetSavePath)
            {
                string getFile = IO.Files.GetSavePath(kpath, Name, "", TB.Text, (b.Name.Any("2") ? Filter2 : Filter1));
                TB.Text = getFile;
            }
            else if(prop == PickType.OpenFolder)
            {
                // Opens the folder of the path in the main box, and only if that folder exists.
                if (Directory.Exists(Path.GetDirectoryName(TB.Text))) IO.Files.OpenWithDefaultApp(Path.GetDirectoryName(TB.Text));
            }
            else if(prop == PickType.Clear) TB.Text = "";
            else if(prop == PickType.Copy)
            {
                try
                {
                    // Errors from Clipboard.SetText, which can throw while another process holds
                    // the clipboard, are ignored.
                    Clipboard.SetText(TB.Text);
                }
                catch
                {

                }
            }
            else if(prop == PickType.MultipleLayername)
            {
                string t = AutoCad.Gets.GetLayerName();
                // Returns early when nothing is picked or Any(t) finds the name among the
                // comma-split entries; otherwise appends it, so "A,B" plus C becomes "A,B,C".
                if (t == "" || Value.Split(",").Any(t)) return;
                Value = Value == "" ? t : Value + "," + t;
            }
            else if(prop == PickType.Layernames)
            {
                List<string> r = new List<string>();

                // Prompts until an empty name comes back, adding each new layer once; picks A, B,
                // A and then nothing give "A,B".
                for (string t = AutoCad.Gets.GetLayerName(); t != ""; t = AutoCad.Gets.GetLayerName())
                {
                    if (!r.Contains(t))
                    {
                        r.Add(t);
                        Value = string.Join(",", r);
                    }
                }

                Value = r.Join(",");
            }
        }
    }
}
