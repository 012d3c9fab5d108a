/*
 * Shows the master item segments of one item type in a grid and lets the user assign families,
 * base levels and family parameter sources, then writes them back into MyCommands.MS.Masters.
 * Apply sets the item type, rebuilds PlotTypes through UpdatePlottypes and refreshes the level,
 * family and missing-master indicators. The button handlers edit PlotTypes and set NeedUpdate.
 * btnSave_Click writes the changes back and clears that flag, and CheckNeedUpdate asks to save
 * before actions that would drop pending edits. CopiedItemSegs is static, so copy and paste work
 * across every viewer instance, keyed by item type.
 */
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.BaseObject;
using lorlaVik.AutoCad.ObjectExtents;
using lorlaVik.Controls;
using lorlaVik.IO;
using lorlaVik.WPFs;
using jalviRen;
using jalviRen.Extensions;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using static lorlaVik.AutoCad.EDs;
using static lorlaVik.AutoCad.XmlExtensions;
using static lorlaVik.IO.Files;
using static lorlaVik.StringExtensions;
using static lorlaVik.WPFs.DataGridExtensions;
using static lorlaVik.WPFs.WPFExtensions;
using static lorlaVik.MSG;
using lorlaVik.Controls;
using DialogResult = System.Windows.Forms.DialogResult;

namespace PrireTia
{
    public partial class MasterViewer : UserControl
    {
        /// <summary>
        /// Item type being edited; it filters PlotTypes in UpdatePlottypes and is the key into
        /// CopiedItemSegs, Params.MissingMasters and Params.TTButtons.
        /// </summary>
        public ItemType DVT { get; set; }
        /// <summary>
        /// bCopy_Click stores the PlotTypes list object itself here, so the entry holds whatever
        /// list was current at copy time.
        /// </summary>
        public static Dictionary<ItemType, List<ItemSegment>> CopiedItemSegs = new Dictionary<ItemType, List<ItemSegment>>();
        public List<string> Families { get; set; }
        public List<string> Levels { get; set; }
        /// <summary>
        /// Path prefix passed to AddProperty for the selected-family setting and to AssignExpander.
        /// </summary>
        public string kpath = @"MIVELIA\BR";
        /// <summary>
        /// These three initial instances are replaced in UserControl_Loaded by the controls that
        /// AddProperty creates inside the property grids.
        /// </summary>
        DarkCombobox FamilyName = new DarkCombobox();
        public CheckCombobox BaseLevel = new CheckCombobox();
        public DarkTextBox RevitTypeName = new DarkTextBox();
        /// <summary>
        /// Keyed by control name; Apply replaces it with an empty dictionary, so the entries added
        /// in UserControl_Loaded last only until the first Apply.
        /// </summary>
        public Dictionary<string, lhPropertyBase> SyncPros = new Dictionary<string, lhPropertyBase>();
        public bool Freeze = false;
        /// <summary>
        /// Set by every editing handler and cleared by btnSave_Click; CheckNeedUpdate asks the user
        /// about saving only while it is true.
        /// </summary>
        bool NeedUpdate = false;

