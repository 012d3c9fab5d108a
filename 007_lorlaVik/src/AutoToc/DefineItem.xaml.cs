/*
 * An editor control for one plot entry. Reading PT builds a new BlockToPlot from the checkboxes
 * and text boxes, and assigning PT hands the object to ReadData. The string properties map
 * straight onto control text or content.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.Common;
using Newtonsoft.Json;
using System.Windows.Controls;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Window = Autodesk.AutoCAD.Windows.Window;

namespace AutoToc
{
    /// <summary>
    /// Interaction logic for DefineItem.xaml
    /// </summary>
    public partial class DefineItem : UserControl
    {
        public static bool Vie = false;
        public string kpath;
        public bool ReadOnly = false;
        public System.Windows.Forms.Timer TimerUpdate;
        public StackPanel AllLayouts;
        public BlockToPlot PT
        {
            set => ReadData(value);
            // Only four fields are filled; the rest keep BlockToPlot's defaults. IsChecked.Value
            // throws if a checkbox is in its null (indeterminate) state.
            get => new()
            {
                PlotModel = Model.IsChecked.Value,
                View = ViewName.Text.ToObjectId(),
                PlotLayout = Layout.IsChecked.Value,
                Alignment = Alignment.Text,
            };
        }

        /// <summary>
        /// The layout name is stored as the Layout checkbox's content, and the tab order as the
        /// PlotOrder text.
        /// </summary>
        public string LayoutName { get => Layout.Content.ToString(); set => Layout.Content = value; }
        public string TabOrder { get => PlotOrder.Text; set => PlotOrder.Text = value; }
        public string WDType { get => WD_Type.Text; set => WD_Type.Text = value; }

        public void ReDrawbType()
        {
        }
    }
}
