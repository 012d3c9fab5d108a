/*
 * A WPF user control that lists the active drawing's layers and text styles and fills a stack
 * panel with one member for each entry in AcadApp.WDFile. After those members it regenerates the
 * editor and adds one freshly created member at the end. The static fields are shared by every
 * instance of the control.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.Windows.Data;
using lorlaVik.Common;
using lorlaVik.Controls;
using System.ComponentModel;
using System.IO;
using System.Runtime.ConstrainedExecution;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using Window = Autodesk.AutoCAD.Windows.Window;

namespace AutoToc
{
    /// <summary>
    /// Interaction logic for AutoTOC.xaml
    /// </summary>
    public partial class AutoTOC : UserControl
    {
        public static bool HasCinemodeLocation = false;
        public static Extents3d CinemodeRegion = new();

        /// <summary>
        /// Rebuilt on every read from the current database through its top transaction, so a
        /// transaction must be open. Each item uses the layer name for both parts of the pair.
        /// </summary>
        public DataItemCollection Layers => new(Utils.CurrentDocument.Database.GetLayers(Utils.CurrentDB.TransactionManager.TopTransaction).ForEach(u => (u.Name, u.Name)));
        public DataItemCollection TextStyles => new(Utils.CurrentDocument.Database.GetTextStyles(Utils.CurrentDB.TransactionManager.TopTransaction).ForEach(u => (u.Name, u.Name)));

        public static WDRegion CurrentWD;

        public void LoadLayouts(FindWhat fw, StackPanel goals)
        {
            goals.CreateVMPanel();

            // The loop counts from 1 and reads element i - 1, so members are numbered from 1, e.g.
            // the third file gets number 3.
            for (int i = 1; i <= AcadApp.WDFile.Count; i++)
                goals.CreateMember(AcadApp.WDFile[i - 1], i);

            goals.DrawVirtualPanels();
            Utils.Editor.Regen();

            // Numbered Children.Count + 1 so that it follows the members already added.
            goals.CreateMember(FindWhat.WDFile.Create(), goals.Children.Count + 1);
            FindWhatStack.DrawVirtualPanels();
            LoadAllLayouts();
        }

        public void RefreshNew_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        => this.Unfocus();
    }
}