        public MasterViewer()
        {
            InitializeComponent();
        }
        /// <summary>
        /// DataContext points to the control itself so XAML bindings resolve against DVT, PlotTypes
        /// and the other properties here.
        /// </summary>
        public MasterViewer(ItemType dvt)
        {
            InitializeComponent();
            DVT = dvt;
            DataContext = this;
        }
        public ItemTypeModel ItemTypeModel { get; set; }
        /// <summary>
        /// Builds the property rows after the visual tree exists. Levels sort by negated elevation,
        /// so elevations 0, 3.5 and 7 list as 7, 3.5, 0, highest first.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            XmlExtensions.InitialList(MyCommands.MS);
            Levels = MyCommands.MS.Levels.OrderBy(x => -x.Elevation).Select(x => x.Name).ToList();
            // Multi-select level picker with default "1FL"; its instance is registered in SyncPros
            // under "BaseLevelList".
            BaseLevel = Palettes.AddProperty<CheckCombobox>(grPros, "", "BaseLevel", "1FL", "Base Level", "", false, true, Levels.ToArray());
            BaseLevel.Splitter = "|";
            SyncPros.Add("BaseLevelList", BaseLevel);
            RevitTypeName = Palettes.AddProperty<DarkTextBox>(grPros, "", "FamilyTypeName", "", "Family type name", "");
            SyncPros.Add(RevitTypeName.Name, RevitTypeName);
            RevitTypeName.ShowBDist(PickType.OpenFileName, "⚙", "Điều chỉnh Name style", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            // The gear button jumps to the settings palette and opens the drop-down for this item
            // type, so the naming style is edited there rather than here.
            RevitTypeName.BTN.MouseLeftButtonUp += (s1, e1) =>
            {
                MyCommands.prcpalette.Activate("[C] - Settings");
                MyCommands.prcsetting.DCBS[DVT].CBList.Focus();
                MyCommands.prcsetting.DCBS[DVT].CBList.IsDropDownOpen = true;
            };

            // Only families whose category matches DVT's category are offered.
            Families = MyCommands.MS.Families.Where(x => x.CategoryName == DVT.CategoryName()).Select(x => x.FamilyName).ToList();
            FamilyName = Palettes.AddProperty<DarkCombobox>(grFamily, kpath + @"\SelectedFamily", DVT.ToString(), "", "Family type", "", false, false, Families.ToArray());
            SyncPros.Add(FamilyName.Name, FamilyName);
            WPFExtensions.AssignExpander(GridPros, kpath, grParams);
            TitleBar.SyncImage(DVT);
        }
        /// <summary>
        /// Reuses one control for another item type. DVT must be assigned before UpdatePlottypes,
        /// because that method filters and titles by DVT.
        /// </summary>
        public void Apply(ItemType dvt, List<ItemSegment> objs)
        {
            var sw = new lhStopwatch("MasterViewer.Apply()");

            SyncPros = new Dictionary<string, lhPropertyBase>();
            DVT = dvt;
            TitleBar.ShortCut = DVT.ToString();
            if (dvt != ItemType.Unknown)
            {
                if (this.FindResource("SelectFamilyMenu") is ContextMenu sfamMenu)
                {
                    // Clearing ItemsSource before assigning the new list makes the context menu
                    // rebuild its items for the new type.
                    sfamMenu.ItemsSource = null;
                    sfamMenu.ItemsSource = MyCommands.MS.Families.Where(x => x.ItemType == dvt).ToList();
                }
                ItemTypeModel = new ItemTypeModel(dvt);
            }
            sw.StopPeriod("Init");
            // Passing true makes the grid hold only DVT rows and flags rows whose family is not
            // found.
            UpdatePlottypes(objs, true);
            sw.StopPeriod("UpdatePlottypes");

            XmlExtensions.InitialList(MyCommands.MS);
            Levels = MyCommands.MS.Levels.OrderBy(x => -x.Elevation).Select(x => x.Name).ToList();
            BaseLevel.CBList.ItemsSource = Levels.Select(x => new SelectableObject<string>(x)).ToList();
            Families = MyCommands.MS.Families.Where(x => x.CategoryName == dvt.CategoryName()).Select(x => x.FamilyName).ToList();
            FamilyName.CBList.ItemsSource = Families;
            // Called directly so the parameter grid matches the current family text. The -= before
            // += keeps repeated Apply calls from attaching the handler more than once.
            FamilyName_TextChanged(null, null);
            FamilyName.TB.TextChanged -= FamilyName_TextChanged;
            FamilyName.TB.TextChanged += FamilyName_TextChanged;
            // The number of missing masters drives both the paste button's visibility and the red
            // background on this type's toolbar button.
            var mmrs = Params.MissingMasters[dvt];
            bPasteMissingMasters.Visibility = mmrs.Count > 0 ? Visibility.Visible : Visibility.Hidden;
            if (Params.TTButtons.ContainsKey(dvt)) Params.TTButtons[dvt].BT.Background = mmrs.Count > 0 ? Brushes.Red : WPFExtensions.ColorBackground;
            if (mmrs.Count > 0)
            {
                // The format " (0)" turns a count of 3 into " (3)".
                bPasteMissingMasters.Content = "Thêm Master thiếu" + mmrs.Count.ToString(" (0)");
            }

            // Reassigned so bindings re-read the properties replaced above.
            DataContext = this;
            sw.StopPeriod("Set DataContext");
            sw.EndJob();
        }

