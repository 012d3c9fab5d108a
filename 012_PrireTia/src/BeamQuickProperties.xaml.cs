/*
 * Builds a property palette for item segments: it wires toolbar buttons to commands and filters,
 * and creates the editor rows on the grPros and grProsExtra grids. Every editor is also registered
 * in SyncPros under a property name. Two text-change handlers link the rows: the item type
 * rebuilds the family list and picture, and the family choice decides which of two rows is shown.
 * The update label calls PRCPalette.Sync, greys itself, and restarts a five-second timer whose
 * tick turns it blue again. SelectedSet holds the selection that the viewer and info buttons pass
 * on.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Threading;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.BaseObject;
using lorlaVik.Controls;
using ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId;

namespace PrireTia
{
    public partial class BeamQuickProperties : UserControl
    {
        /// <summary>
        /// Registry path passed to Regs.Set and to most AddProperty calls; RevitTypeName,
        /// CreateNewType and Angle pass an empty path instead.
        /// </summary>
        private static string kpath = "MIVELIA\\BR";

        public List<ItemSegment> SelectedSet { get; set; }
        public List<ObjectId> ObjectIds { get; set; }

        /// <summary>
        /// These starting instances only keep the fields non-null until UserControl_Loaded replaces
        /// each one with the editor returned by Palettes.AddProperty.
        /// </summary>
        public DarkCombobox Category = new DarkCombobox();
        public DarkCombobox ItemType = new DarkCombobox();
        public SelectColorCombobox MaterialType = new SelectColorCombobox("", false, true, true, true, true);
        public ColorCombobox Layer = new ColorCombobox();
        public DarkCombobox Dimension = new DarkCombobox();
        public CheckCombobox BaseLevel = new CheckCombobox();
        public DarkTextBox cName = new DarkTextBox();
        public DarkTextBox Z12 = new DarkTextBox();
        public DarkTextBox RevitTypeName = new DarkTextBox();
        public DarkCombobox FamilyName = new DarkCombobox();
        public DarkCombobox CreateNewType = new DarkCombobox();
        public DarkTextBox Angle = new DarkTextBox();

        /// <summary>
        /// Keys are editor names, except that BaseLevel is stored as "BaseLevelList";
        /// Dictionary.Add throws on a key that is already present.
        /// </summary>
        public Dictionary<string, lhPropertyBase> SyncPros = new Dictionary<string, lhPropertyBase>();
        public bool Freeze = false;
        public DispatcherTimer dispatcherTimer = new DispatcherTimer();

        public BeamQuickProperties()
        {
            // Both lists start empty, so the button handlers see a count of zero rather than null
            // before anything is selected.
            SelectedSet = new List<ItemSegment>();
            InitializeComponent();
            ObjectIds = new List<ObjectId>();
            dispatcherTimer.Tick += DispatcherTimer_Tick;
            // The timer does not start here; only PRCUPDATE_Click starts it.
            dispatcherTimer.Interval = new TimeSpan(0, 0, 5);
        }

        private void DispatcherTimer_Tick(object sender, EventArgs e)
        {
            // The tick does not stop the timer, so it fires again every five seconds and sets the
            // same brush until the next update stops it.
            grPros.lbBTN1.Foreground = Brushes.DodgerBlue;
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            grPros.lbBTN1.MouseLeftButtonUp += UpdateFullPipeProfile_MouseLeftButtonUp;
            grPros.lbBTN1.Cursor = Cursors.Hand;

            BRTISO.Click += (s1, e1) => cmdUtils.RunCmdAsync(this, "_BRTISO");
            BRTUNISO.Click += (s1, e1) => cmdUtils.RunCmdAsync(this, "_LAYUNISO");
            BRTFNAME.Click += (s1, e1) => FilterBys.GetFilterBy(FilterBy.Name);
            BRTFTYPE.Click += (s1, e1) => FilterBys.GetFilterBy(FilterBy.Type);
            BRTFSIZE.Click += (s1, e1) => FilterBys.GetFilterBy(FilterBy.Size);
            BRTFELEV.Click += (s1, e1) => FilterBys.GetFilterBy(FilterBy.Elev);
            BRTShowInfors.Click += (s1, e1) => ItemViews.CreateViews(SelectedSet);
            BRTExtend.Click += (s1, e1) => BRTExtends.BRTExtend(BRTExtend);

            // Writes 30 as MinimumLength on every load, replacing whatever value was stored under
            // kpath.
            Regs.Set<double>(kpath, "MinimumLength", 30d, default(RegTFType));

            ItemType = Palettes.AddProperty<DarkCombobox>(
                grPros,
                kpath,
                "ItemType",
                "",
                "Loại Cấu kiện",
                "",
                false,
                false,
                ItemBase.SupportItemType.Select(x => x.ToString()).ToArray()
            );
            ItemType.TB.TextChanged += (s1, e1) =>
            {
                // Until the family catalog exists, typing a type changes neither the family list
                // nor the picture.
                if (MyCommands.MS == null || MyCommands.MS.Families == null)
                    return;
                // Text that does not parse falls back to Unknown here, while the draw and viewer
                // buttons fall back to Column.
                var dvt = lorlaVik.StringExtensions.ToEnum<ItemType>(ItemType.TB.Text, PrireTia.ItemType.Unknown);
                var families = MyCommands.MS.Families
                    .Where(x => x.CategoryName == ItemBaseExtensions.CategoryName(dvt))
                    .Select(x => x.FamilyName)
                    .ToList();
                // Put at index 0 so "ByMaster", the FamilyName default, is always the first
                // choice, even when no family matches the category.
                families.Insert(0, "ByMaster");
                FamilyName.CBList.ItemsSource = families;
                UpdateImages.SyncImage(grPros, dvt);
            };
            SyncPros.Add(ItemType.Name, ItemType);

            cName = Palettes.AddProperty<DarkTextBox>(grPros, kpath, "Name", "", "Tên Cấu kiện", "", false, true);
            cName.ShowBDist(PickType.Text, "❑", "Click to select text", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
            SyncPros.Add(cName.Name, cName);

            Dimension = Palettes.AddProperty<DarkCombobox>(grPros, kpath, "Dimension", "50", "Kích thước (BxH)", "", false, true);
            SyncPros.Add(Dimension.Name, Dimension);

            var floors = GetInputs.GetFloors(20).Select(x => new SelectableObject<string>(x));
            BaseLevel = Palettes.AddProperty<CheckCombobox>(
                grPros,
                kpath,
                "BaseLevel",
                "1FL",
                "Base Level",
                "",
                false,
                true,
                floors.ToArray()
            );
            // Joins several checked levels into one value with "|".
            BaseLevel.Splitter = "|";
            // Also added to BRSaveExtensions.LevelsCCBS, so this editor is shared beyond the
            // palette.
            SyncPros.Add("BaseLevelList", BaseLevel);
            BRSaveExtensions.LevelsCCBS.Add(BaseLevel);

            Z12 = Palettes.AddProperty<DarkTextBox>(grPros, kpath, "Z12", 1500d, "Chiều cao Z1,Z2", "", false, true);
            SyncPros.Add(Z12.Name, Z12);

            FamilyName = Palettes.AddProperty<DarkCombobox>(grPros, kpath, "FamilyName", "ByMaster", "Family type", "", false, true);
            SyncPros.Add(FamilyName.Name, FamilyName);
            BRSaveExtensions.FamilyNamesDCBS.Add(FamilyName, ItemType);
            FamilyName.TB.TextChanged += (s1, e1) =>
            {
                // Exactly one row shows: "ByMaster" shows RevitTypeName, any other family shows
                // CreateNewType. The fields are read when the event fires, so the editors created
                // below are used only after they are assigned.
                Palettes.ShowThisRow(RevitTypeName, FamilyName.Value == "ByMaster");
                Palettes.ShowThisRow(CreateNewType, FamilyName.Value != "ByMaster");
            };

            RevitTypeName = Palettes.AddProperty<DarkTextBox>(grPros, "", "RevitTypeName", "", "Family type name", "", false, true);
            SyncPros.Add(RevitTypeName.Name, RevitTypeName);

            CreateNewType = Palettes.AddYesNoProperty(grPros, "", "CreateNewType", "No", "Create new Family type", "", false, false);
            SyncPros.Add(CreateNewType.Name, CreateNewType);

            // Placed on the separate grProsExtra grid rather than grPros.
            Angle = Palettes.AddProperty<DarkTextBox>(grProsExtra, "", "Angle", 0d, "Angle", "", false, true);
            SyncPros.Add(Angle.Name, Angle);

            cmdUtils.AssignCMDAsync(gbMain, "", "");
        }

        private void UpdateFullPipeProfile_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Passes nulls because PRCUPDATE_Click ignores both arguments.
            PRCUPDATE_Click(null, null);
        }

        private void PRCUPDATE_Click(object sender, RoutedEventArgs e)
        {
            // Stopping before Start resets the countdown, so the label stays gray for five seconds
            // after the latest Sync, even after repeated clicks.
            dispatcherTimer.Stop();
            grPros.lbBTN1.Foreground = Brushes.Gray;
            PRCPalette.Sync();
            dispatcherTimer.Start();
        }

        private void BRTDrawItem_Click(object sender, RoutedEventArgs e)
        {
            // If ItemType.Value does not parse, the item is drawn as a Column.
            var dvt = lorlaVik.StringExtensions.ToEnum<ItemType>(ItemType.Value, PrireTia.ItemType.Column);
            DrawItemSegment.DrawItemFromWPF(MyCommands.prc, dvt, false);
        }

        private void BRTShowViewer_Click(object sender, RoutedEventArgs e)
        {
            var dvt = lorlaVik.StringExtensions.ToEnum<ItemType>(ItemType.Value, PrireTia.ItemType.Column);
            MyCommands.ShowPaletteItemView(dvt, SelectedSet);
            // Logs the resolved type and the number of selected segments, for example "DVT=Column
            // 3".
            EDs.Princ("BRTShowViewer_Click: DVT=" + dvt + " " + SelectedSet.Count, "");
        }
    }
}
