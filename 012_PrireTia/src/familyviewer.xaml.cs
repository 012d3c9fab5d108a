/*
 * Lets the user browse family symbol items filtered by category, inspect the parameters and types
 * of one picked item, and move the list to and from a file or the shared MyCommands.MS store. The
 * category filter lives as "|"-joined text in a hidden TextBox. Checking a category box rewrites
 * that text and saves it to the registry. The text's change handler then re-marks each item's
 * Export flag, keeps the exported items and renumbers them from 1. An import marks the window as
 * changed, so closing it asks whether to save first.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

using ComboBox = System.Windows.Controls.ComboBox;
using DataGrid = System.Windows.Controls.DataGrid;

using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.IO;
using lhColor = lorlaVik.AutoCad.lhColor;
using lorlaVik.WPFs;
using jalviRen;
using System.IO;
using System;
using System.Drawing.Text;

namespace PrireTia
{
    public partial class FamilyViewer : Window
    {
        public List<string> Params { get; set; }
        public List<FamilySymbolItem> PlotTypes { get; set; }
        public string kpath = @"MIVELIA\BR";
        public bool Freeze = false;
        /// <summary>
        /// Set by an import and cleared by a save; while set, closing the window asks whether to
        /// store the data.
        /// </summary>
        bool NeedUpdate = false;
        /// <summary>
        /// Never shown; it only carries the category filter text so that its TextChanged handler
        /// can refilter the grid. CreateFamilyViewer replaces it, so CheckBox_Checked writes to the
        /// latest one.
        /// </summary>
        TextBox TB = new TextBox();
        public FamilyViewer()
        {
            InitializeComponent();
        }

        private void bExit_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            Params = ItemBase.Params;
            this.DataContext = this;
        }

        private void Result_AutoGeneratingColumn(object sender, DataGridAutoGeneratingColumnEventArgs e)
        {
            e.Column.Width = new DataGridLength(0, DataGridLengthUnitType.Star);
        }

        /// <summary>
        /// Collects every distinct item in the grid's source, using Contains, so repeated entries
        /// are exported once.
        /// </summary>
        private List<FamilySymbolItem> GetAllFPT()
        {
            List<FamilySymbolItem> FSIs = new List<FamilySymbolItem>();
            foreach (var rt in Result.ItemsSource)
            {
                FamilySymbolItem FSI = rt as FamilySymbolItem;
                if (FSI != null && !FSIs.Contains(FSI)) FSIs.Add(FSI);
            }
            return FSIs;
        }

        private void btnExport_Click(object sender, RoutedEventArgs e)
        {
            List<FamilySymbolItem> FSIs = GetAllFPT();
            if (FSIs.Any())
            {
                // The chosen path is remembered in the registry under FSIPath, and files get the
                // fsi extension.
                FileSave fs = new FileSave(@"MIVELIA\BR", "FSIPath", @"D:\", FSIs, "Settings", "fsi");
                if (fs.Save())
                {
                    // Only a Yes answer copies the saved path to the clipboard; No and Cancel just
                    // close the message.
                    if (MSG.Show("Tệp tin đã được lưu ra ổ đĩa. Bạn có muốn copy đường dẫn hay không?" +
                            "\n - " + fs.Path,
                            "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.YesNoCancel) == MessageBoxResult.Yes)
                        Clipboard.SetText(fs.Path);
                }
            }
        }

        private List<FamilySymbolItem> GetSelectedFPT()
        {
            List<FamilySymbolItem> FSIs = new List<FamilySymbolItem>();
            // Several selected cells in one row give the same item, so duplicates are dropped and
            // the count below is a count of rows.
            foreach (var rt in Result.SelectedCells)
            {
                FamilySymbolItem FSI = rt.Item as FamilySymbolItem;
                if (FSI != null && !FSIs.Contains(FSI)) FSIs.Add(FSI);
            }
            return FSIs;
        }

        private void Result_SelectedCellsChanged(object sender, SelectedCellsChangedEventArgs e)
        {
            List<FamilySymbolItem> FSIs = GetSelectedFPT();
            // The detail panels change only when exactly one row is selected; selecting none or
            // several leaves the last shown item in place.
            if (FSIs.Count == 1)
            {
                var FSI = FSIs.FirstOrDefault();
                pResult.ItemsSource = FSI.ParameterItems;
                tbParams.Header = new ItemTypeModel(FSI.ItemType, FSI.ParameterItems.Count, "Params");
                // Clearing the source first makes the list rebuild even when the same collection
                // is assigned again.
                Types.ItemsSource = null; Types.ItemsSource = FSI.Types;
                tbTypes.Header = new ItemTypeModel(FSI.ItemType, FSI.Types != null ? FSI.Types.Count : 0, "Family types");
            }
        }

        public void CreateFamilyViewer(List<FamilySymbolItem> AllFamily)
        {
            this.PlotTypes = AllFamily;
            TB = new TextBox();
            // The filter is read from the registry value named after the Categories control, with
            // all supported categories as the default. An empty stored value falls back to the
            // categories present in the given families.
            TB.Text = Regs.Get<string>(@"MIVELIA\BR", this.Categories.Name, ItemBase.SupportCategory.Join("|"));
            if (TB.Text == "") TB.Text = AllFamily.Select(x => x.CategoryName).Distinct().Join("|");
            var ss = TB.Text.Split("|");
            // Builds one check box model per supported item type, ticked when its category name is
            // in the filter.
            Categories.ItemsSource = ItemBase.SupportItemType.Select(x =>
                new ItemTypeModel(x, ss.Contains(x.CategoryName()))
            ).ToList();
            this.tbCategory.Header = Categories.Items.Count.ToString(tbCategory.HeaderStringFormat);
            // Items outside the filter are marked not exported and left out of PlotTypes; the kept
            // items are numbered by position, so three kept items get Ids 1, 2 and 3.
            foreach (FamilySymbolItem FamilySymbolItem in AllFamily) FamilySymbolItem.Export = ss.Contains(FamilySymbolItem.CategoryName);
            this.PlotTypes = AllFamily.Where(x => x.Export).ToList();
            foreach (var FamilySymbolItem in this.PlotTypes) FamilySymbolItem.Id = (this.PlotTypes.IndexOf(FamilySymbolItem) + 1).ToString();
            this.Result.ItemsSource = this.PlotTypes;
            // The handler closes over AllFamily, so later filter changes pick from the full list
            // passed here, not from the filtered PlotTypes.
            TB.TextChanged += (s1, e1) =>
            {
                var parts = TB.Text.Split("|");
                foreach (FamilySymbolItem FamilySymbolItem in AllFamily)
                {
                    FamilySymbolItem.Export = parts.Contains(FamilySymbolItem.CategoryName);
                }
                this.PlotTypes = AllFamily.Where(x => x.Export).ToList();
                foreach (var FamilySymbolItem in this.PlotTypes)
                {
                    FamilySymbolItem.Id = (this.PlotTypes.IndexOf(FamilySymbolItem) + 1).ToString();
                }
                this.Result.ItemsSource = this.PlotTypes;
            };
        }

        private void btnImport_Click(object sender, RoutedEventArgs e)
        {
            FileSave fs = new FileSave(@"MIVELIA\BR", "FSIPath", @"D:\", MyCommands.MS.Families, "Settings", "fsi");
            string p = fs.GetOpenPath();
            if (p == "" || !File.Exists(p)) return;
            // The imported list replaces PlotTypes and goes through CreateFamilyViewer, which
            // applies the stored category filter to it.
            this.PlotTypes = fs.Read<List<FamilySymbolItem>>();
            EDs.Princ("PlotTypes=" + this.PlotTypes.Count.ToString());
            NeedUpdate = true;
            this.CreateFamilyViewer(PlotTypes);
        }

        MessageBoxResult CheckNeedUpdate()
        {
            MessageBoxResult MBR = MessageBoxResult.OK;
            if (NeedUpdate)
            {
                MBR = MSG.Show("Bạn có muốn cập nhật thông tin hay không?",
                    "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.YesNoCancel);
                // Yes saves and then lets the window close; No closes without saving; Cancel is
                // returned so Window_Closing keeps the window open. With nothing pending the
                // result is OK.
                if (MBR == MessageBoxResult.Yes) { NeedUpdate = false; btnSave_Click(null, null); }
            }
            return MBR;
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (CheckNeedUpdate() == MessageBoxResult.Cancel) e.Cancel = true;
        }

        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            // Only the filtered PlotTypes are stored, so items in unchecked categories are not
            // saved.
            MyCommands.MS.Families = PlotTypes;
            MyCommands.MS.Save();
            NeedUpdate = false;
            MSG.Show("Data was saved to the database!" +
                "\n - Total data=" + PlotTypes.Count.ToString(),
                "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.OK);
        }

        private void CheckBox_Checked(object sender, RoutedEventArgs e)
        {
            // Check box events can fire while the XAML is still loading, before Categories is
            // assigned.
            if (this.Categories == null) return;
            EDs.Princ("CheckBox_Checked: ");
            List<String> ss = new List<string>();
            // Boxes are gathered from both the logical and the visual tree, and duplicates by
            // content are skipped, so a box found in both trees counts once.
            foreach (var U in this.Categories.GetLogicalChildCollection<CheckBox>())
                if ((U.IsChecked ?? false) && !ss.Contains(U.Content as string)) ss.Add(U.Content as string);
            foreach (var U in this.Categories.FindVisualChildren<CheckBox>())
                if ((U.IsChecked ?? false) && !ss.Contains(U.Content as string)) ss.Add(U.Content as string);
            // Setting the text fires TB's handler, which refilters the grid. The same string is
            // saved so that the next CreateFamilyViewer starts with it.
            TB.Text = ss.Join("|");
            if (lorlaVik.AutoCad.EDs.isDeveloper) TitleBar.lbExtra.Content = TB.Text;
            Regs.Set<string>(@"MIVELIA\BR", this.Categories.Name, ss.Join("|"));
            EDs.Princ("CheckBox_Checked: End");
        }
    }
}
