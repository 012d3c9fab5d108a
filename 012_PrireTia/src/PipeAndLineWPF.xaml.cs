/*
 * Shows one named line as a row in the shared list MyCommands.bdi.PALW, with editable height and
 * elevation boxes, and keeps every row in that list consistent. Column widths are restored from
 * the registry on load. When the splitter is dragged, the widths are saved back and copied to all
 * other rows. Editing a height or elevation recomputes the elevations of the rows that follow it
 * in reversed list order: each row's elevation is the previous row's elevation plus that row's
 * height. The static Freeze flag, shared by every instance, stops the text this writes into other
 * rows from re-entering the handlers. The read buttons turn a drawing selection into profiles and
 * open an item viewer for the chosen item type.
 */
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using lhColor = lorlaVik.AutoCad.lhColor;

namespace PrireTia
{
    public partial class PipeAndLineWPF : UserControl
    {
        /// <summary>
        /// Static, so one flag covers every instance: while a handler is pushing text into other
        /// rows, their own TextChanged handlers see it set and return at once.
        /// </summary>
        public static bool Freeze = false;
        /// <summary>
        /// Registry path prefix; column widths are kept under this plus the class name, one value
        /// per column index.
        /// </summary>
        public string kpath = @"MIVELIA\BR";
        public lhColor OldLayer;
        public lhColor Layer;
        public List<lhColor> Layers;
        public string Toc { get; set; }
        public NamedLine PT { get; set; }
        public bool ReadOnly = false;
        public PipeAndLineWPF(NamedLine pt)
        {
            InitializeComponent();
            this.PT = pt;
            this.lbToc.ToolTip = PT.PrincNewLines("\n");
            // The control binds to itself, so XAML bindings resolve against these public members.
            DataContext = this;
        }
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            foreach (ColumnDefinition c in GRMain.ColumnDefinitions)
            {
                // Each column reads the value stored under its own index, which is the GridLength
                // text that S2_DragDelta wrote.
                string w = Regs.Get<string>(kpath + "\\" + typeof(PipeAndLineWPF).Name, GRMain.ColumnDefinitions.IndexOf(c).ToString());
                // A star value like "2*" becomes 2 star; a bare "*" leaves an empty number, which
                // fails the positive test and falls back to 1 star. Text without a star is used as
                // pixels only when it converts to a positive number, otherwise the XAML width
                // stays.
                if (w.Contains("*")) c.Width = new GridLength(w.Replace("*", "").ToDouble(0) > 0 ? w.Replace("*", "").ToDouble(0) : 1, GridUnitType.Star);
                else if (w.ToDouble(0) > 0) c.Width = new GridLength(w.ToDouble(0), GridUnitType.Pixel);
            }
            // The text handlers are wired only after load, so text set while the control is being
            // built does not trigger the elevation recalculation.
            S2.DragDelta += new System.Windows.Controls.Primitives.DragDeltaEventHandler(S2_DragDelta);
            lbH.TextChanged += new TextChangedEventHandler(lbH_TextChanged);
            lbElevation.TextChanged += new TextChangedEventHandler(lbElevation_TextChanged);
        }
        private void CBList_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }
        private void S2_DragDelta(object sender, System.Windows.Controls.Primitives.DragDeltaEventArgs e)
        {
            GridSplitter gs = sender as GridSplitter;
            // The grid comes from the control that owns the splitter, and each width is written
            // both to the registry and to the same column index of every other row, so all rows
            // stay aligned.
            PipeAndLineWPF palw = gs.GetParentControl<PipeAndLineWPF>();
            Grid g = palw.GRMain;
            foreach (ColumnDefinition c in g.ColumnDefinitions)
            {
                Regs.Set<string>(kpath + "\\" + typeof(PipeAndLineWPF).Name, g.ColumnDefinitions.IndexOf(c).ToString(), c.Width.ToString());
                foreach (PipeAndLineWPF p in MyCommands.bdi.PALW)
                {
                    if (p == palw) continue;
                    p.GRMain.ColumnDefinitions[g.ColumnDefinitions.IndexOf(c)].Width = c.Width;
                }
            }
        }
        private void Options_Click(object sender, RoutedEventArgs e)
        {
            Button btn = (Button)sender;
            ContextMenu cm = btn.ContextMenu;
            // Opens the button's own context menu right below it on a normal click, not only on
            // right click.
            cm.PlacementTarget = btn;
            cm.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            cm.IsOpen = true;
        }
        private void ReadColumn_Click(object sender, RoutedEventArgs e)
        {
            ShowViewer(ItemType.Column);
        }

        private void ReadBeam_Click(object sender, RoutedEventArgs e)
        {
            ShowViewer(ItemType.Beam);
        }

        private void ReadFloor_Click(object sender, RoutedEventArgs e)
        {
            ShowViewer(ItemType.Floor);
        }

        public void ShowViewer(ItemType DVT)
        {
            lorlaVik.AutoCad.EDs.Princ(PT.Name);
            Autodesk.AutoCAD.EditorInput.Editor ed = lorlaVik.AutoCad.Curs.Editor;
            // Prompts for entities whose DXF type matches the filter: every type name ending in
            // LINE, plus hatches and regions.
            List<Autodesk.AutoCAD.DatabaseServices.ObjectId> LS = ed.Select(new object[] { 0, "*LINE,HATCH,REGION" });
            // An empty selection ends here except for developers, who go on to the reading step
            // and then stop at the zero-count check below.
            if (LS.Count < 1 && !lorlaVik.AutoCad.EDs.isDeveloper) return;
            // The identity matrix applies no transform, so profiles are read in the objects' own
            // coordinates.
            var ProfileItems = LS.ReadProfiles(Autodesk.AutoCAD.Geometry.Matrix3d.Identity);
            // Profiles are echoed one by one only when there are fewer than 10, which keeps the
            // command line short for large selections.
            if (ProfileItems.Count < 10)
                foreach (var p in ProfileItems) lorlaVik.AutoCad.EDs.Princ(p.ToString());
            if (ProfileItems.Count == 0) return;
            MyCommands.ShowPaletteItemView(DVT, ProfileItems);
        }

        private void ReadFoundation_Click(object sender, RoutedEventArgs e)
        {
            ShowViewer(ItemType.Foundation);
        }

        private void ReadModel_Click(object sender, RoutedEventArgs e)
        {
            ShowViewer(ItemType.GenericModel);
        }

        private void lbH_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (Freeze) return;
            string oT = ((TextBox)sender).Text;
            // A lone sign is a number still being typed, so nothing is parsed until a digit
            // follows.
            if (oT.Eq("+") || oT.Eq("-")) return;
            var DC = lbH.DataContext;
            if (DC is NamedLine lap)
            {
                bool oldFreeze = Freeze;
                Freeze = true;
                bool isSingleColumnLoad = true;
                if (isSingleColumnLoad)
                {
                    // The row is found in the shared list by its NamedLine, and the height is
                    // parsed with 0 as the fallback for text that is not a number.
                    var P = MyCommands.bdi.PALW.FirstOrDefault(x => x.PT == lap);
                    var UCs = MyCommands.bdi.stPALS.SelectedItems;
                    P.PT.H = oT.CDouble(0);
                    // If the edited row is part of the multi-selection in stPALS, the same text
                    // and height go to every other selected row; writing their boxes triggers
                    // nothing because Freeze is set.
                    if (UCs != null && UCs.Count > 0 && UCs.Contains(P))
                        foreach (PipeAndLineWPF pp in UCs)
                        {
                            if (pp == P) continue;
                            pp.lbH.Text = oT;
                            pp.PT.H = oT.CDouble(0);
                        }
                    // Đảo ngược chiều
                    if (MyCommands.bdi.PALW.Count > 1)
                    {
                        // The list is reversed in place so the loop walks from the edited row to
                        // the end. With reversed order A (elevation 0, height 3), B (height 2), C,
                        // setting A's height to 3.5 gives B 3.5 and C 5.5, while A keeps its own
                        // elevation.
                        MyCommands.bdi.PALW.Reverse();
                        int p = MyCommands.bdi.PALW.IndexOf(MyCommands.bdi.PALW.FirstOrDefault(x => x.PT == lap));
                        if (p >= 0)
                        {
                            for (int i = p + 1; i < MyCommands.bdi.PALW.Count; i++)
                            {
                                MyCommands.bdi.PALW[i].PT.Elevation = MyCommands.bdi.PALW[i - 1].PT.Elevation + MyCommands.bdi.PALW[i - 1].PT.H;
                                MyCommands.bdi.PALW[i].lbElevation.Text = MyCommands.bdi.PALW[i].PT.Elevation.ToString("0.###");
                            }
                        }
                        // Đảo trở lại như cũ
                        MyCommands.bdi.PALW.Reverse();
                    }
                }
                Freeze = oldFreeze;
            }
        }

        private void lbElevation_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (Freeze) return;
            string oT = ((TextBox)sender).Text;
            if (oT.Eq("+") || oT.Eq("-")) return;
            // The assignment does two things: it enables the box only when it is bound to a
            // NamedLine, and it decides whether to go on, so a box without one is disabled and
            // left alone.
            if (lbElevation.IsEnabled = (lbElevation.DataContext is NamedLine))
            {
                NamedLine lap = lbElevation.DataContext as NamedLine;
                bool oldFreeze = Freeze;
                Freeze = true;
                bool isSingleColumnLoad = true;
                if (isSingleColumnLoad)
                {
                    if (MyCommands.bdi.PALW.Count > 1)
                    {
                        MyCommands.bdi.PALW.Reverse();
                        PipeAndLineWPF P = MyCommands.bdi.PALW.FirstOrDefault(x => x.PT == lap);
                        if (P != null)
                        {
                            // Unlike the height handler, only the row bound to this box changes;
                            // the multi-selection is not touched.
                            P.PT.Elevation = oT.CDouble(0);
                            // The chain is rebuilt upward from the edited row, which keeps the
                            // typed elevation.
                            for (int i = MyCommands.bdi.PALW.IndexOf(P) + 1; i < MyCommands.bdi.PALW.Count; i++)
                            {
                                MyCommands.bdi.PALW[i].PT.Elevation = MyCommands.bdi.PALW[i - 1].PT.Elevation + MyCommands.bdi.PALW[i - 1].PT.H;
                                MyCommands.bdi.PALW[i].lbElevation.Text = MyCommands.bdi.PALW[i].PT.Elevation.ToString("0.###");
                            }
                        }
                        // Undoing the reversal keeps the shared list in the order the other
                        // handlers expect.
                        MyCommands.bdi.PALW.Reverse();
                    }
                }
                Freeze = oldFreeze;
            }
        }

        private void lbElevation_IsEnabledChanged(object sender, DependencyPropertyChangedEventArgs e)
        {

        }
    }
}
