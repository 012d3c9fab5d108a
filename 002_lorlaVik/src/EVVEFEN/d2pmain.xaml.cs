/*
 * Builds an AutoCAD-hosted WPF panel that collects plot settings and starts plot commands. On load
 * it asks PlottingExtensions for plotters, media names and plot style files, picks defaults from
 * them, and adds one property row per setting to the page-setup and frame groups. Several rows are
 * wired to each other: the plotter drives the paper list, plot-to-file hides or shows the copy
 * count, and the scale value changes its own label. Buttons call MyCommands plotting commands, one
 * of them first passing the current implied selection through a static field. BlockToPlot holds
 * one plot entry, and only part of it is stored as JSON.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using EVVEFEN;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace EVVEFEN
{
    /// <summary>
    /// Interaction logic for D2PMain.xaml
    /// </summary>
    public partial class D2PMain : UserControl
    {
        public Dictionary<string, Control> OutputPros = [];
        public DarkCombobox OverWrite = new DarkCombobox();
        public DarkCombobox PlotConfigName = new DarkCombobox();
        public DarkCombobox CanonMediaName = new DarkCombobox();
        public DarkCombobox PlotSytle = new DarkCombobox();
        public DarkCombobox ScaleFactor = new DarkCombobox();
        public DarkCombobox PlotCentered = new DarkCombobox();
        public TextBoxWithGetDist NumberPlot = new TextBoxWithGetDist();
        public DarkCombobox SortMode = new DarkCombobox();
        public TextBoxWithGetDist LastBlock = new TextBoxWithGetDist();
        public TextBoxWithGetDist LastLayer = new TextBoxWithGetDist();
        /// <summary>
        /// Raised and cleared around the body of LoadPlotTypes.
        /// </summary>
        public bool Freeze = false;
        /// <summary>
        /// True when the stored Language value is "VNI", which is also the default when nothing is
        /// stored. It relies on the static kpath, which is initialized before any instance field.
        /// </summary>
        public bool vie = Regs.Get(kpath, "Language", "VNI") == "VNI";
        static public string kpath = Defs.kpathIn;
        public List<string> PlotCenteredList = ["None", "Yes", "No"];
        public D2PMain()
        {
            InitializeComponent();

        }
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                DarkCombobox PlotToFile;
                Label lastlb;

                var Plotters = PlottingExtensions.GetPlotters();


                // Default plotter: the first name matching "dwg to pdf", else the first matching
                // "pdf", else the last plotter in the list.
                PlotConfigName = Palettes.AddProperty<DarkCombobox>(grPageSetup, kpath, "PlotConfigName", Plotters.FirstOrDefault(x => x.Any("dwg to pdf")) ?? Plotters.FirstOrDefault(x => x.Any("pdf")) ?? Plotters.LastOrDefault(),
                                                                      "Chọn máy in", "Printer/Plotter", false, false, [.. Plotters]);

                PlotConfigName.kpath = kpath;
                // The handler reads the CanonMediaName field when it fires, not when it is
                // attached. Until the assignment further down, it would act on the placeholder
                // control created by the field initializer.
                PlotConfigName.TB.TextChanged += (s1, e1) =>
                {

                    // Captured before ItemsSource is replaced so the earlier paper choice can be
                    // restored if the new plotter offers it.
                    var t1 = CanonMediaName.Value;
                    // An empty plotter value leaves the paper list unchanged.
                    if (PlotConfigName.Value != "")
                    {
                        var a = PlottingExtensions.GetMedianames(PlotConfigName.Value);
                        var pprname = PlottingExtensions.GetProperA3Paper(PlotConfigName.Value, a);
                        // If the plotter reports no media names, the old list and selection stay.
                        if (a.Any())
                        {
                            CanonMediaName.CBList.ItemsSource = a.Values;
                            // Order of preference: keep the previous paper, then the one
                            // GetProperA3Paper picked, then the first entry.
                            if (a.Values.Contains(t1)) CanonMediaName.CBList.Text = t1;
                            else if (a.Values.Contains(pprname)) CanonMediaName.CBList.Text = pprname;
                            else CanonMediaName.CBList.SelectedIndex = 0;
                        }

                    }
                };
                // Initial paper list and default paper for the plotter chosen above, computed once
                // at load.
                var a1 = PlottingExtensions.GetMedianames(PlotConfigName.Value);
                var pp1 = PlottingExtensions.GetProperA3Paper(PlotConfigName.Value, a1);

                CanonMediaName = Palettes.AddProperty<DarkCombobox>(grPageSetup, kpath, "CanonMediaName", pp1, "Chọn khổ giấy", "Paper size", false, false, a1.ToArray());
                CanonMediaName.lbTitle.Cursor = Cursors.Hand;

                // Clicking the title refreshes the list for the plotter currently selected.
                CanonMediaName.lbTitle.MouseLeftButtonUp += (s1, e1) => CanonMediaName.CBList.ItemsSource = PlottingExtensions.GetMedianames(PlotConfigName.Value);

                // Written on every load, so the Overwrite setting always starts as true.
                Regs.Set(kpath, "Overwrite", true);

                var PlotStyleFileNames = PlottingExtensions.GetPlotstyles().Select(x => Path.GetFileName(x)).ToList();

                // Default style: the first file matching "mono", then "acad", then the first file,
                // else "None".
                var onestyle = PlotStyleFileNames.FirstOrDefault(x => x.Any("mono")) ?? PlotStyleFileNames.FirstOrDefault(x => x.Any("acad")) ?? PlotStyleFileNames.FirstOrDefault() ?? "None";

                var oldstyle = Regs.Get(kpath, "PlotStyle", onestyle);
                // A stored style that no longer exists among the files is replaced by the default
                // before the row reads it.
                if (!PlotStyleFileNames.Any(x => x.Eq(oldstyle))) Regs.Set(kpath, "PlotStyle", onestyle);

                // "None" goes first so that no style can be chosen, without a duplicate if a file
                // has that name.
                if (!PlotStyleFileNames.Contains("None")) PlotStyleFileNames.Insert(0, "None");
                PlotSytle = Palettes.AddProperty<DarkCombobox>(grPageSetup, kpath, "PlotStyle", onestyle, "Chọn nét in", "Plot Style", false, false, [.. PlotStyleFileNames.ToArray()]);
                PlotSytle.lbTitle.Cursor = Cursors.Hand;

                PlotSytle.lbTitle.MouseLeftButtonUp += (s1, e1) => PlotSytle.CBList.ItemsSource = PlottingExtensions.GetPlotstyles().Select(x => Path.GetFileName(x)).ToList();

                var ScaleFactorList = new List<string>() { "None", "Fit to paper", "1.0", "1.41", "2.0", "5.0", "10.0", "20.0" };
                var histlist = Regs.GetStrings(Defs.kpathIn + "\\HistoryScaleFactor");
                // History entries are appended after the built-in scales, skipping duplicates. For
                // example, a history of "1.41" and "50" adds only "50".
                foreach (var item in histlist) if (!ScaleFactorList.Contains(item)) ScaleFactorList.Add(item);
                ScaleFactor = Palettes.AddProperty<DarkCombobox>(grPageSetup, kpath, "Plotscale", "Fit to paper", "Scale 1/", "Scale", false, true, [.. ScaleFactorList]);
                ScaleFactor.HistoryPath = Defs.kpathIn + "\\HistoryScaleFactor";

                // Captured into a local right after the scale row is added, so later AddProperty
                // calls do not change which label the handler below edits.
                lastlb = Palettes.LastLabel;

                ScaleFactor.TB.TextChanged += (s1, e1) => lastlb.Content = ScaleFactor.Value.ToDouble() > 0.00001 ? "Scale 1/" : "Scaling";

                PlotCentered = Palettes.AddProperty<DarkCombobox>(grPageSetup, kpath, "PlotCentered", "Yes", "Bản in chính giữa", "PlotCentered", false, false, PlotCenteredList.ToArray());
                PlotToFile = Palettes.AddProperty<DarkCombobox>(grPageSetup, kpath, "PlotToFile", false, "In thành file", "Plot to file", false, true, "Auto", "Yes", "No");
                // Refers to the NumberPlot field, which is replaced just below. Exceptions are
                // swallowed so a change before that point cannot break loading.
                PlotToFile.TB.TextChanged += (s1, e1) => { try { Palettes.ShowThisRow(NumberPlot, !PlotToFile.TB.Text.IsTrue()); } catch { } };

                NumberPlot = Palettes.AddProperty<TextBoxWithGetDist>(grPageSetup, kpath, "NumberPlot", 1, "Số lượng bản in", "", false, true);
                // Set explicitly because the handler only runs when the text changes.
                Palettes.ShowThisRow(NumberPlot, !PlotToFile.TB.Text.IsTrue());

                var t = Palettes.AddYesNoProperty(grPageSetup, kpath, "PlotRegion", false, "Xác nhận khu vực");

                LastBlock = Palettes.AddProperty<TextBoxWithGetDist>(grFrames, kpath, "LastBlock", "", "Chọn khung là Block");
                LastBlock.ShowBDist(PickType.MultipleBlockName, "...", "Select block's name", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");

                LastLayer = Palettes.AddProperty<TextBoxWithGetDist>(grFrames, kpath, "LastLayer", "", "Chọn khung theo Layer");
                LastLayer.ShowBDist(PickType.MultipleLayername, "...", "Layer khung tên phải chưa được sử dụng trong bản vẽ", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");

                SortMode = Palettes.AddProperty<DarkCombobox>(grFrames, kpath, "SortMode", Defs.SortPlotOrderName.FirstOrDefault().Value, "Chọn thứ tự in", "", false, false, [.. Defs.SortPlotOrderName.Values]);

                LoadPlotTypes(true, true);


                Selection.lbShortCut.Cursor = Cursors.Hand;
                Selection.lbShortCut.MouseLeftButtonDown += (s1, e1) => Files.Start("http://cadtools.example");

                D2PPT.Click += (s1, e1) => MyCommands.PDFPT();
                D2PPB.Click += (s1, e1) =>
                {
                    try
                    {
                        // Stores the pre-selection in a static field for the command to read, then
                        // re-applies it as the implied selection. Any failure here is ignored, so
                        // the command still runs.
                        MyCommands.D2PPBids = lorlaVik.AutoCad.EDs.ED().SelectImplied();
                        var br = 0;
                        if (MyCommands.D2PPBids != null && MyCommands.D2PPBids.Status == PromptStatus.OK)
                        {
                            br = MyCommands.D2PPBids.Value.Count;
                            MyCommands.D2PPBids.Value.GetObjectIds().SetImpiled();
                            lorlaVik.AutoCad.EDs.Princ("MyCommands.D2PPBids 0=" + br.ToString());

                        }
                    }
                    catch { }

                    // From release year 2018 on, the work goes through an asynchronously run
                    // command. Older versions call PDFPB directly.
                    if (Defs.GetAcadYear >= 2018) cmdUtils.RunCmdAsync(this, "_.sxCadPB");

                    else MyCommands.PDFPB();
                };

                cmdUtils.AssignCMDAsync(gbMain, "", "");
                lorlaVik.WPFs.WPFExtensions.AssignExpander(gbMain, kpath, grPageSetup);
            }
            catch { }
        }
        private void GetBlockName_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Keeps prompting until GetBlock returns "", which happens on cancel or any non-OK
            // pick. Names are joined with "|" and duplicates are skipped. For example, with "A"
            // already set, picking B gives "A|B", and picking A again leaves it unchanged.
            for (string item = GetBlock(); item != ""; item = GetBlock())
            {
                if (!LastBlock.Value.Split("|").Contains(item)) LastBlock.Value += LastBlock.Value == "" ? item : "|" + item;
            }
        }
        #region Load Layout

        /// <summary>
        /// Only BlockReference objects and classes derived from it are accepted. The vie flag
        /// selects the prompt language.
        /// </summary>
        public static string GetBlock(bool vie = false)
        {
            var ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;

            var peo = new PromptEntityOptions(vie ? "\nLựa chọn đối tượng" : "\nSelect an entity:");
            peo.SetRejectMessage(vie ? "Chỉ sử dụng block" : "Using Block only");
            peo.AddAllowedClass(typeof(BlockReference), true);
            var per = ed.GetEntity(peo);
            if (per.Status == PromptStatus.OK) return GetRealName(per.ObjectId);
            return "";
        }
        /// <summary>
        /// Returns "" for a null id or for an object that is not a BlockReference. The read-only
        /// transaction is committed after the name is read.
        /// </summary>
        public static string GetRealName(ObjectId id)
        {
            var re = "";
            if (id != ObjectId.Null)
            {
                using (var tr = id.Database.TransactionManager.StartTransaction())
                {
                    var br = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                    if (br != null)
                    {
                        re = br.RealName();
                    }
                    tr.Commit();
                }
            }
            return re;
        }

        public void LoadPlotTypes(bool layout = true, bool file = true)
        {
            Freeze = true;

            Freeze = false;
        }

        /// <summary>
        /// Returns an empty list when nothing is stored or deserialization throws, and prints the
        /// exception. A stored JSON literal null makes Newtonsoft return null.
        /// </summary>
        private List<BlockToPlot> LoadSaveFileList()
        {
            var re = new List<BlockToPlot>();
            var s = Regs.Get(kpath, "SaveFileList", "");
            if (s != "")
            {

                try
                {
                    re = JsonConvert.DeserializeObject<List<BlockToPlot>>(s);

                }
                catch (System.Exception ee) { lorlaVik.AutoCad.EDs.Princ("ee=" + ee); }
            }
            return re;
        }
        public void Load_Save_Files(StackPanel goals)
        {
        }


        #endregion
        #region Misc
        private void ResetOrder(StackPanel goals, Label lbType, Label lbType1)
        {
        }

        private void BRemove_Click(object sender, RoutedEventArgs e)
        {
        }

        private void LoadLayouts(FindWhat fw, StackPanel goals)
        {
        }

        private void bClear_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Numbers entries 1-based in list order, changing the objects in place, and returns them
        /// in a new list. For example, three blocks get TabOrder 1, 2 and 3.
        /// </summary>
        private List<BlockToPlot> ReIndex(List<BlockToPlot> blocks)
        {
            var re = new List<BlockToPlot>();
            foreach (var x in blocks)
            {
                x.TabOrder = blocks.IndexOf(x) + 1;
                re.Add(x);
            }

            return re;
        }

        private List<BlockToPlot> LoadFileFromList(List<string> PlotTypes)
        {
            return new List<BlockToPlot>();
        }
        private void bOpenFiles_Click(object sender, RoutedEventArgs e)
        {
        }

        private void bAddOpenFiles_Click(object sender, RoutedEventArgs e)
        {

        }

        private void LbShortCut2SaveFileSetting_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
        }

        private void LbShortCut1OpenFileSetting_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // The false and true arguments separate the settings shortcut from the files shortcut
            // below.
            IO.bOpenFile_Click(this, false);
        }

        private void LbShortCut2SaveFiles_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
        }

        private void LbShortCut1OpenFiles_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            IO.bOpenFile_Click(this, true);
        }


        #endregion

        private void Viewbox_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            Files.Start("https://www.youtube.com/playlist?list=PLAYLIST_ID");
        }
    }
    /// <summary>
    /// One plot entry. Only FilePath, PlotLayout, PlotModel, TabOrder, View and LayoutName are
    /// serialized; every other member is runtime state marked JsonIgnore.
    /// </summary>
    public class BlockToPlot
    {
        public string FilePath { get; set; }
        public bool PlotLayout { get; set; }
        public bool PlotModel { get; set; }
        [JsonIgnore]
        public int PlotOrder { get; set; }
        [JsonIgnore]
        public double RowCenterY { get; set; }
        [JsonIgnore]
        public double ColumnCenterX { get; set; }
        [JsonIgnore]
        public Extents3d Extents3d { get; set; }
        [JsonIgnore]
        public bool Compare { get; set; }
        public int TabOrder { get; set; }

        [JsonIgnore]
        public int IndexInAll { get; set; }
        [JsonIgnore]
        public FindWhat FindWhat = FindWhat.None;
        /// <summary>
        /// Returns the position of the first entry with the same LayoutName. Otherwise it returns
        /// 1000 plus TabOrder, so unmatched entries sort after matched ones in a list shorter than
        /// 1000. For example, an unmatched entry with TabOrder 3 gives 1003.
        /// </summary>
        public int ViewIndex(List<BlockToPlot> compare)
        {
            var ab = compare.FirstOrDefault(x => x.LayoutName == this.LayoutName);
            return ab != null ? compare.IndexOf(ab) : 1000 + this.TabOrder;
        }
        [JsonIgnore]
        public int CountLayout { get; set; }
        [JsonIgnore]
        public int CountFile { get; set; }
        [JsonIgnore]
        public int CountAll { get; set; }
        [JsonIgnore]
        public bool LayoutExists { get; set; }
        [JsonIgnore]
        public bool FileExists { get; set; }
        public ObjectId View { get; set; }
        [JsonIgnore]
        public string ViewName { get; set; }
        [JsonIgnore]
        public ObjectId Layout { get; set; }
        public string LayoutName { get; set; }

        /// <summary>
        /// Both flags are ignored by JSON, so every deserialized entry also starts with them set to
        /// true.
        /// </summary>
        public BlockToPlot() { LayoutExists = true; FileExists = true; }
    }
}