        /// <summary>
        /// Rebuilds the parameter rows only when the text names a family of DVT's category. Any
        /// other text leaves the previous rows in place.
        /// </summary>
        private void FamilyName_TextChanged(object sender, TextChangedEventArgs e)
        {

            if (FamilyName.Value != null && FamilyName.Value != "" && MyCommands.MS.Families.Any(x => x.CategoryName == DVT.CategoryName() && x.FamilyName == FamilyName.Value))
            {
                var FTP = MyCommands.MS.Families.FirstOrDefault(x => x.CategoryName == DVT.CategoryName() && x.FamilyName == FamilyName.Value);
                grParams.lbShortCut.Content = FamilyName.Value;
                // For a family with 5 parameters this shows "(5)".
                grParams.lbBTN1.Content = FTP.ParameterItems.Count.ToString("(0)");

                // Rows and row definitions are cleared first, so switching families does not stack
                // old rows under the new ones.
                grParams.GR.Children.Clear();
                grParams.GR.RowDefinitions.Clear();
                foreach (var pup in FTP.ParameterItems)
                {
                    // Each parameter gets a combobox titled with its name and prefilled with its
                    // GetFrom value; PRCApplyParams_Click later matches rows back to parameters by
                    // that title.
                    var dcb = Palettes.AddProperty<DarkCombobox>(grParams.GR, "", "", pup.GetFrom, pup.Name, pup.PrincNewLines("\n"), ItemBase.Params);
                    dcb.CBList.ToolTip = pup.Value;
                }
            }
        }

        public List<ItemSegment> PlotTypes { get; set; }
        /// <summary>
        /// Null or empty input leaves PlotTypes empty and the title unchanged. With reoder false,
        /// the given list is shown as is, without filtering, sorting or family checks.
        /// </summary>
        public void UpdatePlottypes(List<ItemSegment> objs, bool reoder = true)
        {
            PlotTypes = new List<ItemSegment>();
            if (objs != null && objs.Any())
            {
                if (reoder)
                {
                    foreach (var mas in objs)
                    {
                        // Note is reset first so a row whose family is now found does not keep an
                        // old "not found" text.
                        mas.Note = "";
                        // The check runs over every input item, including other types. A row
                        // passes if the family matches by FamilyName or by Name.
                        if (!MyCommands.MS.Families.Any(x => x.ItemType == mas.ItemType && (x.FamilyName.Eq(mas.FamilyName) || x.Name.Eq(mas.FamilyName))))
                        {
                            mas.Note = mas.FamilyName + " not found!!! " + mas.ItemType.ToString() + "/";
                            mas.Status = "Check";
                            mas.IndicatedColor = Brushes.Red;
                        }
                    }
                    // Sort order is base level, type, name, then B and H.
                    PlotTypes = objs.Where(x => x.ItemType == DVT).OrderBy(x => x.BaseLevel).ThenBy(x => x.ItemType).ThenBy(x => x.Name).ThenBy(x => x.B).ThenBy(x => x.H).ToList();
                }
                else PlotTypes = objs;
                foreach (var pl in PlotTypes)
                {
                    // Indexes start at 1; IndexOf returns the first position, so each row gets its
                    // own place in the list.
                    pl.Index = PlotTypes.IndexOf(pl) + 1;
                }
                // With 12 rows the title becomes the type name followed by " (12)"; with no rows
                // it is the type name only.
                TitleBar.ShortCut = DVT.ToString() + (PlotTypes.Count > 0 ? PlotTypes.Count.ToString(" (0)") : "");
            }
            // Assigned even when empty so the grid clears.
            Result.ItemsSource = PlotTypes;
        }
        /// <summary>
        /// Rows with a blank family and rows whose trimmed family is not in Families are both
        /// counted. Any answer except No keeps the viewer open; No goes on to the save prompt and
        /// hides the palette.
        /// </summary>
        private void bExit_Click(object sender, RoutedEventArgs e)
        {
            var badff = PlotTypes.Where(x => x.FamilyName == null || x.FamilyName.Trim() == "");
            var badff2 = PlotTypes.Where(x => x.FamilyName != null && x.FamilyName.Trim() != ""
            ).Where(x => !Families.Contains(x.FamilyName.Trim()));
            if (badff.Any() || badff2.Any())
            {
                // With 2 blank rows and 1 unknown family the prompt reports 3, then lists the
                // RevitTypeName of each group.
                if (Show("Có " + (badff.Count() + badff2.Count()).ToString() + " Master chưa chọn Family tương ứng. Bạn có muốn kiểm tra lại hay không?"
                    + (badff.Any() ? "\n - Không có Family" + badff.Count().ToString(" (0)") + ": " + string.Join("\t", badff.Select(x => x.RevitTypeName)) : "")
                    + (badff2.Any() ? "\n - Family không tồn tại" + badff2.Count().ToString(" (0)") + ": " + string.Join("\t", badff2.Select(x => x.RevitTypeName + "(" + x.FamilyName.Trim() + ")")) : "")
                    ) != MessageBoxResult.No)
                {
                    return;
                }
            }
            CheckNeedUpdate();

            MyCommands.pmasv.Visible = false;
            return;
        }

