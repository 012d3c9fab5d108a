/*
 * A user control that lists item segments of one item type in a grid and lets the user assign a
 * family to them, save, view, import, export or copy missing masters. Apply must be called first:
 * it sets DVT, fills the grid through UpdatePlottypes, and loads the family choices for that type.
 * Actions that change rows (apply family, import) set NeedUpdate, and btnSave_Click clears it
 * after syncing PlotTypes. Leaving through the exit button runs CheckNeedUpdate, which offers to
 * save unsaved changes. Most row actions work on the selected rows, or on every row when nothing
 * is selected.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using static PrireTia.UpdateImages;
using static PrireTia.MyCommands;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.Debug;
using jalviRen;
using Autodesk.AutoCAD.Geometry;

namespace PrireTia
{
    public partial class ItemSegmentViewer : UserControl
    {
        public List<string> Families { get; set; }

        /// <summary>
        /// Storage path used both here and by the family combo box to remember the last chosen
        /// family, under a key of the form "SelectedFamily.&lt;item type&gt;".
        /// </summary>
        public string kpath = @"MIVELIA\BR";
        public ItemType DVT = ItemType.Unknown;

        public bool Freeze = false;
        /// <summary>
        /// Set by edits to rows (apply family, import) and cleared by a save; CheckNeedUpdate reads
        /// it to decide whether to offer a save.
        /// </summary>
        private bool NeedUpdate = false;
        public ItemSegmentViewer()
        {
            InitializeComponent();
        }
        public void Apply(ItemType dvt, List<ItemSegment> objs)
        {
            DVT = dvt;
            UpdatePlottypes(objs);
            Families = MyCommands.MS.Families.Where(x => x.CategoryName == dvt.CategoryName()).Select(x => x.FamilyName).ToList();
            // "ByMaster" goes first, so it is the fallback choice when no family was stored.
            Families.Insert(0, "ByMaster");

            TitleBar.lbShortCut.Content = DVT.ToString();

            dcbFamilies.CBList.IsEditable = false;
            dcbFamilies.CBList.ItemsSource = Families;
            // Reads the stored family for this type, defaulting to the first entry. The match
            // against Families leaves Value null when the stored name is no longer in the list.
            dcbFamilies.Value = Families.FirstOrDefault(x => x == Regs.Get<string>(kpath, "SelectedFamily." + dvt.ToString(), Families.FirstOrDefault(), RegTFType.Local));
            dcbFamilies.kpath = kpath;
            dcbFamilies.kname = "SelectedFamily." + dvt.ToString();

            // Only beams show the X2/Y2 columns.
            if (dvt != ItemType.Beam)
            {
                cX2.Visibility = cY2.Visibility = Visibility.Collapsed;
            }

            // Only columns and foundations show the Z1/Z2 columns.
            if (dvt != ItemType.Column && dvt != ItemType.Foundation)
            {
                cZ1.Visibility = cZ2.Visibility = Visibility.Collapsed;
            }

            UpdateImages.SyncImage(TitleBar, DVT);

            // Binds the control to itself, so XAML bindings resolve against Families and
            // PlotTypes.
            this.DataContext = this;
        }



        public void UpdatePlottypes(List<ItemSegment> objs)
        {
            MarkupItem.ClearMarkup();

            PlotTypes = new List<ItemSegment>();
            if (objs != null && objs.Any())
            {
                // Rows are grouped by level list, then name, then section sizes. The assigned
                // Index is 1-based in this order, so three rows get 1, 2 and 3.
                PlotTypes = objs.OrderBy(x => x.BaseLevelList)
                                    .ThenBy(x => x.Name)
                                    .ThenBy(x => x.B)
                                    .ThenBy(x => x.H)
                                    .ThenBy(x => x.tw)
                                    .ThenBy(x => x.tf)
                                    .ToList();
                foreach (var it in PlotTypes)
                {
                    it.Index = PlotTypes.IndexOf(it) + 1;
                }
            }
            Result.ItemsSource = PlotTypes;
        }

        public List<ItemSegment> PlotTypes { get; set; }


        private void bExit_Click(object sender, RoutedEventArgs e)
        {
            CheckNeedUpdate();
            piv.Visible = false;
        }

        private void CheckNeedUpdate()
        {
            MarkupItem.ClearMarkup();
            if (NeedUpdate)
            {
                // The save runs only on Yes. No and Cancel both leave NeedUpdate set and exit
                // without saving.
                if (MSG.Show("Bạn có muốn cập nhật thông tin hay không?", "BR Tool 2023 | AutoLISP thật là đơn giản", System.Windows.MessageBoxButton.YesNoCancel) == MessageBoxResult.Yes)
                {
                    NeedUpdate = false;
                    // Passing null for sender and args is fine, because the save handler uses
                    // neither.
                    btnSave_Click(null, null);
                }
            }
        }

        private void Result_AutoGeneratingColumn(object sender, DataGridAutoGeneratingColumnEventArgs e)
        {

        }

        /// <summary>
        /// Collects the distinct rows behind the selected cells. Selecting two cells of the same
        /// row yields that row once.
        /// </summary>
        private List<ItemSegment> GetSelectedFPT()
        {
            var objs = new List<ItemSegment>();
            foreach (var item in Result.SelectedCells)
            {
                var it = item.Item as ItemSegment;
                if (it != null && !objs.Contains(it))
                    objs.Add(it);
            }
            return objs;
        }

        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            BRTSync.Sync(PlotTypes);

            NeedUpdate = false;
            MSG.Show("Data was saved to the database!" + "\n" + " - Total data=" + PlotTypes.Count, "BR Tool 2023 | AutoLISP thật là đơn giản", System.Windows.MessageBoxButton.OK);
        }

        private void bParametersExchange_Click(object sender, RoutedEventArgs e)
        {
            // The chosen value is matched against either the family set's Name or its FamilyName.
            // Nothing opens when neither matches, for example with "ByMaster".
            var fs = MyCommands.MS.Families.FirstOrDefault(x => x.Name == dcbFamilies.Value || x.FamilyName == dcbFamilies.Value);
            if (fs != null)
            {
                var query = new ParameterViewer();
                query.CreateFamilyViewer(fs);
                query.ShowDialog();
            }
        }

        private void bApply_Click(object sender, RoutedEventArgs e)
        {
            var objs = GetSelectedFPT();
            // With no selection, the change applies to every row.
            if (!objs.Any()) objs = PlotTypes;
            foreach (var item in objs)
            {
                item.FamilyName = dcbFamilies.Value;
                item.Status = "";
                item.Note = "Applied Family name";
            }

            // Clearing ItemsSource first makes the grid rebind. Assigning the same list reference
            // again would not count as a change, so edited values would not be redrawn.
            Result.ItemsSource = null;
            Result.ItemsSource = PlotTypes;

            NeedUpdate = true;

        }

        private void Result_SelectedCellsChanged(object sender, SelectedCellsChangedEventArgs e)
        {

        }

        private void bView_Click(object sender, RoutedEventArgs e)
        {
            var objs = GetSelectedFPT();
            if (!objs.Any()) objs = PlotTypes;
            if (objs != null && objs.Any())
            {
                var pt = ItemViews.CreateViews(objs);
                EDs.ZomToHereIfNotOnScreen(pt);
                // Afterwards the shown items' object IDs are passed to SetImpiled with true.
                objs.Select(x => x.ObjectId).SetImpiled(true);
            }
        }

        private void bSelectNone_Click(object sender, RoutedEventArgs e)
        {
            Result.SelectedItem = null;
            Result.SelectedCells.Clear();
        }

        private void bExport_Click(object sender, RoutedEventArgs e)
        {
            ExportToFiles.SaveMasterToFile(PlotTypes, DVT);
        }

        private void bImport_Click(object sender, RoutedEventArgs e)
        {
            var mm = ImportFromFiles.ReadMasterFromFile(DVT, "");
            // Stops quietly when the file yields no data.
            if (mm == null || mm.ISS == null || mm.ISS.Count == 0) return;
            // Keeps only segments of this viewer's type and replaces the grid contents with them.
            var its = mm.ISS.Where(x => x.ItemType == DVT).ToList();

            EDs.Princ("bImport_Click: its=" + its + " " + (its == null ? "null" : its.Count.ToString()));
            if (its != null && its.Any())
            {
                EDs.Message("Tìm thấy thông tin " + its.Count.ToString("00") + " đối tượng: " + DVT, "BR Tool 2023 | AutoLISP thật là đơn giản", System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Exclamation);
                UpdatePlottypes(its);
                NeedUpdate = true;
            }
            else EDs.Message("Không tìm thấy thông tin đối tượng: " + DVT, "BR Tool 2023 | AutoLISP thật là đơn giản", System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Exclamation);
        }

        private void bCopy_Click(object sender, RoutedEventArgs e)
        {

        }

        private void bPaste_Click(object sender, RoutedEventArgs e)
        {

        }

        private void bCopyMissingMasters_Click(object sender, RoutedEventArgs e)
        {
            // Makes sure a clipboard slot exists for this type. The slot is then replaced with the
            // newly computed list.
            if (!MasterViewer.CopiedItemSegs.ContainsKey(DVT)) MasterViewer.CopiedItemSegs.Add(DVT, new List<ItemSegment>());
            var masters = MyCommands.MS.Masters.Where( x => x.ItemType == DVT).ToList();

            List<ItemSegment> missingItemSegments = new List<ItemSegment>();
            int err = 0;
            foreach (var it in PlotTypes)
            {
                // Rows with neither a level list nor a single level cannot be matched to a master
                // and are skipped.
                if ((it.BaseLevels == null || it.BaseLevels.Any() == false) &&
                    (it.BaseLevel == null || it.BaseLevel =="" ))
                {
                }
                else
                {
                    // Without a level list, the single BaseLevel string is converted into the
                    // list.
                    if (it.BaseLevels == null || it.BaseLevels.Any() == false)
                        it.BaseLevels = it.BaseLevel.ConvertToList();
                    // Each level is checked on its own. Suppose "C1" has levels L1 and L2, and a
                    // master exists only for L1. Then err becomes 1 and one clone of C1 with level
                    // L2 is copied.
                    foreach (var lv in it.BaseLevels)
                    {
                        var exIt = it.FindMasterIn(masters, lv);
                        if (exIt == null)
                        {
                            err++;
                            var item = it.Clone();
                            item.BaseLevel = lv;
                            item.BaseLevels = lv.ConvertToList();
                            item.Note = "From missing master Item";
                            // Duplicates with the same name and level are not added twice, but err
                            // still counts every miss. For that reason the reported n can exceed
                            // the total.
                            if (!(missingItemSegments.Any(x => x.Name == item.Name && x.GetBaseLevels.Contains(lv))))
                            {
                                missingItemSegments.Add(item);
                            }
                        }
                    }
                }
            }

            MasterViewer.CopiedItemSegs[DVT] = missingItemSegments;
            MSG.Show("Data was copied to the clipboard!" + "\n" + " - Total data=" + missingItemSegments.Count + " (n=" + err + ")", "BR Tool 2023 | AutoLISP thật là đơn giản", System.Windows.MessageBoxButton.OK);
        }

        private void bExportBRT_Click(object sender, RoutedEventArgs e)
        {
            // The panel is hidden first, so the user can pick the origin point in the drawing.
            piv.Visible = false;
            MSG.Show("Vui lòng chọn điểm gốc tọa độ!", "BR Tool 2023 | AutoLISP thật là đơn giản", System.Windows.MessageBoxButton.OK);
            // The export is called with ItemType.Unknown, not DVT.
            ExportToFiles.BRTExport(Defs.ExportType.BRT, ItemType.Unknown);
        }
    }
}
