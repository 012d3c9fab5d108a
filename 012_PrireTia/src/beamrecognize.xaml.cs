/*
 * Builds an AutoCAD palette panel. Its load handler fills the column, beam, floor, wall and
 * opening grids with property editors created through Palettes, each tied to a settings key. It
 * also wires the panel buttons to isolation, drawing, deletion, export and view commands. The
 * drawing, picking and export buttons hand this control to helper classes along with its public
 * editor fields. Changing the column or beam line layer reloads the dimension and Z values from a
 * key built from that layer. Changing the opening type rebuilds the family list from
 * MyCommands.MS.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using lorlaVik.WPFs;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;

using System.Windows;
using System.Windows.Controls;
namespace PrireTia
{
    public partial class BeamRecognize : UserControl
    {
        /// <summary>
        /// Root settings key used by most editors created in UserControl_Loaded. Per-layer keys
        /// append a group name and the layer key: a column layer with key A1 gives
        /// MIVELIA\BR\Column\A1, since the verbatim string adds single backslashes.
        /// </summary>
        private static string kpath = "MIVELIA\\BR";
        /// <summary>
        /// Field initializers give these editors instances before load. UserControl_Loaded replaces
        /// most of them with the controls Palettes places in the grids, so code that reads them
        /// before load gets controls that are not shown.
        /// </summary>
        public Button Pick = new Button();
        public Button CPick = new Button();
        public DarkCombobox Category = new DarkCombobox();
        public DarkCombobox ItemType = new DarkCombobox();
        public ColorCombobox CLayer = new ColorCombobox();
        public ColorCombobox CLayerText = new ColorCombobox();
        public DarkCombobox CDimension = new DarkCombobox();
        public CheckCombobox CBaseLevel = new CheckCombobox();
        public DarkTextBox CName = new DarkTextBox();
        public DarkTextBox CZ12 = new DarkTextBox();
        public ColorCombobox Layer = new ColorCombobox();
        public ColorCombobox LayerText = new ColorCombobox();
        public DarkCombobox BDimension = new DarkCombobox();
        public CheckCombobox BBaseLevel = new CheckCombobox();
        public DarkTextBox BZ12 = new DarkTextBox();
        public DarkTextBox BName = new DarkTextBox();
        public DarkCombobox FDimension = new DarkCombobox();
        public CheckCombobox FBaseLevel = new CheckCombobox();
        public DarkTextBox FZ12 = new DarkTextBox();
        public DarkTextBox FName = new DarkTextBox();
        public DarkCombobox WDimension = new DarkCombobox();
        public DarkCombobox WW = new DarkCombobox();
        public DarkTextBox WZ12 = new DarkTextBox();
        public CheckCombobox WBaseLevel = new CheckCombobox();
        public DarkTextBox WName = new DarkTextBox();
        public DarkCombobox OFamilyName = new DarkCombobox();
        public DarkCombobox OType = new DarkCombobox();
        public DarkCombobox ODimension = new DarkCombobox();
        public DarkCombobox OW = new DarkCombobox();
        public DarkTextBox OZ12 = new DarkTextBox();
        public CheckCombobox OBaseLevel = new CheckCombobox();
        public DarkTextBox OName = new DarkTextBox();
        public bool Freeze = false;
        public Grid GRextra = null;
        public List<ObjectId> Selected=new List<ObjectId>();
        public BeamRecognize()
        {
            InitializeComponent();
            
        }

        /// <summary>
        /// Each editor is created and then has its handlers attached, so the order here matters.
        /// The expander setup at the end runs only once every grid is filled.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {


            SelectColorOff.Click += (s1, e1) => ColorOnOffs.SelectMultipleOff(IsoType.Color);
            SelectLayerOff.Click += (s1, e1) => ColorOnOffs.SelectMultipleOff(IsoType.Layer);
            SelectLWOff.Click += (s1, e1) => ColorOnOffs.SelectMultipleOff(IsoType.Lineweight);
            ObjectsAdd.Click += (s1, e1) => OnOffBySelection.SelectObjectToOff(IsoType.Object, true);
            ObjectsRemove.Click += (s1, e1) => OnOffBySelection.SelectObjectToOff(IsoType.Object, false);
            ConfirmOff.Click += (s1, e1) => Isolating.IsoOnOff(IsoType.Object, false);
            ConfirmOn.Click += (s1, e1) => Isolating.IsoOnOff(IsoType.Object, true);
            ResetColorOff.Click += (s1, e1) => cmdUtils.RunCmdAsync(this, "B1UNDO");
            BR1DrawBeam.Click += (s1, e1) => DrawItemSegment.DrawItemFromWPF(this, PrireTia.ItemType.Beam);
            BR3DrawFloor.Click += (s1, e1) => DrawItemSegment.DrawItemFromWPF(this, PrireTia.ItemType.Floor);
            BR3PickFloor.Click += (s1, e1) => DrawItemSegment.DrawItemFromWPF(this, PrireTia.ItemType.Floor, true);
            DEL3d.Click += (s1, e1) => Selection3d.Del3dSolid();
            BRTCOUNTXML.Click += (s1, e1) => ExportToFiles.BRTExport(Defs.ExportType.BRT);
            // Inside this class the name ItemType refers to this field, so the enum type has to be
            // written as PrireTia.ItemType. The list offers Column, Foundation and GenericModel,
            // with Column as the default.
            ItemType = Palettes.AddProperty<DarkCombobox>(grColumn, kpath, "ItemType", PrireTia.ItemType.Column, "Loại Cấu kiện", "", false, false, PrireTia.ItemType.Column.ToString(), PrireTia.ItemType.Foundation.ToString(), PrireTia.ItemType.GenericModel.ToString());

            ItemType.TB.TextChanged += (s1, e1) =>
            {
                // Text that does not convert goes through with ItemType.Unknown as the fallback.
                // The grid image is then synced to that value.
                var sa = ItemType.TB.Text.ToEnum(PrireTia.ItemType.Unknown);

                this.grColumn.SyncImage(sa);

            };

            CPick = Palettes.AddButton(grColumn, "Mẫu Line và Text", "", "CPipeSample", "Chọn Layer", false, true);
            CPick.Click += (s1, e1) => GetInputs.ChonNetCotLinestyle(this);
            CLayer = Palettes.AddProperty<ColorCombobox>(grColumn, kpath, "CLayer", "0", "Line Layer", "", true, false);

            // The floor list is read once here and copied into each of the five base-level
            // editors.
            var Floors = GetInputs.GetFloors();
            // cl and kp are locals captured by both the column and beam TextChanged lambdas below,
            // so those handlers share them. Each handler assigns both before reading them.
            lhColor cl = Layer.Layer;
            string kp = "";
            if (cl != null) if (cl.Key != "")
                    kp = $@"{kpath}\Column\{cl.Key}";


            CLayerText = Palettes.AddProperty<ColorCombobox>(grColumn, kpath, "CLayerText", "0", "Text Layer", "", true, false);
            CName = Palettes.AddProperty<DarkTextBox>(grColumn, kpath, "CName", "", "Tên Cấu kiện", "", false, true);
            CName.ShowBDist(PickType.Text3d, "❑", "Click to select text");
            CDimension = Palettes.AddProperty<DarkCombobox>(grColumn, kpath, "CDimension", "50", "Kích thước (BxH)", "", false, true, "300x300");
            CBaseLevel = Palettes.AddProperty<CheckCombobox>(grColumn, kpath, "CBaseLevel", "", "Base Level", "", false, true, Floors.ToArray());
            CZ12 = Palettes.AddProperty<DarkTextBox>(grColumn, kpath, "CZ12", "", "Chiều cao Z1,Z2", "", false, true);


            // Only a layer with a non-empty key triggers the reload. If the key is null or empty,
            // the current dimension and Z values are left as they are.
            CLayer.TB.TextChanged += (s1, e1) =>
            {

                cl = CLayer.Layer;
                if (cl != null) if (cl.Key != "")
                    {
                        // kpath is cleared first and set to the new layer key only after the
                        // stored values are loaded. This way the load is not tied to the previous
                        // layer's key.
                        CDimension.kpath = "";
                        CZ12.kpath = "";
                        kp = $@"{kpath}\Column\{cl.Key}";
                        // Falls back to 300 when the layer key has no stored dimension.
                        CDimension.Value = Regs.Get<string>(kp, CDimension.Name, "300");
                        CZ12.Value = Regs.Get<string>(kp, CZ12.Name);
                        CDimension.kpath = kp;
                        CZ12.kpath = kp;
                    }
            };



            Pick = Palettes.AddButton(grBeam, "Mẫu Dầm và Text", "", "PipeSample", "Chọn Layer", false, true);
            Pick.Click += (s1, e1) => GetInputs.ChonNetTimLinestyle(this);
            Layer = Palettes.AddProperty<ColorCombobox>(grBeam, kpath, "Layer", "0", "Line Layer", "", true, false);

            cl = Layer.Layer;
            kp = "";
            if (cl != null) if (cl.Key != "")
                    kp = $@"{kpath}\Beam\{cl.Key}";

            LayerText = Palettes.AddProperty<ColorCombobox>(grBeam, kpath, "LayerText", "0", "Text Layer", "", true, false);
            BName = Palettes.AddProperty<DarkTextBox>(grBeam, kpath, "BName", "", "Tên Cấu kiện", "", false, true);
            BName.ShowBDist(PickType.Text3d, "❑", "Click to select text");
            // BDimension and BZ12 are created under kp rather than kpath, so their first values
            // come from the key of the layer Layer held at this point. kp stays empty when that
            // layer has no key.
            BDimension = Palettes.AddProperty<DarkCombobox>(grBeam, kp, "Dimension", "50", "Kích thước (BxH)", "", false, true, "300x300");
            BBaseLevel = Palettes.AddProperty<CheckCombobox>(grBeam, kpath, "BBaseLevel", "", "Base Level", "", false, true, Floors.ToArray());
            BZ12 = Palettes.AddProperty<DarkTextBox>(grBeam, kp, "Z12", 1500d, "Chiều cao Z1,Z2", "-1000.0", false, true);
            this.grBeam.SyncImage(PrireTia.ItemType.Beam);
            
            // Mirrors the column handler but under the Beam group. For example, a beam layer with
            // key B2 reads MIVELIA\BR\Beam\B2, with 300 and -1000.0 as the fallbacks.
            Layer.TB.TextChanged += (s1, e1) =>
            {
                cl = Layer.Layer;
                if (cl != null) if (cl.Key != "")
                    {

                        BDimension.kpath = "";
                        BZ12.kpath = "";
                        kp = $@"{kpath}\Beam\{cl.Key}";
                        BDimension.Value = Regs.Get<string>(kp, BDimension.Name, "300");
                        BZ12.Value = Regs.Get<string>(kp, BZ12.Name, "-1000.0");
                        BDimension.kpath = kp;
                        BZ12.kpath = kp;
                    }
            };




            FName = Palettes.AddProperty<DarkTextBox>(grFloors, kpath, "FName", "", "Tên Cấu kiện", "", false, true);
            FName.ShowBDist(PickType.Text3d, "❑", "Click to select text");
            // The floor thickness list runs from 100 to 500 in steps of 50, with 300 as the
            // default.
            FDimension = Palettes.AddProperty<DarkCombobox>(grFloors, kpath, "FDimension", "300", "Kích thước (H)", "", false, true
                , "100",
                "150",
                "200",
                "250",
                "300",
                "350",
                "400",
                "450",
                "500"
                );
            FBaseLevel = Palettes.AddProperty<CheckCombobox>(grFloors, kpath, "FBaseLevel", "", "Base Level", "", false, true, Floors.ToArray());
            FZ12 = Palettes.AddProperty<DarkTextBox>(grFloors, kpath, "FZ12", "", "Chiều cao Z", "", false, true);
            this.grFloors.SyncImage(PrireTia.ItemType.Floor);

            WName = Palettes.AddProperty<DarkTextBox>(grWalls, kpath, "WName", "", "Tên Cấu kiện", "", false, true);
            WName.ShowBDist(PickType.Text3d, "❑", "Click to select text");
            WDimension = Palettes.AddProperty<DarkCombobox>(grWalls, kpath, "WDimension", "3000", "Chiều cao (H)", "", false, true
                , "1000",
                "1500",
                "2000",
                "2500",
                "3000",
                "3500",
                "4000",
                "4500",
                "5000"
                );
            // Wall thickness choices include 220 alongside the steps of 50, with 200 as the
            // default.
            WW = Palettes.AddProperty<DarkCombobox>(grWalls, kpath, "WW", "200", "Chiều dày (W)", "", false, true
                , "100",
                "150",
                "200",
                "220",
                "250",
                "300",
                "350",
                "400",
                "450",
                "500"
                );
            WBaseLevel = Palettes.AddProperty<CheckCombobox>(grWalls, kpath, "WBaseLevel", "", "Base Level", "", false, true, Floors.ToArray());
            WZ12 = Palettes.AddProperty<DarkTextBox>(grWalls, kpath, "WZ12", "", "Cao độ Z", "", false, true);
            this.grWalls.SyncImage(PrireTia.ItemType.Wall);
            BRDrawWall.Click += (s1, e1) => DrawItemSegment.DrawItemFromWPF(this, PrireTia.ItemType.Wall);


            // Only Opening and Door are offered as opening types. The chosen type drives both the
            // grid image and the family list.
            OType = Palettes.AddProperty<DarkCombobox>(grOpenings, kpath, "OType", PrireTia.ItemType.Opening, "Loại Cấu kiện", "", false, false, PrireTia.ItemType.Opening.ToString(), PrireTia.ItemType.Door.ToString());
            OType.TB.TextChanged += (s1, e1) =>
            {
                var sa = OType.TB.Text.ToEnum(PrireTia.ItemType.Unknown);
                this.grOpenings.SyncImage(sa);
                // Rebuilds the family names so that they match the newly selected opening type.
                UpdateOFamily();
            };


            OFamilyName = Palettes.AddProperty<DarkCombobox>(grOpenings, kpath, "OFamilyName", "ByMaster", "Family type", "", false, true);
            // Fills the family list once at load, because the TextChanged handler only runs on
            // later edits.
            UpdateOFamily();
            OName = Palettes.AddProperty<DarkTextBox>(grOpenings, kpath, "OName", "", "Tên Cấu kiện", "", false, true);
            OName.ShowBDist(PickType.Text3d, "❑", "Click to select text");
            ODimension = Palettes.AddProperty<DarkCombobox>(grOpenings, kpath, "ODimension", "3000", "Chiều cao (H)", "", false, true
                , "1000",
                "1500",
                "2000",
                "2500",
                "3000",
                "3500",
                "4000",
                "4500",
                "5000"
                );
            OW = Palettes.AddProperty<DarkCombobox>(grOpenings, kpath, "OW", "200", "Chiều dày (W)", "", false, true
                , "100",
                "150",
                "200",
                "220",
                "250",
                "300",
                "350",
                "400",
                "450",
                "500"
                );
            OBaseLevel = Palettes.AddProperty<CheckCombobox>(grOpenings, kpath, "OBaseLevel", "", "Base Level", "", false, true, Floors.ToArray());
            OZ12 = Palettes.AddProperty<DarkTextBox>(grOpenings, kpath, "OZ12", "", "Cao độ Z", "", false, true);
            this.grOpenings.SyncImage(PrireTia.ItemType.Opening);
            // OType.Value is read at click time, so the current selection is drawn. A value that
            // does not convert falls back to Opening.
            BRDrawOpening.Click += (s1, e1) => DrawItemSegment.DrawItemFromWPF(this, OType.Value.ToEnum(PrireTia.ItemType.Opening));



            // Registers the five base-level editors together in BRSaveExtensions.LevelsCCBS.
            BRSaveExtensions.LevelsCCBS.Add(BBaseLevel, CBaseLevel, FBaseLevel, WBaseLevel, OBaseLevel);

            // Writes MinimumLength as 30 on every load, replacing any stored value.
            Regs.Set(kpath, "MinimumLength", 30d);

            // Runs after every grid is populated, so the expanders get their final content.
            gbMain.AssignExpander(kpath, grBeam, grColumn, grWalls, grFloors);
            gbMain.AssignExpanderNextRow(kpath, grArcMaid, grBeam, grColumn, grWalls, grFloors, grOpenings);
            gbMain.AssignCMDAsync();
        }

        /// <summary>
        /// Leaves the current list untouched when MyCommands.MS or its Families is null. Otherwise
        /// it always produces at least the ByMaster entry.
        /// </summary>
        public void UpdateOFamily()
        {
            if (MyCommands.MS == null) return;
            if (MyCommands.MS.Families == null) return;
            var dvt = OType.TB.Text.ToEnum(PrireTia.ItemType.Unknown);
            // Keeps only families whose ItemType equals the selected type. With Door selected and
            // two door families, the list becomes ByMaster followed by those two names.
            List<string> names = (from x in MyCommands.MS.Families where x.ItemType == dvt select x.FamilyName).ToList();
            names.Insert(0, "ByMaster");
            OFamilyName.CBList.ItemsSource = names;
        }
        private void TOPVIEW_Click(object sender, RoutedEventArgs e)
        {
            cmdUtils.RunCmdAsync(this, "_-view _TOP");
        }
        /// <summary>
        /// Static, so the view cycle position is shared by every instance of this panel.
        /// </summary>
        static int i = 0;
        private void ISOVIEW_Click(object sender, RoutedEventArgs e)
        {
            // Sets the SW iso view and resets the counter, so the next change click starts again
            // at SE.
            cmdUtils.RunCmdAsync(this, "_-view _SWiso");
            i = 0;
        }
        /// <summary>
        /// The counter picks the view, then advances: 0 gives SE, 1 SW, 2 NE, 3 NW and 4 SE. After
        /// 4 it wraps back to 0.
        /// </summary>
        private void ISOVIEWChange_Click(object sender, RoutedEventArgs e)
        {
            if (i == 0) cmdUtils.RunCmdAsync(this, "_-view _SEiso");
            if (i == 1) cmdUtils.RunCmdAsync(this, "_-view _SWiso");
            if (i == 2) cmdUtils.RunCmdAsync(this, "_-view _NEiso");
            if (i == 3) cmdUtils.RunCmdAsync(this, "_-view _NWiso");
            if (i == 4) cmdUtils.RunCmdAsync(this, "_-view _SEiso");
            i++;
            if (i > 4) i = 0;
        }
    }
}
