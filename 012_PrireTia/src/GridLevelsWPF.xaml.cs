/*
 * A WPF window that lists the grid and level lines held by MyCommands.MS in two tabs, each backed
 * by a DataGrid. It flags naming problems by color and note, and lets the user delete rows, add
 * lines through the drawing commands and save the result back. UpdatePlottypes rebuilds the lists,
 * row indexes, flags and tab headers, and is run again after every add or delete. NeedUpdate
 * records unsaved deletions, so that closing through the exit button can offer to save first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using jalviRen;
using lorlaVik;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;
using jalviRen.Extensions;
using lorlaVik.AutoCad;
using System.Windows.Media;

namespace PrireTia
{
    /// <summary>
    /// Interaction logic for GridLevelsWPF.xaml
    /// </summary>
    public partial class GridLevelsWPF : Window
    {
        public bool Freeze = false;
        private bool NeedUpdate = false;
        public GridLevelsWPF()
        {
            InitializeComponent();
        }
        public GridLevelsWPF(ItemType dvt)
        {
            InitializeComponent();
            // Both maps are keyed by item type and must be filled before UpdatePlottypes, which
            // indexes both. DataContext is set last so that bindings such as ItemTypeModel see the
            // finished window.
            Results = new Dictionary<ItemType, DataGrid>() { { ItemType.Level, Result_Levels }, { ItemType.Grid, Result_Grids } };
            Tabs = new Dictionary<ItemType, TabItem>() { { ItemType.Level, tbLevels }, { ItemType.Grid, tbGrids } };
            UpdatePlottypes();
            if (Tabs.ContainsKey(dvt)) tabControl.SelectedItem = Tabs[dvt];
            DataContext = this;
        }
        public string kpath = @"MIVELIA\BR";
        public Dictionary<ItemType, List<NamedLine>> PlotTypes = new Dictionary<ItemType, List<NamedLine>>() { { ItemType.Level, new List<NamedLine>() }, { ItemType.Grid, new List<NamedLine>() } };
        public Dictionary<ItemType, DataGrid> Results = null;
        public Dictionary<ItemType, TabItem> Tabs = null;
        public void UpdatePlottypes()
        {
            var ms = MyCommands.MS;
            if (ms.Levels == null) ms.Levels = new List<NamedLine>();
            // Sorting by negated elevation puts the highest level first; for example, elevations
            // 0, 3.5 and -2 become 3.5, 0 and -2.
            ms.Levels = ms.Levels.OrderBy(x => -x.Elevation).ToList();

            PlotTypes[ItemType.Grid] = ms.Grids;
            PlotTypes[ItemType.Level] = ms.Levels;
            foreach (var x in PlotTypes)
            {
                var v = x.Value;
                if (v != null && v.Any())
                    foreach (var seg in v)
                    {
                        if (seg.Name == null) seg.Name = "";
                        seg.ItemType = x.Key;
                        seg.Index = v.IndexOf(seg) + 1;
                        seg.IndicatedColor = Brushes.Green;
                        // Rows start green. A level with an empty name, or with a name shared by
                        // another level in the same list, turns red and gets a note, and every row
                        // carrying the shared name is flagged. A grid with an empty name only gets
                        // a note and stays green.
                        if (seg.ItemType == ItemType.Level)
                        {
                            if (seg.Name == "") { seg.Note = "Error name"; seg.IndicatedColor = Brushes.Red; }
                            else if(x.Value.Count(y=>y.Name == seg.Name)>1) { seg.Note = "Duplicate name"; seg.IndicatedColor = Brushes.Red; }
                        }
                        else
                        {
                            if (seg.Name == "") { seg.Note = "Random name"; }
                        }
                    }
                Results[x.Key].ItemsSource = x.Value;
                Tabs[x.Key].Header = new ItemTypeModel { ItemType = x.Key, Count=x.Value.Count, CountError=x.Value.Count(x1=>x1.IndicatedColor == Brushes.Red) };
                EDs.Princ($"UpdatePlottypes: Key={x.Key.ToString()} Value={x.Value.Count.ToString()} Any(error)={x.Value.Any(x1 => x1.Note.Any("error")).ToString()} Any(Duplicate)={x.Value.Any(x1 => x1.Note.Any("Duplicate")).ToString()}");
                // A tab holding any Random note is colored green before error or duplicate notes
                // are checked, so the green case wins.
                if (x.Value.Any(x1 => x1.Note.Any("Random")))
                    Tabs[x.Key].Foreground = Brushes.Green;
                else if (x.Value.Any(x1 => x1.Note.Any("error", "Duplicate")))
                    Tabs[x.Key].Foreground = Brushes.Red;
            }
            // Runs after all lists are processed and replaces each tab header built above with one
            // that is red when any row is not green, and white otherwise.
            foreach(var x in Tabs.Keys)
            {
                Tabs[x].Header = new ItemTypeModel(x,PlotTypes[x].Count, x.ToString()) { IndicatedColor=PlotTypes[x].Any(x1=>x1.IndicatedColor!=Brushes.Green)?Brushes.Red:Brushes.White};
            }
        }
        public ItemTypeModel ItemTypeModel{ get; set; }
        private void bExit_Click(object sender, RoutedEventArgs e) { CheckNeedUpdate();this.Close(); }
        private void CheckNeedUpdate()
        {
            // The question is asked only when deletions are unsaved. Yes clears the flag and calls
            // the save handler, which does not use its null arguments; No or Cancel still lets
            // bExit close the window.
            if(NeedUpdate)
                if (MSG.Show("Bạn có muốn cập nhật thông tin hay không?", "BR Tool 2023 | AutoLISP thật là đơn giản",
                                                MessageBoxButton.YesNoCancel) == MessageBoxResult.Yes)
                {
                    NeedUpdate = false;
                    btnSave_Click(null, null);
                }
        }
        private void Window_Loaded(object sender, RoutedEventArgs e) { }
        private void Result_AutoGeneratingColumn(object sender, DataGridAutoGeneratingColumnEventArgs e)
        {
            e.Column.Width = new DataGridLength(0, DataGridLengthUnitType.Star);
        }
        private List<NamedLine> GetSelectedFPT()
        {
            var rt = new List<NamedLine>();
            // Several selected cells on one row map to the same NamedLine, so each row is kept
            // once, and cells not bound to a NamedLine are skipped.
            foreach (var x in Results[CurrentItemType].SelectedCells)
            {
                var x1 = x.Item as NamedLine;
                if (x1 != null && !rt.Contains(x1)) rt.Add(x1);
            }
            return rt;
        }
        /// <summary>
        /// Relies on the levels tab being first; any other index is treated as grids.
        /// </summary>
        private ItemType CurrentItemType => tabControl.SelectedIndex == 0 ? ItemType.Level : ItemType.Grid;
        private void bClear_Click(object sender, RoutedEventArgs e)
        {
            var DVT = CurrentItemType;
            var selFPT = GetSelectedFPT();
            // With no rows selected, the whole list of the current tab is offered for deletion.
            if (selFPT.Any() != true) selFPT = PlotTypes[DVT];
            if (selFPT.Any() && MSG.Show($"Bạn có muốn xóa các thông tin đã chọn hay không?\n - Thông tin: {selFPT.Count.ToString()}",
                                                "BR Tool 2023 | AutoLISP thật là đơn giản",
                                                MessageBoxButton.YesNoCancel) == MessageBoxResult.Yes)
            {
                NeedUpdate = true;
                PlotTypes[DVT].Remove(selFPT);
                UpdatePlottypes();
            }
        }
        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            MyCommands.MS.Grids = PlotTypes[ItemType.Grid];
            // Freeze on bdi is set only around LoadPipeAndLine and reset right after it. The
            // levels are assigned inside that span, and the grids just before it.
            MyCommands.bdi.Freeze = true;
            MyCommands.MS.Levels = PlotTypes[ItemType.Level];
            GetInputs.LoadPipeAndLine(MyCommands.bdi);
            MyCommands.bdi.Freeze = false;
            MyCommands.MS.Save();
            MSG.Show("Data was saved to the database!" + "\n" +
                $"Total data: \n  - {ItemType.Grid.ToString()} : {PlotTypes[ItemType.Grid].Count.ToString()}\n  - {ItemType.Level.ToString()} : {PlotTypes[ItemType.Level].Count.ToString()}",
                                            "BR Tool 2023 | AutoLISP thật là đơn giản");
            NeedUpdate = false;
        }

        private void bAdd_Click(object sender, RoutedEventArgs e)
        {
            var DVT = CurrentItemType;
            // Runs the drawing command that matches the tab, then rebuilds the lists so the new
            // lines appear.
            if (DVT == ItemType.Grid) MyCommands.BRGrids();
            if (DVT == ItemType.Level) MyCommands.BRLevels();
            UpdatePlottypes();
        }

        private void tabControl_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The as cast leaves ItemTypeModel null when the current tab's header is not an
            // ItemTypeModel.
            ItemTypeModel = Tabs[CurrentItemType].Header as ItemTypeModel;
        }
    }
}