        /// <summary>
        /// Returns OK when nothing is pending, otherwise the user's answer; Yes saves at once, and
        /// callers treat Cancel as abort.
        /// </summary>
        private MessageBoxResult CheckNeedUpdate()
        {
            MessageBoxResult res = MessageBoxResult.OK;
            if (NeedUpdate == true)
            {
                res = Show("Bạn có muốn cập nhật thông tin hay không?");
                if (res == MessageBoxResult.Yes)
                {
                    NeedUpdate = false;
                    btnSave_Click(null, null);
                }
            }
            return res;
        }
        /// <summary>
        /// SelectedCells holds one entry per selected cell, so a row selected across several
        /// columns appears many times; the Contains check keeps each row once, in selection order.
        /// </summary>
        private List<ItemSegment> GetSelectedFPT()
        {
            var sFTPs = new List<ItemSegment>();

            foreach (var cell in Result.SelectedCells)
            {
                if (cell.Item is ItemSegment seg && !sFTPs.Contains(seg))
                    sFTPs.Add(seg);
            }
            return sFTPs;
        }

        /// <summary>
        /// With no cells selected the action applies to every row. UpdatePlottypes runs afterwards
        /// to renumber and re-sort what remains.
        /// </summary>
        private void bClear_Click(object sender, RoutedEventArgs e)/*Xóa thông tin*/
        {
            var sFTPs = GetSelectedFPT();
            if (!sFTPs.Any()) sFTPs = PlotTypes;
            if (sFTPs.Any() && Show("Bạn có muốn xóa các thông tin đã chọn hay không?" + "\n - Thông tin: " + sFTPs.Count) == MessageBoxResult.Yes)
            {
                NeedUpdate = true;
                PlotTypes.Remove(sFTPs);
                UpdatePlottypes(PlotTypes, true);
            }
        }
        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            // Drops every existing master of DVT and appends PlotTypes, and Union removes
            // duplicates. For example, 5 masters of other types plus 4 rows gives 9 masters.
            MyCommands.MS.Masters = MyCommands.MS.Masters.Where(x => x.ItemType != DVT).Union(PlotTypes).ToList();
            MyCommands.MS.Save();
            // Missing entries that the saved masters now cover are removed, and the indicators
            // below are recomputed from what remains.
            Params.MissingMasters[DVT].RemoveAll(x => x.HasFullMaster(MyCommands.MS.Masters));
            EDs.Princ("btnSave_Click: Params.MissingMasters[DVT]=" + Params.MissingMasters[DVT].Count);
            bPasteMissingMasters.Visibility = Params.MissingMasters[DVT].Count > 0 ? Visibility.Visible : Visibility.Hidden;
            if (Params.TTButtons.ContainsKey(DVT)) Params.TTButtons[DVT].BT.Background = Params.MissingMasters[DVT].Count > 0 ? Brushes.Red : WPFExtensions.ColorBackground;
            NeedUpdate = false;
            Show("Data was saved to the database!" + "\n - Total data=" + PlotTypes.Count, "BR Tool 2023 | Công cụ CAD", MessageBoxButton.OK, MessageBoxImage.None);
        }

