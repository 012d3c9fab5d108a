/*
 * Property row that combines a text box with up to two pick buttons that fill the box from the
 * drawing or from a file dialog. The constructor binds the XAML parts to fields, copies each text
 * change into Value, saves it to the registry when kpath is set, and recolours the text against
 * Minval and Maxval. ShowBDist and ShowBDist2 reveal the first or second button, open grid column
 * 5 or 6 to 25 pixels, and store its pick type, glyph, tooltip and file filter. Button_Click uses
 * the name of the clicked border to choose which pick type runs.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;
using System.Windows;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Input;
using lorlaVik.AutoCad;
using lorlaVik.IO;
using lorlaVik.Controls;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Interaction logic for ButtonProperty.xaml
    /// </summary>
    public partial class ButtonProperty : lhPropertyBase
    {
        /// <summary>
        /// File dialog filters for the first and second button, used only by the GetFile pick type.
        /// </summary>
        public string Filter1 { get; set; }
        public string Filter2 { get; set; }
        public System.Windows.Controls.Label BTN2 = null;
        public System.Windows.Controls.Button BT = null;
        public System.Windows.Controls.Button BT1 = null;
        public System.Windows.Controls.Button BT2 = null;
        public System.Windows.Controls.GridSplitter GrSplitter = null;
        /// <summary>
        /// Both start false, so both buttons are hidden and their columns are zero width until
        /// ShowBDist or ShowBDist2 is called.
        /// </summary>
        private bool bDistAvaiable = false;
        private bool bDist2Avaiable = false;
        /// <summary>
        /// When Maxval equals Minval, as with both at 0, CheckMaxMinValue does no range check.
        /// </summary>
        public double Maxval = 0;
        public double Minval = 0;
        /// <summary>
        /// -100 means no precision was set, and picked distances are then rounded to 10 decimals.
        /// </summary>
        public int Precision = -100;
        /// <summary>
        /// Last picked points, converted to WCS by Button_Click.
        /// </summary>
        public Autodesk.AutoCAD.Geometry.Point3d p1 = Autodesk.AutoCAD.Geometry.Point3d.Origin;
        public Autodesk.AutoCAD.Geometry.Point3d p2 = Autodesk.AutoCAD.Geometry.Point3d.Origin;
        public double Distance = 0;
        PickType CurrentPickType = PickType.Distance;
        PickType CurrentPickType2 = PickType.Distance;

        public ButtonProperty()
        {
            InitializeComponent();
            BT = this.mTB;
            BT1 = this.mTB1;
            BT2 = this.mTB2;
            this.BTN = this.mBTN;
            BTN2 = this.mBTN2;
            GrSplitter = this.mS2;
            this.GR = gbMain;
            this.Value = "";
            this.Value1 = "";
            TB.TextChanged += (s, e) =>
            {
                this.Value = TB.Text;
                // The registry value name is kname when it is set, otherwise the control's Name.
                if (kpath != "") Regs.Set(kpath, (kname == null || kname == "") ? this.Name : kname, TB.Text, RegTFType.YesNo);
                CheckMaxMinValue();

            };
            bDist.Visibility = bDistAvaiable ? Visibility.Visible : Visibility.Hidden;
            BTN.Visibility = bDistAvaiable ? Visibility.Visible : Visibility.Hidden;
            BTN2.Visibility = bDist2Avaiable ? Visibility.Visible : Visibility.Hidden;
            gbMain.ColumnDefinitions[5].Width = bDistAvaiable ? new GridLength(25) : new GridLength(0);
            gbMain.ColumnDefinitions[6].Width = bDist2Avaiable ? new GridLength(25) : new GridLength(0);
            DataContext = this;
        }

        /// <summary>
        /// Example: with Minval 0 and Maxval 10, the text "12" turns red and "5" turns white; the
        /// colour is left unchanged when the limits are equal.
        /// </summary>
        public void CheckMaxMinValue()
        {
            if (Maxval != Minval)
                if (TB.Text.ToDouble().Inside(Minval, Maxval) == true)
                    TB.Foreground = System.Windows.Media.Brushes.White;
                else TB.Foreground = System.Windows.Media.Brushes.Red;
        }

        public void ShowBDist(PickType pt = PickType.Distance, string label = "", string tooltip = "", string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            CurrentPickType = pt;

            this.bDist.Visibility = Visibility.Visible;
            this.BTN.Visibility = Visibility.Visible;
            gbMain.ColumnDefinitions[5].Width = new GridLength(25);

            // A non-empty label always wins; otherwise the glyph follows the pick type, with a
            // refresh glyph for any type not listed.
            if (pt == PickType.BlockName || pt == PickType.Layername || pt == PickType.Textstring) BTN.Content = (label != "" ? label : "...");
            else if (pt == PickType.Angle) BTN.Content = (label != "" ? label : "⌮");
            else if (pt == PickType.Distance || pt == PickType.Coordinates) BTN.Content = (label != "" ? label : "⌱");
            else if (pt == PickType.Clear) BTN.Content = (label != "" ? label : "🗙");
            else BTN.Content = (label != "" ? label : "🗘");
            // A tooltip is set unless both the given tooltip is empty and the pick type is None;
            // the default text names the pick type.
            if (tooltip != "" || CurrentPickType != PickType.None) BTN.ToolTip = (tooltip != "" ? tooltip : "Click to get " + CurrentPickType.ToString());

            Filter1 = filter;
        }

        public void ShowBDist2(PickType pt = PickType.Distance, string label = "", string tooltip = "", string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            CurrentPickType2 = pt;
            this.bDist2.Visibility = Visibility.Visible;
            this.BTN2.Visibility = Visibility.Visible;
            gbMain.ColumnDefinitions[6].Width = new GridLength(25);

            if (pt == PickType.BlockName || pt == PickType.Layername || pt == PickType.Textstring) BTN2.Content = (label != "" ? label : "...");
            else if (pt == PickType.Angle) BTN2.Content = (label != "" ? label : "⌮");
            else if (pt == PickType.Distance || pt == PickType.Coordinates) BTN2.Content = (label != "" ? label : "⌱");
            else if (pt == PickType.Clear) BTN2.Content = (label != "" ? label : "🗙");
            else BTN2.Content = (label != "" ? label : "🗘");
            if (tooltip != "" || CurrentPickType2 != PickType.None) BTN2.ToolTip = (tooltip != "" ? tooltip : "Click to get " + CurrentPickType2.ToString());
            Filter2 = filter;
        }

        /// <summary>
        /// Show textbox vs Width
        /// </summary>
        public void ShowTB1(GridLength gr, double min)
        {
            // Sets an explicit width and minimum width for the text box column (column 2).
            this.gbMain.ColumnDefinitions[2].Width = gr;
            this.gbMain.ColumnDefinitions[2].MinWidth = min;
        }
        public void ShowTB1(double min = 0)
        {
            this.gbMain.ColumnDefinitions[2].Width = new GridLength(1, GridUnitType.Star);
            // Fills the remaining space; a minimum width is applied only when it is positive.
            if (min > 0.00001) this.gbMain.ColumnDefinitions[2].MinWidth = min;
        }

        /// <summary>
        /// Handles a mouse click on either border. A name containing "2" selects the second
        /// button's pick type and filter.
        /// </summary>
        private void Button_Click(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            var b = sender as System.Windows.Controls.Border;
            var cpt = b.Name.Any("2") ? CurrentPickType2 : CurrentPickType;
            var ed = Curs.Editor;
            if (cpt == PickType.Distance)
            {
                // AllowNone lets the user press Enter with no point; any status other than OK
                // leaves the text unchanged.
                var op1 = new Autodesk.AutoCAD.EditorInput.PromptPointOptions("\nSpecify first point:")
                { AllowNone = true };
                var res1 = ed.GetPoint(op1);
                if (res1.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                {
                    p1 = res1.Value.ToWCS();
                    var op2 = new Autodesk.AutoCAD.EditorInput.PromptPointOptions(" Specify second point:")
                    {
                        AllowNone = true,
                        BasePoint = res1.Value,
                        UseBasePoint = true
                    };

                    var res2 = ed.GetPoint(op2);
                    if (res2.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                    {
                        p2 = res2.Value.ToWCS();
                        // Example: Precision 2 with points about 3.14159 apart gives 3.14; with
                        // Precision -100 the distance is rounded to 10 decimals.
                        Distance = p1.DistanceTo(p2).Round(Precision > -100 ? Precision : 10);
                        TB.Text = Distance.ToString();
                        EDs.WriteLine("Distance: " + TB.Text);
                    }
                }
            }
            else if (cpt == PickType.Coordinates)
            {
                var op1 = new Autodesk.AutoCAD.EditorInput.PromptPointOptions("\nSpecify a point:")
                { AllowNone = true };
                var res1 = ed.GetPoint(op1);
                if (res1.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                {
                    p1 = res1.Value.ToWCS();
                    // Coordinates go into Value, Value1 and Value2, formatted by Sysvar.Luprec,
                    // rather than being written to TB.Text.
                    Value = Sysvar.Luprec(p1.X, -1);
                    Value1 = Sysvar.Luprec(p1.Y, -1);
                    Value2 = Sysvar.Luprec(p1.Z, -1);
                }
            }
            else if (cpt == PickType.Angle)
            {
                var option = new Autodesk.AutoCAD.EditorInput.PromptAngleOptions("\nSpecify angle:") { AllowNone = true };
                var angle = ed.GetAngle(option);
                if (angle.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                    TB.Text = (angle.Value * 180 / Math.PI).Round(5).ToString();
            }
            else if (cpt == PickType.BlockName)
            {
                // An empty result from the picker leaves the current text in place.
                var blank = Gets.GetBlock(false);
                if (blank != "") TB.Text = blank;
            }
            else if (cpt == PickType.LineWeight)
            {
                var res = Gets.GetLineWeight(false);
                if (res != "") TB.Text = res;
            }
            else if (cpt == PickType.LineType)
            {
                var res = Gets.GetLineType(false);
                if (res != "") TB.Text = res;
            }
            else if (cpt == PickType.Textstring)
            {
                var res = Gets.GetText(false);
                if (res != "") TB.Text = res;
            }
            else if (cpt == PickType.Layername)
            {
                var res = Gets.GetLayerName(false);
                if (res != "") TB.Text = res;
            }
            else if (cpt == PickType.GetFile)
            {
                // Uses the filter of the clicked button and the current text as the starting path;
                // only the first returned path is kept.
                var res = Files.GetPath(kpath, this.Name, false, "", TB.Text, b.Name.Any("2") ? this.Filter2 : this.Filter1);
                if (res.Any()) TB.Text = res.FirstOrDefault();
            }
            else if (cpt == PickType.Clear) TB.Text = "";
        }
    }
}
