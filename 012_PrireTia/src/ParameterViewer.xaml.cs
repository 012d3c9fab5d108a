/*
 * Shows the parameter items of one family symbol in a WPF grid and filters them by parameter
 * group, using a filter control whose saved choice is read through Regs. CreateFamilyViewer must
 * run first: it sets the FamilySymbolItem field that filtering, export and the grid rows all
 * depend on. Export gathers that family and writes it through FileSave. Closing the window goes
 * through CheckNeedUpdate, which can call the same save routine as the Save button.
 */
using System;
using System.Windows;
using System.Linq;
using System.Windows.Documents;
using System.Windows.Controls;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Windows.Documents.Serialization;
using System.Windows.Markup;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Runtime;

using jalviRen;
using lorlaVik;
using lorlaVik.AutoCad.BaseObject;
using lorlaVik.IO;

namespace PrireTia
{
    public partial class ParameterViewer : Window
    {
        public List<string> Params { get; set; }
        public string kpath = @"MIVELIA\BR";
        public bool Freeze = false;
        private bool NeedUpdate = false;

        private FamilySymbolItem FamilySymbolItem = null;

        public ParameterViewer()
        {
            InitializeComponent();
            // DataContext is the window itself, so XAML bindings resolve against members such as
            // Params.
            Params = ItemBase.Params;
            DataContext = this;
        }

        private void bExit_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {

        }

        #region Result dataGrid
        private void Result_AutoGeneratingColumn(object sender, DataGridAutoGeneratingColumnEventArgs e)
        {
            // A star width of one makes the generated columns share the spare width of the grid.
            e.Column.Width = new DataGridLength(1, DataGridLengthUnitType.Star);
        }

        /// <summary>
        /// Returns at most one item, because every ParameterItem row maps to the same
        /// FamilySymbolItem field; a grid with no ParameterItem rows gives an empty list.
        /// </summary>
        private List<FamilySymbolItem> GetAllFPT()
        {
            var list = new List<FamilySymbolItem>();
            // The grid's rows are parameter items of the family shown, so that family is added,
            // once.
            foreach (object item in Result.ItemsSource)
            {
                var fpt = item is ParameterItem ? FamilySymbolItem : null;
                if (fpt != null && !list.Contains(fpt))
                    list.Add(fpt);
            }
            return list;

        }

        private void btnExport_Click(object sender, RoutedEventArgs e)
        {
            var fsis = GetAllFPT();
            // With no family shown, the click does nothing.
            if(fsis.Any()){
                var export = new FileSave(@"MIVELIA\BR", "FSIPath", @"D:\", fsis, "Settings", "fsi");
                if(export.Save()){
                    // Only Yes copies the saved path to the clipboard; No and Cancel just close
                    // the message.
                    if (MSG.Show("Tệp tin đã được lưu ra ổ đĩa. Bạn có muốn copy đường dẫn hay không?\n - " + export.Path, "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.YesNoCancel) == MessageBoxResult.Yes) Clipboard.SetText(export.Path);   
                }
            }
        }

        /// <summary>
        /// Clicking several cells of one row yields that row's item once, since Contains checks for
        /// it before adding; rows that are not FamilySymbolItem are skipped.
        /// </summary>
        private List<FamilySymbolItem> GetSelectedFPT()
        {
            var list = new List<FamilySymbolItem>();
            foreach (DataGridCellInfo dgi in Result.SelectedCells)
            {
                if (dgi.Item is FamilySymbolItem && !list.Contains(dgi.Item))
                    list.Add(dgi.Item as FamilySymbolItem);
            }
            return list;
        }

        private void Result_SelectedCellsChanged(object sender, SelectedCellsChangedEventArgs e)
        {

        }

        public void CreateFamilyViewer(FamilySymbolItem symbol)
        {
            FamilySymbolItem = symbol;
            var AllFamily = FamilySymbolItem.ParameterItems;

            ftCategoryName.kpath = @"MIVELIA\BR";
            ftCategoryName.kname = "AutoCad.ParamsViewer";
            // Empty string is the default when no filter text has been saved under this key.
            string stFilter = Regs.Get(ftCategoryName.kpath, ftCategoryName.kname, "");
            ftCategoryName.CBList.ItemsSource = AllFamily.Select(x => x.ParameterGroup).Distinct().Select(x => new SelectableObject<string>(x));

            var l2 = Regs.GetStrings($"{ftCategoryName.kpath}\\{ftCategoryName.kname}");
            // Prefers the saved list of strings; if that list is empty it falls back to the
            // category names of every supported item type.
            ftCategoryName.UpdateValue(l2.Any() ? l2 : ItemBase.SupportItemType.Select(x => x.CategoryName()).ToList());
            ftCategoryName.Value = stFilter;

            // A parameter stays in the grid only when its ParameterGroup is among the filter's
            // current Values.
            List<ParameterItem> list = AllFamily.Where(x => ftCategoryName.Values.Contains(x.ParameterGroup)).ToList();
            Result.ItemsSource = list;

            // Each text change rebuilds the list from AllFamily, so the grid always reflects the
            // latest filter rather than narrowing the previous result.
            ftCategoryName.TB.TextChanged += (s1, e1) =>
            {
                List<ParameterItem> l = AllFamily.Where(x => ftCategoryName.Values.Contains(x.ParameterGroup)).ToList();
                Result.ItemsSource = l;
            };
        }
        #endregion

        private void btnImport_Click(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// Returns OK without prompting when nothing is pending; otherwise it returns the user's
        /// answer, and Yes also saves.
        /// </summary>
        private MessageBoxResult CheckNeedUpdate()
        {
            MessageBoxResult r = MessageBoxResult.OK;
            if (NeedUpdate)
            {
                r = MSG.Show("Bạn có muốn cập nhật thông tin hay không?", "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.YesNoCancel);
                if (r == MessageBoxResult.Yes)
                {
                    // The flag is cleared before saving, so the Yes answer leads to a single save.
                    NeedUpdate = false;
                    btnSave_Click(null, null);
                }
            }
            return r;
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Only Cancel keeps the window open; No closes it without saving.
            if(CheckNeedUpdate() == MessageBoxResult.Cancel)
                e.Cancel = true;
        }

        /// <summary>
        /// Sender and event arguments are unused here, which lets CheckNeedUpdate call this with
        /// nulls.
        /// </summary>
        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            MyCommands.MS.Save();
            NeedUpdate = false;

            MSG.Show("Data was saved to the database!", "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.OK);
        }
    }
}