        /// <summary>
        /// ReadTableContents is given MS and DVT, then the grid reloads from all of MS.Masters.
        /// Edits left unsaved after answering No are replaced.
        /// </summary>
        private void bAdd_Click(object sender, RoutedEventArgs e)
        {
            if (CheckNeedUpdate() == MessageBoxResult.Cancel) return;
            ReadTables.ReadTableContents(MyCommands.MS, DVT);
            UpdatePlottypes(MyCommands.MS.Masters, true);
        }

        private void bCopy_Click(object sender, RoutedEventArgs e)
        {
            if (!CopiedItemSegs.ContainsKey(DVT)) CopiedItemSegs.Add(DVT, new List<ItemSegment>());
            CopiedItemSegs[DVT] = PlotTypes;
            Show("Data was copied to the clipboard!" + "\n - Total data=" + PlotTypes.Count, "BR Tool 2023 | Công cụ CAD", MessageBoxButton.OK, MessageBoxImage.None);
        }

        /// <summary>
        /// Pasted rows are joined to the current rows without re-sorting or family checks, so they
        /// keep their copied order at the end.
        /// </summary>
        private void bPaste_Click(object sender, RoutedEventArgs e)
        {
            if (CopiedItemSegs.ContainsKey(DVT) && CopiedItemSegs[DVT] != null && CopiedItemSegs[DVT].Any())
            {
                var plts = PlotTypes.Union(CopiedItemSegs[DVT]).ToList();
                UpdatePlottypes(plts, false);
                EDs.Princ("_PlotTypes=" + plts.Count + "/" + PlotTypes.Count);
                NeedUpdate = true;
            }
        }
        /// <summary>
        /// This lookup matches Name or FamilyName with no category filter and opens the parameter
        /// viewer modally.
        /// </summary>
        private void bParametersExchange_Click(object sender, RoutedEventArgs e)
        {
            EDs.Princ("FamilyName.Value=" + FamilyName.Value);
            if (FamilyName.Value != null && FamilyName.Value != "" && Families.Contains(FamilyName.Value))
            {
                var FTP = MyCommands.MS.Families.FirstOrDefault(x => x.Name == FamilyName.Value || x.FamilyName == FamilyName.Value);
                if (FTP != null)
                {
                    var par = new ParameterViewer();
                    par.CreateFamilyViewer(FTP);
                    par.ShowDialog();
                }
            }
        }
        /// <summary>
        /// With no cells selected every row gets the family. Green color and the "Updated" note
        /// mark the changed rows, and Status is cleared.
        /// </summary>
        private void PRCUPDATE_Click(object sender, RoutedEventArgs e) // cap nhat Family
        {
            if (FamilyName.Value != null && FamilyName.Value != "" && Families.Contains(FamilyName.Value))
            {
                var sFTPs = GetSelectedFPT();
                if (!sFTPs.Any()) sFTPs = PlotTypes;
                foreach (var s in sFTPs)
                {
                    s.FamilyName = FamilyName.Value;
                    s.IndicatedColor = Brushes.Green;
                    s.Note = "Updated";
                    s.Status = "";
                }
                // Resetting ItemsSource makes the grid redraw the rows with the new values.
                Result.ItemsSource = null;
                Result.ItemsSource = PlotTypes;

                NeedUpdate = true;
            }
        }

