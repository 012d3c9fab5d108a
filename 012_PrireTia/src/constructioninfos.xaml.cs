/*
 * Builds the settings panel of a palette hosted in AutoCAD: the constructor makes sure the shared
 * static MyCommands.MS exists, and the Loaded handler then fills the grouped rows and wires every
 * button. Most buttons either open a dialog, send a named command to the drawing, or read tables
 * into MS. Most handlers call MS.InitList before touching its lists, and several end with MS.Save.
 * The level rows edit MS.Levels directly and then rebuild the on-screen list through
 * GetInputs.LoadPipeAndLine. Freeze stays true until Loaded has finished wiring everything.
 */
namespace PrireTia
{
    using Autodesk.AutoCAD.Runtime;
    using lorlaVik;
    using lorlaVik.AutoCad;
    using lorlaVik.Controls;
    using lorlaVik.IO;
    using lorlaVik.WPFs;
    using jalviRen;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using System.Windows.Media;
    using UserControl = System.Windows.Controls.UserControl;
    public partial class ConstructionInfos : UserControl
    {
        #region Properties
        /// <summary>
        /// Settings key path that every property row, expander, file dialog and Regs call in this
        /// class reads and writes under, so they share one location.
        /// </summary>
        const string kpath = "MIVELIA\\BR";
        public List<ItemSegment> SelectedSet { get; set; }
        /// <summary>
        /// These instances are replaced by the rows that AddButtonProperty returns in
        /// UserControl_Loaded, so handlers reach the real buttons only after Loaded has run.
        /// </summary>
        public ButtonProperty GetGrids = new();
        public ButtonProperty GetLevels = new();
        public ButtonProperty TTFamily = new();
        public ButtonProperty TTCot = new();
        public ButtonProperty TTDam = new();
        public ButtonProperty TTSan = new();
        public ButtonProperty TTMong = new();
        public ButtonProperty TTModel = new();
        public ButtonProperty TTWall = new();
        public ButtonProperty AddMM = new();
        /// <summary>
        /// Set to false only as the last step of UserControl_Loaded.
        /// </summary>
        public bool Freeze = true;
        public List<PipeAndLineWPF> PALW = new();
        public List<PipeAndLineWPF> PipeWPFs = new();
        #endregion
        public ConstructionInfos()
        {
            InitializeComponent();
            SelectedSet = new List<ItemSegment>();
            // MS is read from the drawing database only when no instance is in memory yet, so an
            // existing instance is reused; InitList is skipped if the read returns null.
            if (MyCommands.MS == null) MyCommands.MS = Curs.Database.ReadFromDB();
            if (MyCommands.MS != null) MyCommands.MS.InitList();
        }
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            gbMain.AssignCMDAsync();
            #region grConstruction
            // nameof ties each stored key to the matching Variables member, and the third argument
            // is the default text shown before anything is saved.
            grConstruction.AddProperty<DarkTextBox>(kpath, nameof(Variables.ConstructionName), "Công trình 1", "Công trình", "");
            grConstruction.AddProperty<DarkTextBox>(kpath, nameof(Variables.ConstructionSection), "Hạng mục 1", "Hạng mục", "");
            // BT, the main button, opens the modal grid manager, while BTN, the extra label that
            // ShowBDist adds, sends the BRGrids command with this control as the caller.
            GetGrids = grConstruction.AddButtonProperty("Hệ lưới trục", "", nameof(GetGrids), "Quản lý");
            GetGrids.BT.Click += new RoutedEventHandler((s1, e1) =>
            {
                GridLevelsWPF s = new(ItemType.Grid);
                s.ShowDialog();
            });
            GetGrids.ShowBDist(PickType.OpenFilesDia, "+", "Add", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            GetGrids.BTN.MouseLeftButtonUp += (s1, e1) => cmdUtils.RunCmdAsync(this, "BRGrids");
            GetLevels = grConstruction.AddButtonProperty("Hệ tầng", "", nameof(GetLevels), "Quản lý");
            GetLevels.BT.Click += new RoutedEventHandler((s1, e1) =>
            {
                GridLevelsWPF s = new(ItemType.Level);
                s.ShowDialog();
            });
            GetLevels.ShowBDist(PickType.OpenFilesDia, "+", "Add", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            GetLevels.BTN.MouseLeftButtonUp += (s1, e1) => cmdUtils.RunCmdAsync(this, "BRLevels");
            #endregion grConstruction
            #region grMasters
            TTFamily = grMasters.AddButtonProperty("Thông tin Family", "", "ImportFamilies", "Quản lý");
            TTFamily.BT.Click += (s1, e1) =>
            {
                // An empty list is created so the viewer is never handed a null Families.
                if (MyCommands.MS.Families == null) MyCommands.MS.Families = new List<FamilySymbolItem>();

                FamilyViewer f = new();
                f.CreateFamilyViewer(MyCommands.MS.Families);
                f.ShowDialog();
            };
            TTFamily.ShowBDist(PickType.OpenFilesDia, "🗁", "Import", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            // Import flow: if families already exist the user picks Yes to replace them, No to
            // keep them, or Cancel to abort; a file is then chosen, and an empty path or a missing
            // file ends the handler without changes.
            TTFamily.BTN.MouseLeftButtonUp += (s1, e1) =>
            {
                MyCommands.MS.InitList();
                bool f = true;
                if (MyCommands.MS.Families.Any())
                {
                    MessageBoxResult rs = MSG.Show("Trong tệp tin đã có sẵn family: \n - " +
                        string.Join("\n - ", MyCommands.MS.Families.Select(x => x.Name + " Category: " + x.CategoryName)) +
                        "\nBạn có muốn xóa toàn bộ thông tin hay không?",
                        "BR Tool 2023 | AutoLISP thật là đơn giản",
                        MessageBoxButton.YesNoCancel, MessageBoxImage.None);
                    if (rs == MessageBoxResult.Yes)
                    {
                        // f false means the list read from the file replaces Families instead of
                        // being passed to Add.
                        f = false;
                    }
                    else if (rs == MessageBoxResult.No)
                    {
                        //Do nothing
                    }
                    else return;
                }

                // The last import folder is remembered under FSIPath in kpath, with D:\ as the
                // default and fsi as the file extension.
                FileSave file = new FileSave(kpath, "FSIPath", "D:\\", MyCommands.MS.Families, "Settings", "fsi");
                string importPath = file.GetOpenPath();
                if (importPath == "") return;
                if (!File.Exists(importPath)) return;
                var sv = file.Read<List<FamilySymbolItem>>();
                if (f)
                    MyCommands.MS.Families.Add(sv);
                else
                    MyCommands.MS.Families = sv;

                // Saving and showing the viewer happen only when the resulting list is non-empty,
                // so a replacement with an empty file changes MS in memory but is not saved here.
                if (MyCommands.MS.Families.Any())
                {
                    MyCommands.MS.Save();
                    FamilyViewer fv = new();
                    fv.CreateFamilyViewer(MyCommands.MS.Families);
                    fv.ShowDialog();
                }
            };

            TTCot = grMasters.AddButtonProperty("Thông tin Cột", "", "GetColumnInfors", "Quản lý");
            // InitList runs before the family category names are printed to the command line, and
            // then the master palette opens for columns; the beam button does the same, while the
            // remaining types skip the print.
            TTCot.BT.Click += (s1, e1) =>
            {
                MyCommands.MS.InitList();
                EDs.Princ("MyCommands.MS.Families=" + string.Join(", ", MyCommands.MS.Families.Select(x => x.CategoryName)));
                MyCommands.ShowPaletteMasterView(ItemType.Column);
            };
            TTCot.ShowBDist(PickType.OpenFilesDia, "+", "Add", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            // BTN reads table contents from the drawing into MS for the column type; each master
            // row below repeats this pattern with its own ItemType.
            TTCot.BTN.MouseLeftButtonUp += (s1, e1) => ReadTables.ReadTableContents(MyCommands.MS, ItemType.Column);

            TTDam = grMasters.AddButtonProperty("Thông tin Dầm", "", "GetBeamInfors", "Quản lý");
            TTDam.BT.Click += (s1, e1) =>
            {
                MyCommands.MS.InitList();
                EDs.Princ("MyCommands.MS.Families=" + string.Join(", ", MyCommands.MS.Families.Select(x => x.CategoryName)));
                MyCommands.ShowPaletteMasterView(ItemType.Beam);
            };
            TTDam.ShowBDist(PickType.OpenFilesDia, "+", "Add", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            TTDam.BTN.MouseLeftButtonUp += (s1, e1) => ReadTables.ReadTableContents(MyCommands.MS, ItemType.Beam);

            TTSan = grMasters.AddButtonProperty("Thông tin Sàn", "", "GetFloorInfors", "Quản lý");
            TTSan.BT.Click += (s1, e1) =>
            {
                MyCommands.MS.InitList();
                MyCommands.ShowPaletteMasterView(ItemType.Floor);
            };
            TTSan.ShowBDist(PickType.OpenFilesDia, "+", "Add", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            TTSan.BTN.MouseLeftButtonUp += (s1, e1) => ReadTables.ReadTableContents(MyCommands.MS, ItemType.Floor);

            TTWall = grMasters.AddButtonProperty("Thông tin Tường", "", "GetWallInfors", "Quản lý");
            TTWall.BT.Click += (s1, e1) =>
            {
                MyCommands.MS.InitList();
                MyCommands.ShowPaletteMasterView(ItemType.Wall);
            };
            TTWall.ShowBDist(PickType.OpenFilesDia, "+", "Add", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            TTWall.BTN.MouseLeftButtonUp += (s1, e1) => ReadTables.ReadTableContents(MyCommands.MS, ItemType.Wall);


            TTMong = grMasters.AddButtonProperty("Thông tin Móng", "", "GetFoundationInfors", "Quản lý");
            TTMong.BT.Click += (s1, e1) =>
            {
                MyCommands.MS.InitList();
                MyCommands.ShowPaletteMasterView(ItemType.Foundation);
            };
            TTMong.ShowBDist(PickType.OpenFilesDia, "+", "Add", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            TTMong.BTN.MouseLeftButtonUp += (s1, e1) => ReadTables.ReadTableContents(MyCommands.MS, ItemType.Foundation);

            TTModel = grMasters.AddButtonProperty("Thông tin Mô hình", "", "GetModelInfors", "Quản lý");
            TTModel.BT.Click += (s1, e1) =>
            {
                MyCommands.MS.InitList();
                MyCommands.ShowPaletteMasterView(ItemType.GenericModel);
            };
            TTModel.ShowBDist(PickType.OpenFilesDia, "+", "Add", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            TTModel.BTN.MouseLeftButtonUp += (s1, e1) => ReadTables.ReadTableContents(MyCommands.MS, ItemType.GenericModel);

            ButtonProperty Export = grExport.AddButtonProperty("Xuất thông tin", "", "ExportMasters", "Export");
            // Export and import work on the whole master set in BRT format and, unlike the
            // per-type buttons, do not call InitList first.
            Export.BT.Click += (s1, e1) => ExportToFiles.BRTExport(Defs.ExportType.BRT, ItemType.Master);

            ButtonProperty Import = grExport.AddButtonProperty("Nhập thông tin", "", "ImportMasters", "Import");
            Import.BT.Click += (s1, e1) => ImportFromFiles.BRTImport(Defs.ExportType.BRT, ItemType.Master);

            // Rebuilt on every Loaded and stored in Params so other code can find the button row
            // for an item type; the family row is not part of this map.
            Params.TTButtons = new()
            {
                {ItemType.Column, TTCot },
                {ItemType.Beam, TTDam },
                {ItemType.Floor, TTSan },
                {ItemType.Foundation, TTMong },
                {ItemType.GenericModel, TTModel },
                {ItemType.Wall, TTWall }
            };

            #endregion grMasters

            #region grLevels
            // Lime lbBTN3 adds a level, red lbBTN2 removes the selected ones, lbShortCut saves,
            // and lbExtra places the level block; the hand cursor marks the two text labels as
            // clickable.
            grLevels.lbBTN3.Foreground = Brushes.Lime;
            grLevels.lbBTN2.Foreground = Brushes.Red;
            grLevels.lbShortCut.Cursor = System.Windows.Input.Cursors.Hand;
            grLevels.lbExtra.Cursor = System.Windows.Input.Cursors.Hand;

            grLevels.lbBTN3.MouseLeftButtonUp += AddLevel_MouseLeftButtonUp;
            grLevels.lbBTN2.MouseLeftButtonUp += RemoveLevel_MouseLeftButtonUp;
            grLevels.lbShortCut.MouseLeftButtonUp += SaveLevels_MouseLeftButtonUp;
            grLevels.lbExtra.MouseLeftButtonUp += PlaceLevelBlock_MouseLeftButtonUp;
            #endregion grLevels

            // Expander open states are stored under kpath, and the levels group is placed on the
            // row after the construction group.
            gbMain.AssignExpander(kpath, grConstruction);
            gbMain.AssignExpanderNextRow(kpath, grLevels);
            Freeze = false;
        }

        private void PlaceLevelBlock_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Only sends the ChenStoryBlock command; no level data is passed from here.
            cmdUtils.RunCmdAsync(this, "ChenStoryBlock");

        }

        private void SaveLevels_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            MyCommands.MS.InitList();
            // InitList runs first so Save always writes lists that have been prepared.
            MyCommands.MS.Save();
        }

        private void RemoveLevel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            MyCommands.MS.InitList();
            // With no list source or no selection the handler returns before the refresh, so the
            // displayed rows stay as they were.
            if (stPALS.ItemsSource == null) return;
            if (stPALS.SelectedItems.Count == 0) return;
            foreach (var item in stPALS.SelectedItems)
            {
                // Rows that are not PipeAndLineWPF, or whose Guid matches no stored level, are
                // skipped without error.
                if (item is PipeAndLineWPF p)
                {
                    NamedLine v = MyCommands.MS.Levels.FirstOrDefault(x => x.Guid == p.PT.Guid);
                    if (v != null) MyCommands.MS.Levels.Remove(v);
                }

            }

            GetInputs.LoadPipeAndLine(this);
        }

        private void AddLevel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            MyCommands.MS.InitList();
            // The name uses the count before adding, so the fourth level added is numbered 4.
            string name = "Tầng " + (MyCommands.MS.Levels.Count + 1).ToString();
            double H = 3600;
            // With two or more levels the list is sorted highest first, so the last two entries
            // are the two lowest; their gap becomes the new storey height. Example: elevations 0,
            // 3300, 6900 sort to 6900, 3300, 0, giving H = 3300, and the new level goes at 6900 +
            // 3300 = 10200.
            if (MyCommands.MS.Levels.Count > 1)
            {
                var a = MyCommands.MS.Levels.OrderBy(x => -x.Elevation).ToList();
                H = Math.Abs(a[a.Count - 1].Elevation - a[a.Count - 2].Elevation);
            }
            MyCommands.MS.Levels.Add(new NamedLine()
            {
                Name = name,
                Elevation = MyCommands.MS.Levels.Any() ? MyCommands.MS.Levels.Max(x => x.Elevation) + H : 0,
                H = H
            });

            // Levels are kept sorted from highest to lowest elevation before the rows are rebuilt.
            MyCommands.MS.Levels = MyCommands.MS.Levels.OrderBy(x => -x.Elevation).ToList();
            GetInputs.LoadPipeAndLine(this);
        }

        private void grLevels_Loaded(object sender, RoutedEventArgs e)
        {

        }

        private void BRTCOUNTXML_Click(object sender, RoutedEventArgs e)
        {
            // The chosen path is stored under IFCPath; it is not passed to the command, so these
            // checks only decide whether KetcauIFC runs.
            string path = Files.GetSavePath(kpath, "IFCPath", "Save as", "D:\\", "IFC Files (*.ifc)|*.ifc");
            if (String.IsNullOrEmpty(path)) return;
            string rootPath = System.IO.Path.GetDirectoryName(path);
            if (String.IsNullOrEmpty(rootPath)) return;
            // A folder that no longer exists stops the export quietly, without a message.
            if (!Directory.Exists(rootPath)) return;
            cmdUtils.RunCmdAsync(this, "KetcauIFC");
        }

        private void IFCVIEW_Click(object sender, RoutedEventArgs e)
        {
            // The default D:\ is a folder, so File.Exists fails and nothing happens until a real
            // file path has been saved under IFCPath.
            string path = Regs.Get(kpath, "IFCPath", "D:\\");
            if (String.IsNullOrEmpty(path)) return;
            if (!File.Exists(path)) return;
            // The checked path is copied to IFCtoView before the XBIM command runs.
            Regs.Set(kpath, "IFCtoView", path);
            cmdUtils.RunCmdAsync(this, "XBIM");
        }

    }
}
