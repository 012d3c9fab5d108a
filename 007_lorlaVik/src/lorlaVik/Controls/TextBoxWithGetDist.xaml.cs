/*
 * A property control that adds a second text box (TB1) and a second button (BTN2) to the base
 * layout. ShowBDist first stores the file filter in TB.Tag. It then chooses which parts to show
 * from that tag and the pick type. ShowBDist2 stores a filter for TB1, and ShowTB1 sets the two
 * button widths.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad.Dim;
using System.Windows;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Lógica de interacción para TextBoxWithGetDist.xaml
    /// </summary>
    public partial class TextBoxWithGetDist : lhPropertyBase
    {
        #region Public Properties

        /// <summary>
        /// Get the max value to allow distance
        /// </summary>
        public double Maxval;

        /// <summary>
        /// Get the min value to allow distance
        /// </summary>
        public double Minval;

        /// <summary>
        /// Get the precision when get a distance
        /// </summary>
        public int Precision;

        /// <summary>
        /// <see cref="Point3d.Origin"/> as default value to get a point
        /// </summary>
        public Point3d p1;

        /// <summary>
        /// <see cref="Point3d.Origin"/> as default value to get a point
        /// </summary>
        public Point3d p2;

        /// <summary>
        /// 0.0 as default value to get a distance
        /// </summary>
        public double Distance;

        #endregion Public Properties

        /// <summary>
        /// Text of TB1. This is separate from the inherited Value, which lives in lbTitle's
        /// tooltip.
        /// </summary>
        public string Value1
        {
            get
            {
                return TB1.Text;
            }
            set
            {
                TB1.Text = value;
            }
        }

        /// <summary>
        /// Calls ToString on TB.Tag, so the tag must be set first; ShowBDist sets it.
        /// </summary>
        public string Filter1
        {
            get
            {
                return TB.Tag.ToString();
            }
            set
            {
                TB.Tag = value;
            }
        }

        /// <summary>
        /// Reads TB1.Tag, which ShowBDist2 sets.
        /// </summary>
        public string Filter2
        {
            get
            {
                return TB1.Tag.ToString();
            }
            set
            {
                TB1.Tag = value;
            }
        }

        public TextBoxWithGetDist() : base()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Hands the bounds to ValueInRange as strings and replaces TB.Text with the result. Minval
        /// and Maxval are 0 unless assigned.
        /// </summary>
        public void CheckMaxMinValue()
        {
            TB.Text = TB.Text.ValueInRange(Minval.ToString(), Maxval.ToString());
        }

        public void ShowBDist(PickType pt = PickType.Distance, string label = "", string tooltip = "", string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            // This must come before the Filter1 check, because Filter1 reads back this tag. The
            // filter argument therefore selects the branch.
            TB.Tag = filter;
            if (Filter1.In("", "Gr_Filter", "NotFilter"))
            {
                // Point and line picks show TB, and BTN reads "FromScreen".
                if (pt is PickType.Point2 or PickType.Line or PickType.Block2)
                {
                    TB.Visibility = Visibility.Visible;
                    BTN.Content = "FromScreen";
                    BTN.Width = 100;
                }
                else
                {
                    // Distance-type picks show TB1 and BTN2, with the caller's label and tooltip.
                    // Other pick types collapse TB. In both cases BTN reads "Get Distance".
                    if (pt is PickType.Distance or PickType.RadiusCircleFrom2Points or
                        PickType.MinDistanceToBlocksofType or PickType.MaxDistanceToBlocksofType)
                    {
                        TB1.Visibility = Visibility.Visible;
                        BTN2.Visibility = Visibility.Visible;
                        BTN2.Content = label;
                        BTN2.ToolTip = tooltip;
                    }
                    else
                    {
                        TB.Visibility = Visibility.Collapsed;
                    }

                    BTN.Content = "Get Distance";
                    BTN.Width = 100;
                }
            }
            else if (Filter1.In("Gr_Point", "Gr_Block"))
            {
                // Same layout choices as the first branch, for the Gr_Point and Gr_Block tags.
                if (pt is PickType.Point2 or PickType.Line or PickType.Block2)
                {
                    TB.Visibility = Visibility.Visible;
                    BTN.Content = "FromScreen";
                    BTN.Width = 100;
                }
                else
                {
                    if (pt is PickType.Distance or PickType.RadiusCircleFrom2Points or
                        PickType.MinDistanceToBlocksofType or PickType.MaxDistanceToBlocksofType)
                    {
                        TB1.Visibility = Visibility.Visible;
                        BTN2.Visibility = Visibility.Visible;
                        BTN2.Content = label;
                        BTN2.ToolTip = tooltip;
                    }
                    else
                    {
                        TB.Visibility = Visibility.Collapsed;
                    }

                    BTN.Content = "Get Distance";
                    BTN.Width = 100;
                }
            }
            else
            {
                // The default dwg filter lands here. Only Point2 changes the layout; every other
                // pick type leaves it as it was.
                if (pt == PickType.Point2)
                {
                    TB.Visibility = Visibility.Visible;
                    BTN.Content = "FromScreen";
                    BTN.Width = 100;
                }
            }
        }

        public void ShowBDist2(PickType pt = PickType.Distance, string label = "", string tooltip = "", string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
        {
            // Only the filter is used, and Filter2 reads it back.
            TB1.Tag = filter;
        }

        public void ShowTB1(GridLength gr, double min)
        {
            BTN2.Width = min;
            // A NaN width lets WPF size BTN to its content; otherwise the pixel value is used.
            BTN.Width = gr.IsAuto ? double.NaN : gr.Value;
        }

        public void ShowTB1(double min = 0)
        {
            // Always passes an Auto length, so BTN auto-sizes. For example, ShowTB1(30) leaves BTN
            // at NaN and makes BTN2 30 wide.
            ShowTB1(new GridLength(min, GridUnitType.Auto), min);
        }
    }
}