        /// <summary>
        /// The Yes/No/Cancel answer means replace, merge with the current rows, or abort. The file
        /// path is kept in addedFile so bRefresh_Click can read it again.
        /// </summary>
        private void bImport_Click(object sender, RoutedEventArgs e)
        {
            var ebr = ImportFromFiles.ReadMasterFromFile(DVT, "");
            if (ebr == null || ebr.Masters == null || ebr.Masters.Count == 0) return;
            var its = ebr.Masters.Where(x => x.ItemType == DVT).ToList();
            EDs.Princ("bImport_Click: its=" + its + " " + (its == null ? "null" : its.Count.ToString()));
            if (its != null && its.Any())
            {
                var Rult = EDs.Message("Tìm thấy thông tin " + its.Count.ToString("00") + " đối tượng: " + DVT.ToString()
                            + "\nBạn có muốn thay thế thông tin trong bảng hay không?");
                if (Rult == DialogResult.Cancel) return;
                // Merging 10 current rows with 4 imported rows, one of them equal, gives 13 before
                // UpdatePlottypes filters to DVT.
                if (Rult == DialogResult.No) its = PlotTypes.Union(its).ToList();
                UpdatePlottypes(its, true);
                addedFile = ebr.Path;
                if (ebr.Path != "" && Exists(ebr.Path)) bRefresh.Visibility = Visibility.Visible;
                NeedUpdate = true;
            }
            else EDs.Message("Không tìm thấy thông tin đối tượng: " + DVT.ToString());
        }

        private void bExport_Click(object sender, RoutedEventArgs e)
        {
            ExportToFiles.SaveMasterToFile(PlotTypes, ItemType.Master);
        }

        /// <summary>
        /// After any save prompt here, bExit_Click runs its own checks and may ask again if No was
        /// chosen; ShowAddMasterPalette is called either way.
        /// </summary>
        private void bAddManual_Click(object sender, RoutedEventArgs e)
        {
            if (CheckNeedUpdate() == MessageBoxResult.Cancel) return;
            {
                bExit_Click(null, null);
                MyCommands.ShowAddMasterPalette();
            }
        }

        /// <summary>
        /// Path of the last imported file; bRefresh is shown only when that file exists.
        /// </summary>
        public string addedFile = "";
        /// <summary>
        /// Re-reads the file stored by bImport_Click and goes through the same replace, merge or
        /// cancel choice.
        /// </summary>
        private void bRefresh_Click(object sender, RoutedEventArgs e)
        {
            if (addedFile != null && Exists(addedFile))
            {
                var ebr = ImportFromFiles.ReadMasterFromFile(DVT, addedFile);
                if (ebr == null || ebr.Masters == null || ebr.Masters.Count == 0) return;
                var its = ebr.Masters.Where(x => x.ItemType == DVT).ToList();
                EDs.Princ("bImport_Click: its=" + its + " " + (its == null ? "null" : its.Count.ToString()));
                if (its != null && its.Any())
                {
                    var Rult = EDs.Message("Tìm thấy thông tin " + its.Count.ToString("00") + " đối tượng: " + DVT.ToString()
                                + "\nBạn có muốn thay thế thông tin trong bảng hay không?");
                    if (Rult == DialogResult.Cancel) return;
                    if (Rult == DialogResult.No) its = PlotTypes.Union(its).ToList();
                    UpdatePlottypes(its, true);
                    addedFile = ebr.Path;
                    if (ebr.Path != "" && Exists(ebr.Path)) bRefresh.Visibility = Visibility.Visible;
                    NeedUpdate = true;
                }
                else EDs.Message("Không tìm thấy thông tin đối tượng: " + DVT.ToString());
            }
        }

        /// <summary>
        /// "*VARIES*" comes from a mixed selection and is never written into rows. Unlike the
        /// family update, nothing happens when no cells are selected.
        /// </summary>
        private void btnApplyPros_Click(object sender, RoutedEventArgs e)
        {
            if (BaseLevel.Value != null && BaseLevel.Value != "" && BaseLevel.Value != "*VARIES*")
            {
                var sFTPs = GetSelectedFPT();
                if (!sFTPs.Any()) return;
                foreach (var s in sFTPs)
                {
                    s.BaseLevels = BaseLevel.Values;
                    s.BaseLevel = BaseLevel.Value;
                }
                Result.ItemsSource = null;
                Result.ItemsSource = PlotTypes;
                NeedUpdate = true;
            }
        }

