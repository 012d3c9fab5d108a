/*
 * Builds a palette panel for defining master item segments in the shared project MyCommands.MS,
 * which is loaded from the drawing the first time the panel loads. The single-add group reads
 * typed values, maps the numbers in Dimension onto parameter names in the order given by
 * DimensionTemplate, and adds one copy of the segment per checked base level. The multi-add group
 * stores three drawing selections (name texts, level texts or lines, dimension texts) and passes
 * them, with the chosen type, family and parameters, to ReadChartColumnTables.Read. lbBTN1's
 * colour acts as a cooldown flag: DodgerBlue means ready, a click turns it gray, and the 5-second
 * timer turns it blue again.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using lorlaVik;
using lorlaVik.AutoCad.BaseObject;
using lorlaVik.Controls;
using lorlaVik.WPFs;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Threading;
using System.Windows.Input;
using System.Text.RegularExpressions;
using AcSelects = lorlaVik.AutoCad.Selects;
using lorlaVik.AutoCad;

namespace PrireTia
{
    /// <summary>
    /// Interaction logic for AddMasterProperties.xaml
    /// </summary>
    public partial class AddMasterProperties : UserControl
    {
        // Events & Properties ---------------------------------------------------------------------
        string kpath = $@"MIVELIA\BR\{typeof(AddMasterProperties).Name}";

        /// <summary>
        /// Default for both item type combos; it is read in UserControl_Loaded, so it must be set
        /// before the control loads.
        /// </summary>
        public ItemType DVT { get; set; }
        public List<ItemSegment> SelectedSet = new List<ItemSegment>();

        public DarkCombobox Category = new DarkCombobox();
        /// <summary>
        /// This field shadows the ItemType enum, which is why the code names the enum as
        /// PrireTia.ItemType. UserControl_Loaded replaces these initial instances with the controls
        /// returned by AddProperty.
        /// </summary>
        public DarkCombobox ItemType = new DarkCombobox();
        public DarkCombobox MItemType = new DarkCombobox();
        public SelectColorCombobox MaterialType = new SelectColorCombobox("", false, true, true, true, true);
        public ColorCombobox Layer = new ColorCombobox();
        public CheckCombobox BaseLevel = new CheckCombobox();
        public DarkTextBox cName = new DarkTextBox();
        public DarkTextBox DimensionTemplate = new DarkTextBox();
        public DarkTextBox Dimension = new DarkTextBox();
        public CheckCombobox ParamsExchange = new CheckCombobox();
        public CheckCombobox MParamsExchange = new CheckCombobox();
        public DarkTextBox Z12 = new DarkTextBox();
        public DarkCombobox FamilyName = new DarkCombobox();
        public DarkCombobox MFamilyName = new DarkCombobox();

        public Dictionary<string, lhPropertyBase> SyncPros = new Dictionary<string, lhPropertyBase>();
        public bool Freeze = false;
        Button bGetNames = null, bGetLevels = null, bGetDims = null;
        public DispatcherTimer dispatcherTimer = new DispatcherTimer();
        /// <summary>
        /// ObjectIds from the three multi-add selection buttons; each is replaced on every pick,
        /// and bReadChartTable_Click needs all three to be non-empty.
        /// </summary>
        List<ObjectId> idtxts = new List<ObjectId>();
        List<ObjectId> lvtxts = new List<ObjectId>();
        List<ObjectId> dmsxts = new List<ObjectId>();

        public AddMasterProperties()
        {
            InitializeComponent();
            dispatcherTimer.Tick += new EventHandler(DispatcherTimer_Tick);
            // Five seconds after a click greys lbBTN1, the tick turns it blue again so it can be
            // used.
            dispatcherTimer.Interval = new TimeSpan(0, 0, 5);
        }
        
        private void DispatcherTimer_Tick(object sender, EventArgs e)
        {
            // Click handlers compare against this exact Brushes.DodgerBlue instance, so this is
            // the brush that marks the ready state.
            grSingleAdd.lbBTN1.Foreground = System.Windows.Media.Brushes.DodgerBlue;
        }
        
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            gbMain.AssignCMDAsync();
            grSingleAdd.lbBTN1.MouseLeftButtonUp += UpdateFullPipeProfile_MouseLeftButtonUp;
            grSingleAdd.lbBTN1.Cursor = System.Windows.Input.Cursors.Hand;

            ItemType = grSingleAdd.AddProperty<DarkCombobox>(kpath, nameof(ItemType), DVT.ToString(), "Loại Cấu kiện", "", false, true, ItemBase.SupportItemType.Select(x => x.ToString()).ToArray());
            ItemType.TB.TextChanged += (s1, e1) =>
            {
                // Text that does not parse to an item type falls back to Unknown; its category
                // then selects which project families are offered.
                var dvt = ItemType.TB.Text.ToEnum(PrireTia.ItemType.Unknown);
                var ns = MyCommands.MS.Families.Where(x => x.CategoryName == dvt.CategoryName()).Select(x => x.FamilyName).ToList();
                FamilyName.CBList.ItemsSource = ns;
                // With no matching family, the selection becomes null.
                FamilyName.CBList.SelectedItem = ns.FirstOrDefault();
                grSingleAdd.SyncImage(dvt);
            };

            cName = grSingleAdd.AddProperty<DarkTextBox>(kpath, "Name", "", "Master Name");
            cName.ShowBDist(PickType.DWG, "❑", "Click to select text", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            DimensionTemplate = grSingleAdd.AddProperty<DarkTextBox>(kpath, nameof(DimensionTemplate), "", "Ký hiệu kt");
            DimensionTemplate.ShowBDist(PickType.DWG, "❑", "Click to select text", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            DimensionTemplate.TB.TextChanged += (s1, e1) =>
            {
                // Hyphens are dropped before splitting, and each trimmed token is matched against
                // ItemBase.Params three ways: exact, then uppercased, then a case-insensitive
                // search; a token with no match becomes "NONE". For example, tokens "b", "H", "q"
                // against params "B", "H" give "B|H|NONE". The order of the tokens sets the order
                // in which bAddNew_Click pairs parameters with dimension values.
                var vs = DimensionTemplate.TB.Text.Replace("-", "").SplitDefault(StringSplitOptions.RemoveEmptyEntries).Select(x => x.Trim()).ToList();
                var rs = new List<string>();
                foreach (var s in vs)
                {
                    if (ItemBase.Params.Contains(s)) rs.Add(s);
                    else if (ItemBase.Params.Contains(s.ToUpper())) rs.Add(s.ToUpper());
                    else
                    {
                        string? v = ItemBase.Params.FirstOrDefault(x => x.ToUpper() == s.ToUpper());
                        rs.Add(v ?? "NONE");
                    }
                }
                ("prs=" + rs.Join(", ")).Princ();
                ParamsExchange.UpdateValue(rs.Join("|"));
            };
            Dimension = grSingleAdd.AddProperty<DarkTextBox>(kpath, nameof(Dimension), "500x300x10x15", "Kích thước");
            Dimension.ShowBDist(PickType.DWG, "❑", "Click to select text", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");

            // The same list instance is the items source of both ParamsExchange and
            // MParamsExchange.
            var bss = ItemBase.Params.Select(x => new SelectableObject<string>(x)).ToList();
            ParamsExchange = grSingleAdd.AddProperty<CheckCombobox>(kpath, nameof(ParamsExchange), "", "Thông số tương ứng", "", false, true, bss.ToArray());
            ParamsExchange.CBList.ItemsSource = bss;
            ParamsExchange.Splitter = "|";

            // Twenty generated floor names are the default list; the project's own levels replace
            // them below when present.
            var ls = GetInputs.GetFloors(20).Select(x => new SelectableObject<string>(x));
            BaseLevel = grSingleAdd.AddProperty<CheckCombobox>(kpath, nameof(BaseLevel), "1FL", "Base Level", "", false, true, ls.ToArray());
            BaseLevel.Splitter = "|";
            BaseLevel.ShowBDist(PickType.Text, "❑", "Click to select text");
            BaseLevel.BTN.MouseLeftButtonUp += (s1, e1) =>
            {
                // Picks text entities and writes their strings as the base levels, joined with the
                // splitter; an empty selection leaves the value as it was.
                var id = EDs.ED().Select(0, "*TEXT");
                if (id.Count > 0)
                {
                    var strs = id.Select<DBText, string>(x => x.TextString);
                    ("strs=" + strs.Join(", ")).Princ();
                    BaseLevel.Value = strs.Join(BaseLevel.Splitter);
                    BaseLevel.UpdateValue(strs, false);
                }
            };

            // The saved project is read from the drawing database only on first use; after that
            // the loaded MyCommands.MS is reused. A drawing with none starts an empty project.
            if (MyCommands.MS == null) MyCommands.MS = Profile.ReadFromDatabase<PrireTia.BRSave>() ?? new PrireTia.BRSave();
            // The line above guarantees MS is set, so in practice this tests only whether the
            // project has Levels.
            if (MyCommands.MS != null && MyCommands.MS.Levels != null)
            {
                BaseLevel.CBList.ItemsSource = MyCommands.MS.Levels.Select(x => new SelectableObject<string>(x.Name, false)).ToList();
                BaseLevel.UpdateValue(null, false);
            }
            MyCommands.MS.InitList();
            // Each load adds this combobox to the shared LevelsCCBS collection.
            BRSaveExtensions.LevelsCCBS.Add(BaseLevel);


            // Multi add
            MItemType = grMultiAdd.AddProperty<DarkCombobox>(kpath, nameof(MItemType), DVT.ToString(), "Loại Cấu kiện", "", false, true, ItemBase.SupportItemType.Select(x => x.ToString()).ToArray());
            MItemType.TB.TextChanged += (s1, e1) =>
            {
                var dvt = MItemType.TB.Text.ToEnum(PrireTia.ItemType.Unknown);
                var ns = MyCommands.MS.Families.Where(x => x.CategoryName == dvt.CategoryName()).Select(x => x.FamilyName).ToList();
                MFamilyName.CBList.ItemsSource = ns;
                MFamilyName.CBList.SelectedItem = ns.FirstOrDefault();
                grMultiAdd.SyncImage(dvt);
            };
            MParamsExchange = grMultiAdd.AddProperty<CheckCombobox>(kpath, nameof(MParamsExchange), "", "Thông số chuyển đổi", "", false, true, bss.ToArray());
            MParamsExchange.CBList.ItemsSource = bss;
            MParamsExchange.Splitter = "|";

            MFamilyName = grMultiAdd.AddProperty<DarkCombobox>(kpath, nameof(MFamilyName), "", "Family Name");
            // Pairs the family list with its item type combo in the shared FamilyNamesDCBS
            // collection.
            BRSaveExtensions.FamilyNamesDCBS.Add(MFamilyName, MItemType);

            ButtonProperty bp = grMultiAdd.AddButtonProperty("Text đối tượng", "Thêm", "SelectNames", "Chọn Tên", false, true);
            bGetNames = bp.BT;
            bGetNames.Click += new RoutedEventHandler(bGetNames_Click);
            ButtonProperty bp1 = grMultiAdd.AddButtonProperty("Text tầng cao", "Thêm", "SelectLevels", "Chọn Tầng", false, true);
            bGetLevels = bp1.BT;
            bGetLevels.Click += new RoutedEventHandler(bGetLevels_Click);
            ButtonProperty bp2 = grMultiAdd.AddButtonProperty("Text kích thước", "Thêm", "SelectDims", "Chọn Kích thước", false, true);
            bGetDims = bp2.BT;
            bGetDims.Click += new RoutedEventHandler(bGetDims_Click);

            gbMain.AssignExpanderNextRow(kpath, grNote);
        }

        private void UpdateFullPipeProfile_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
        }

        private void PRCUPDATE_Click(object sender, RoutedEventArgs e)
        {
            // Greys the button and restarts the five-second timer.
            if (grSingleAdd.lbBTN1.Foreground == Brushes.DodgerBlue)
            {
                dispatcherTimer.Stop();
                grSingleAdd.lbBTN1.Foreground = Brushes.Gray;
                dispatcherTimer.Start();
            }
        }

        private void bAddNew_Click(object sender, RoutedEventArgs e)
        {
            if (grSingleAdd.lbBTN1.Foreground == Brushes.DodgerBlue)
            {
                dispatcherTimer.Stop();
                grSingleAdd.lbBTN1.Foreground = Brushes.Gray;


                // The template segment; Note stores the parameter list followed by the bracketed
                // template, e.g. "B|H(B x H)".
                ItemSegment ii = new ItemSegment
                {
                    ItemType = ItemType.TB.Text.ToEnum(PrireTia.ItemType.Unknown),
                    Name = cName.Value,
                    BaseLevels = BaseLevel.Values,
                    FamilyName = FamilyName.Value,
                    Dimension = Dimension.Value.Replace("-", "").Trim(),
                    Note = $"{ParamsExchange.Value}({DimensionTemplate.Value.Replace("-", "").Trim()})"
                };
                // Hyphens are removed, and every character except digits and dots is stripped from
                // each piece, so a piece "H350mm" becomes "350".
                var els = Dimension.Value.Replace("-", "").SplitDefault(StringSplitOptions.None).Select(x => Regex.Replace(x, "[^0-9.]", "")).ToList();
                ("vals=" + els.Join("\t")).Princ();

                var ls = ParamsExchange.Values;
                // Parameters and values are paired by position up to the shorter list: three
                // parameters and four values set three properties and ignore the fourth value.
                for (int i = 0; i < Maths.Min(ls.Count, els.Count); i++)
                    ii.SetProperty(ls[i], els[i]);
                ("Add new Master: " + ii.ToString()).Princ();

                // One clone per checked level, each holding only that level. With no level
                // checked, nothing is added, yet the save and count updates still run and the
                // timer still restarts.
                foreach (var bl in BaseLevel.Values)
                {
                    ItemSegment l = ii.Clone();
                    l.BaseLevel = bl;
                    l.BaseLevels = bl.ConvertToList();
                    MyCommands.MS.Masters.Add(l);
                }
                // Masters are saved before counting is recomputed. Restarting the timer turns the
                // button blue again after five seconds.
                MyCommands.MS.UpdateMasterSave();
                MyCommands.MS.UpdateCounting();
                dispatcherTimer.Start();
            }
        }
        
        private void bGetNames_Click(object sender, RoutedEventArgs e)
        {
            Editor ed = Curs.Editor;
            "Chọn Tên".WriteLine();
            idtxts = ed.Select(0, "*TEXT");
            // The custom format " (0)" turns a count of 12 into " (12)"; an empty selection shows
            // the bare label.
            bGetNames.Content = "Tên" + (idtxts.Count > 0 ? idtxts.Count.ToString(" (0)") : "");
        }
        private void bGetLevels_Click(object sender, RoutedEventArgs e)
        {
            Editor ed = Curs.Editor;
            "Chọn Tầng".WriteLine();
            // Level markers may be text or line entities.
            lvtxts = ed.Select(0, "*TEXT,*LINE");
            bGetLevels.Content = "Tầng" + (lvtxts.Count > 0 ? lvtxts.Count.ToString(" (0)") : "");
        }
        private void bGetDims_Click(object sender, RoutedEventArgs e)
        {
            Editor ed = Curs.Editor;
            "Chọn Kích thước".WriteLine();
            dmsxts = ed.Select(0, "*TEXT");
            bGetDims.Content = "Kích thước" + (dmsxts.Count > 0 ? dmsxts.Count.ToString(" (0)") : "");
        }
        private void bReadChartTable_Click(object sender, RoutedEventArgs e)
        {
            // Shows which selections are still missing and stops; the dialog result is not used.
            if(idtxts.Count == 0 || lvtxts.Count == 0 || dmsxts.Count == 0)
            {
                EDs.Message("Vui lòng chọn đầy đủ các đối tượng: "
                    + bGetNames.Content + "/" 
                    + bGetLevels.Content + "/" 
                    + bGetDims.Content,
                    "BR Tool 2023 | AutoLISP thật là đơn giản",
                    System.Windows.Forms.MessageBoxButtons.YesNoCancel,
                    System.Windows.Forms.MessageBoxIcon.Exclamation);
                return;
            }
            // An unparsable item type is passed as Unknown.
            ReadChartColumnTables.Read(MItemType.TB.Text.ToEnum(PrireTia.ItemType.Unknown), idtxts, lvtxts, dmsxts, MFamilyName.Value, MParamsExchange.Values);
        }
    }
}