        /// <summary>
        /// Mixed base levels show "*VARIES*" with nothing checked; otherwise the first row's levels
        /// are loaded. RevitTypeName follows the same rule.
        /// </summary>
        private void Result_SelectedCellsChanged(object sender, SelectedCellsChangedEventArgs e)
        {
            var sFTPs = GetSelectedFPT();
            EDs.Princ("Result_SelectionChanged: SelectedFTP=" + sFTPs.Count);
            if (!sFTPs.Any()) return;
            var bs0 = sFTPs.FirstOrDefault();
            EDs.Princ("Result_SelectionChanged: bs0.BaseLevels=" + bs0.BaseLevelList);
            if (sFTPs.Any(x => x.BaseLevelList != bs0.BaseLevelList))
            {
                BaseLevel.Value = "*VARIES*";
                BaseLevel.UpdateValue(new List<string>());
            }
            else
            {
                BaseLevel.UpdateValue(bs0.GetBaseLevels);
            }
            RevitTypeName.Value = sFTPs.Any(x => x.RevitTypeName != bs0.RevitTypeName) ? "*VARIES*" : bs0.RevitTypeName;
        }

        /// <summary>
        /// Adds this type's missing masters to the grid without re-sorting. Saving afterwards
        /// removes the ones now covered from Params.MissingMasters.
        /// </summary>
        private void bPasteMissingMasters_Click(object sender, RoutedEventArgs e)
        {
            if (Params.MissingMasters.ContainsKey(DVT) && Params.MissingMasters[DVT] != null && Params.MissingMasters[DVT].Any())
            {
                var plts = PlotTypes.Union(Params.MissingMasters[DVT]).ToList();
                UpdatePlottypes(plts, false);
                EDs.Princ("_PlotTypes=" + plts.Count + "/" + PlotTypes.Count);
                NeedUpdate = true;
            }
        }

        /// <summary>
        /// Non-empty combobox values are copied into the GetFrom of the family parameter with the
        /// same name. This changes the family object in MS.Families, not the rows.
        /// </summary>
        private void PRCApplyParams_Click(object sender, RoutedEventArgs e)
        {
            var FTP = MyCommands.MS.Families.FirstOrDefault(x => x.CategoryName == DVT.CategoryName() && x.FamilyName == FamilyName.Value);
            if (FTP == null) return;
            var dcbs = grParams.GR.FindVisualChildren<DarkCombobox>();
            foreach (var dcb in dcbs)
            {
                // The title label holds the parameter name because FamilyName_TextChanged built
                // each row with pup.Name as its title.
                if (dcb.Value != null && dcb.Value != "" && FTP.ParameterItems.Any(x => x.Name == dcb.lbTitle.Content.ToString()))
                    FTP.ParameterItems.FirstOrDefault(x => x.Name == dcb.lbTitle.Content.ToString()).GetFrom = dcb.Value;
            }
            NeedUpdate = true;
        }

        /// <summary>
        /// Menu item headers are FamilySymbolItem objects because Apply fills the menu with this
        /// type's families. The chosen family goes to the selected rows, and their indicator color
        /// is cleared.
        /// </summary>
        private void MenuItem_Click(object sender, RoutedEventArgs e)
        {
            if (DVT != ItemType.Unknown)
            {
                string fn = ((sender as MenuItem).Header as FamilySymbolItem).FamilyName;
                foreach (var it in Result.GetSelected<ItemSegment>())
                {
                    it.FamilyName = fn;
                    it.Note = "Updated";
                    it.Status = "";
                    it.IndicatedColor = null;
                }
                Result.ItemsSource = null;
                Result.ItemsSource = PlotTypes;
                NeedUpdate = true;
            }
        }
    }
}
