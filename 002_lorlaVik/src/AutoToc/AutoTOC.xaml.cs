/*
 * Builds the palette panel that configures and runs table-of-contents generation for title-block
 * drawings, and keeps its list of TOC section definitions in step with the shared state in
 * MyCommands. On load, UserControl_Loaded creates the setting rows, a fixed header row (T1Defines)
 * and the section rows. The sections live in MyCommands.CurrentWDS, which can come from the
 * registry, a .toc JSON file or a built-in sample resource. Every change to that list rebuilds the
 * rows through LoadDefines and then calls MyCommands.UpdateIfYouCan so the drawing side can
 * refresh. The click handlers pick entities, blocks and regions in the editor and write the
 * results into the same shared state.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace AutoToc;

/// <summary>
/// AutoTOC
/// </summary>
public partial class AutoTOC : System.Windows.Controls.UserControl
{
    private static readonly string kpath = Defs.kpath;
    private static readonly bool vie = Defs.Vie();
    /// <summary>
    /// Set only by Specify_Cinemodelocation_MouseLeftButtonUp; CinemodeRegion should only be read
    /// while this flag is true.
    /// </summary>
    public static bool HasCinemodeLocation = false;
    public static Extents3d CinemodeRegion = new();
    /// <summary>
    /// The section whose type button last opened the "WindowMenu" context menu, so the menu's
    /// handlers know which section to act on.
    /// </summary>
    public static WDRegion CurrentWD = null;
    public DarkCombobox SortMode = new();
    public TextBoxWithGetDist TextHeight = new();
    public DarkCombobox TextLayer = new();
    public DarkCombobox TextStyle = new();
    public TextBoxWithGetDist LastBlock = new();
    public TextBoxWithGetDist LastLayer = new();
    /// <summary>
    /// Placeholder only; UserControl_Loaded replaces it with the header row before it is shown.
    /// </summary>
    public DefineItem T1Defines = new(new BlockToPlot());

    public AutoTOC()
    {
        InitializeComponent();
    }

    public Autodesk.AutoCAD.Windows.Data.DataItemCollection Layers => Application.UIBindings.Collections.Layers;

    public Autodesk.AutoCAD.Windows.Data.DataItemCollection TextStyles => Application.UIBindings.Collections.TextStyles;

    /// <summary>
    /// Builds every setting row at load time. The rows are added with kpath and a property name, so
    /// each value is keyed per setting. After that it creates the header row, loads the section
    /// rows and wires the define-group buttons.
    /// </summary>
    private void UserControl_Loaded(object sender, System.Windows.RoutedEventArgs e)
    {
        //DARK FRAME
        DarkCombobox RealTable = Palettes.AddYesNoProperty(grSettings, kpath, "RealTable", false, "Bảng dạng Table");
        DarkCombobox UseField = Palettes.AddYesNoProperty(grSettings, kpath, "UseField", false, "Sử dụng field");
        DarkCombobox MultipleSelect = Palettes.AddYesNoProperty(grSettings, kpath, "MultipleSelect", false, "Chọn nhiều mẫu");
        DarkCombobox PlotRegion = Palettes.AddYesNoProperty(grSettings, kpath, "PlotRegion", false, "Xác nhận khu vực");

        // The default height is "2.5". Minval and Maxval then bound what the box accepts, from
        // 0.00001 up to 1E+10.
        TextHeight = Palettes.AddProperty<TextBoxWithGetDist>(grTextSettings, kpath, nameof(TextHeight), @"2.5", "Chiều cao Text");
        TextHeight.ShowBDist(PickType.None, "...", "", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
        TextHeight.Minval = 0.00001;
        TextHeight.Maxval = 1E+10;
        // Copies the height from an existing text entity, including nested ones, into the box.
        // Format "0.###" keeps at most three decimals: 3.14159 becomes "3.142" and 2.5 stays
        // "2.5".
        TextHeight.BTN.MouseLeftButtonUp += (s1, e1) =>
        {
            ObjectId id = ObjectId.Null;
            string nestedPath = "";
            List<Type> allowed = new() { typeof(MText), typeof(DBText), typeof(AttributeReference) };
            PromptStatus status = Vars.GetNestedEntity(ref id, allowed, "", ref nestedPath, "\nSpecify entity", "", true, null);
            if ((status == PromptStatus.OK) && (id != ObjectId.Null))
            {
                var entityCloned = DBObjectCollectionExtensions.Clone(id) as Entity;
                if (entityCloned is MText m)
                    TextHeight.Value = m.TextHeight.ToString("0.###");
                else if (entityCloned is DBText t)
                    TextHeight.Value = t.Height.ToString("0.###");
                else
                    TextHeight.Value = DBObjectCollectionExtensions.Height(entityCloned).ToString("0.###");
            }
        };

        TextLayer = Palettes.AddProperty<DarkCombobox>(grTextSettings, kpath, nameof(TextLayer), @"MIVELIA.GKBD.TextLayer", "Chọn layer Text");
        TextLayer.ShowBDist(PickType.Layername, "", "");

        TextStyle = Palettes.AddProperty<DarkCombobox>(grTextSettings, kpath, nameof(TextStyle), @"MIVELIA.GKBD.TextStyle", "Chọn Text style");
        TextStyle.ShowBDist(PickType.None, "...", "");
        // Copies the style name from a picked DBText or MText. A picked AttributeReference matches
        // neither type test, so the box is left unchanged.
        TextStyle.BTN.MouseLeftButtonUp += (s1, e1) =>
        {
            ObjectId id = ObjectId.Null;
            string nestedPath = "";
            List<Type> allowed = new() { typeof(MText), typeof(DBText), typeof(AttributeReference) };
            PromptStatus status = Vars.GetNestedEntity(ref id, allowed, "", ref nestedPath, "\nSpecify entity", "", true, null);
            if ((status == PromptStatus.OK) && (id != ObjectId.Null))
            {
                var entityCloned = DBObjectCollectionExtensions.Clone(id) as Entity;
                if (entityCloned is DBText t)
                    TextStyle.Value = t.TextStyleName;

                if (entityCloned is MText m)
                    TextStyle.Value = m.TextStyleName;
            }
        };

        //GET SAVED PATH
        LastBlock = Palettes.AddProperty<TextBoxWithGetDist>(grFrames, kpath, nameof(LastBlock), "", "Tên block khung tên");
        LastBlock.ShowBDist(PickType.None, "➕", "Select block's name", "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*");
        LastBlock.BTN.Foreground = System.Windows.Media.Brushes.Lime;
        LastBlock.BTN.MouseLeftButtonUp += (s1, e1) => MyCommands.InitCurrentBLSthenMarkup(true);
        Palettes.LastLabel.Foreground = System.Windows.Media.Brushes.Lime;

        // Defaults to the first entry of Defs.SortPlotOrderName. Changing it re-sorts the counted
        // blocks through SortMode_TextChanged.
        SortMode = Palettes.AddProperty<DarkCombobox>(grFrames, kpath, nameof(SortMode), Defs.SortPlotOrderName.FirstOrDefault().Value, "Chọn kiểu sắp xếp", "", false, false, Defs.SortPlotOrderName.Values.ToArray());
        SortMode.TB.TextChanged += SortMode_TextChanged;
        var bSafe = Palettes.AddButton(grFrames, "Đặt lại số hiệu bản vẽ", "Đặt lại số hiệu bản vẽ", "bResetNumber", "Thay đổi 🔢", false);
        bSafe.Click += delegate { DatLaiSoHieuExts.SetOrders(null, true); };

        Grid gridLine = Palettes.AddGrid(grDefine, "GRExtraDefine");

        // The key is built by concatenating a bool, so it becomes "TocTableCaptionTrue" or
        // "TocTableCaptionFalse". This keeps one caption per language.
        var caption = Regs.Get<string>(kpath, "TocTableCaption" + vie, vie ? "DANH MỤC BẢN VẼ" : "TABLE OF CONTENTS", RegTFType.YesNo);
        if (string.IsNullOrEmpty(caption)) caption = vie ? "DANH MỤC BẢN VẼ" : "TABLE OF CONTENTS";
        // TabOrder -1 and a null Layout mark this as the caption row, which sits apart from the
        // numbered sections.
        T1Defines = new DefineItem(new() { Layout = ObjectId.Null, LayoutName = caption, TabOrder = -1 });

        T1Defines.Legend.TextChanged += (s1, e1) =>
        {
            // Clearing the legend stores the language default rather than an empty caption.
            Regs.Set(kpath, "TocTableCaption" + vie, T1Defines.Legend.Text.ToString() != "" ? T1Defines.Legend.Text.ToString() : vie ? "DANH MỤC BẢN VẼ" : "TABLE OF CONTENTS", RegTFType.YesNo);
        };
        T1Defines.AllLayouts = AllDefines;
        T1Defines.FindLand.Content = @"🗙";
        T1Defines.FindLand.Foreground = System.Windows.Media.Brushes.Red;
        LoadDefines();
        gridLine.Children.Add(T1Defines);
        gridLine.Height = 25;

        cmdUtils.AssignCMDAsync(gbMain);
        lorlaVik.WPFs.WPFExtensions.AssignExpander(gbMain, kpath, 1, grSettings, grTextSettings, grFrames);

        grDefine.lbBTN1.MouseLeftButtonUp += OpenSaveDefinesfile_MouseLeftButtonUp;
        grDefine.lbBTN2.MouseLeftButtonUp += SaveDefinesfile_MouseLeftButtonUp;
        grDefine.lbShortCut.Cursor = System.Windows.Input.Cursors.Hand;
        grDefine.lbShortCut.MouseLeftButtonUp += RefreshNew_MouseLeftButtonUp;
        this.DataContext = this;
    }

    /// <summary>
    /// Sets the flag to false before prompting, so a cancelled or degenerate pick also drops any
    /// earlier region. A rectangle whose width or height falls outside 0.001..1E+15 is rejected.
    /// </summary>
    private void Specify_Cinemodelocation_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
        HasCinemodeLocation = false;
        Extents3d extents = Gets.GetRectangle(Curs.Editor, "\nSpecify a location: ", "\nSecond corner");
        if (!cmdAssignRegions.HasValue(extents, 0.001, 1E+15)) return;
        CinemodeRegion = extents;
        HasCinemodeLocation = true;
        MyCommands.UpdateIfYouCan();
    }

    /// <summary>
    /// With no block name yet, this falls back to the full first-time block setup. Otherwise it
    /// appends a newly picked name if it is not already in the list: for example, "A|B" plus "C"
    /// gives "A|B|C". The blocks are then recounted in every layout.
    /// </summary>
    private void AddMoreBlockName_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
        if (string.IsNullOrEmpty(LastBlock.Value))
        {
            MyCommands.InitCurrentBLSthenMarkup(true);
        }
        else
        {
            var newb = Gets.GetBlock(Defs.Vie());
            if (!string.IsNullOrEmpty(newb))
            {
                List<string> bs = LastBlock.Value.Split("|").ToList();
                if ((bs.Count > 0) && (!bs.Any(x => x.Eq(newb))))
                {
                    bs.Add(newb);
                    LastBlock.Value = string.Join("|", bs);
                    MyCommands.CurrentBLS = CountingThePlotExtents.CountAllTheBlock(FindWhat.BlockInLayout, SelectObject.All);
                    MyCommands.UpdateIfYouCan();
                }
            }
        }
    }

    /// <summary>
    /// Re-sorts only when there are at least two counted entries and a sort mode is chosen. It
    /// orders by plot order first, then brings main-key entries to the front.
    /// </summary>
    private void SortMode_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
    {
        if ((MyCommands.CurrentBLS != null) && (MyCommands.CurrentBLS.Count >= 2) &&
            (SortMode.Value != null) && (SortMode.Value != ""))
        {
            MyCommands.CurrentBLS = SortPlotOrders.SortPlotOrder(MyCommands.CurrentBLS, "", true);
            MyCommands.CurrentBLS = CalculateTOCs.SortByMainkeyFirst(MyCommands.CurrentBLS);
            MyCommands.UpdateIfYouCan();
        }
    }

    /// <summary>
    /// Acts only when no section rows exist. If no block name is set, it offers to count the
    /// blocks. It stops if the name is still empty, and otherwise seeds the sections from the
    /// built-in sample resource.
    /// </summary>
    public void RefreshNew_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
        if (AllDefines.Children.Count == 0)
        {
            if (LastBlock.Value == "")
            {
                MyCommands.CurrentBLS = new();
                if (MSG.Show("Vui lòng chọn [Tên Block] trước khi thực hiện!", Defs.Caption, MessageBoxButton.YesNoCancel, MessageBoxImage.None) == MessageBoxResult.Yes)
                {
                    if (MyCommands.CurrentBLS == null) MyCommands.CurrentBLS = new();
                    if (MyCommands.CurrentBLS.Count == 0) MyCommands.CurrentBLS = CountingThePlotExtents.CountAllTheBlock(FindWhat.BlockInLayout, SelectObject.All);
                    if (MyCommands.CurrentBLS.Count == 0) return;
                }
            }

            if (LastBlock.Value == "") return;

            MyCommands.CurrentWDS = EVVEFEN.Properties.Resources.VNISampleDefines.ToObject<WDSave>();

            LoadDefines();
        }
    }

    private void SaveDefinesfile_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
        // Nothing is written when there are no sections, so an empty file is never saved.
        if ((MyCommands.CurrentWDS == null) || (MyCommands.CurrentWDS.WDS == null) || (MyCommands.CurrentWDS.WDS.Count == 0)) { return; }

        string filename = Files.GetSavePath(Defs.kpath, "SaveDefinePath", "", @"D:\sxcad.toc", "Toc defines file (*.toc)|*.toc");
        if (filename == null || filename == "") { return; }

        // A file that is locked is reported and left untouched. Otherwise the existing file is
        // deleted and rewritten with the sections as JSON.
        if (File.Exists(filename) && Files.IsFileLocked(filename))
        {
            MSG.Show("Tệp tin đang được mở. Vui lòng chọn tệp tin khác! \n + " + filename, Defs.Caption);
        }
        else
        {
            if (File.Exists(filename)) File.Delete(filename);
            File.WriteAllText(filename, MyCommands.CurrentWDS.ToJson());
        }
    }

    /// <summary>
    /// A block name is required first, because the loaded sections are saved to the registry under
    /// that name. The user is asked to pick one when it is missing.
    /// </summary>
    private void OpenSaveDefinesfile_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
        if (LastBlock.Value == "")
        {
            if (MSG.Show("Vui lòng chọn [Tên Block] trước khi thực hiện!", Defs.Caption, MessageBoxButton.YesNoCancel, MessageBoxImage.None) != MessageBoxResult.Yes) return;
            LastBlock.Value = Gets.GetBlock(Defs.Vie());
        }
        if (LastBlock.Value == "") return;

        var filename = Files.OpenFile(Defs.kpath, "SaveDefinePath", "", @"D:\sxcad.toc", "Toc defines file (*.toc)|*.toc");

        if ((filename == null) || (filename == "") || !File.Exists(filename)) return;

        if (Files.IsFileLocked(filename))
        {
            MSG.Show("Tệp tin đang được mở. Vui lòng chọn tệp tin khác! \n + " + filename, Defs.Caption);
        }
        else
        {
            MyCommands.CurrentWDS = File.ReadAllText(filename).ToObject<WDSave>();
            LoadDefines();
        }
    }

    public void LoadLayouts(FindWhat fw, StackPanel goals)
    {
    }

    /// <summary>
    /// Rebuilds every section row from MyCommands.CurrentWDS. If there are no sections yet, it
    /// first tries the registry copy stored under the current block name, then an empty set. It
    /// ends with GKAT_Save(false) each time.
    /// </summary>
    public void LoadDefines()
    {
        var goals = AllDefines;
        if (MyCommands.CurrentWDS == null) MyCommands.CurrentWDS = MyCommands._AutoTOC.LastBlock.Value != "" ? WDSave.GetFromRegistry(MyCommands._AutoTOC.LastBlock.Value) : new();
        if (MyCommands.CurrentWDS == null) MyCommands.CurrentWDS = new();
        if (MyCommands.CurrentWDS.WDS == null) MyCommands.CurrentWDS.WDS = new();

        if (MyCommands.CurrentWDS.WDS.Count > 0)
        {
            goals.Children.Clear();
            grDefine.lbShortCut.Content = @"🆕";
            // ADD TO finallis
            List<DefineItem> finallis = new();
            foreach (WDRegion wd in MyCommands.CurrentWDS.WDS)
            {
                // A section with no alignment defaults to "A".
                if ((wd.Alignment == null) || (wd.Alignment == "")) wd.Alignment = "A";
                // TabOrder is numbered from 1 by list position, so the first section gets 1, while
                // the header row keeps -1.
                DefineItem s3 = new(new() { TabOrder = (1 + MyCommands.CurrentWDS.WDS.IndexOf(wd)), LayoutName = wd.Name, Alignment = wd.Alignment, WDRegion = wd, IsMain = wd.IsMain });

                finallis.Add(s3);
                s3.bUp.Click += (s1, e1) => ChangeOrder(s3, -1, goals, T1Defines);
                s3.bDown.Click += (s1, e1) => ChangeOrder(s3, 1, goals, T1Defines);
                s3.bType.Foreground = System.Windows.Media.Brushes.Magenta;
                s3.ReDrawbType();

                // The handlers close over this section's own wd, so each row removes or edits its
                // own entry. Before a main section is removed, a list with more than one entry is
                // re-sorted by plot order.
                s3.FindLand.Click += (s1, e1) =>
                {
                    if (MSG.Show($"Bạn có muốn Loại bỏ Danh mục [{wd.Name}{(wd.IsMain ? "(🗝)" : "")}] hay không?", Defs.Caption, MessageBoxButton.YesNoCancel, MessageBoxImage.None) == MessageBoxResult.Yes)
                    {
                        if (wd.IsMain && (MyCommands.CurrentBLS != null) && (MyCommands.CurrentBLS.Count > 1))
                        {
                            MyCommands.CurrentBLS = SortPlotOrders.SortPlotOrder(MyCommands.CurrentBLS, "", true);
                        }
                        MyCommands.CurrentWDS.WDS.Remove(wd);
                        LoadDefines();
                        MyCommands.UpdateIfYouCan();
                    }
                };
                s3.bType.Click += (s1, e1) =>
                {
                    // Opens the shared context menu under the clicked button. If the resource
                    // lookup or cast throws, it falls back to MyCommands.ReDefine for this
                    // section.
                    try
                    {
                        var bt = this.FindResource("WindowMenu") as ContextMenu;
                        bt.PlacementTarget = s1 as UIElement;
                        bt.IsOpen = true;
                        CurrentWD = wd;
                    }
                    catch (Exception)
                    {
                        MyCommands.ReDefine(wd, "");
                    }
                };
                goals.Children.Add(s3);
            }
            // For example, three sections in English read "(Total: 3 defines)" and one reads
            // "(Total: 1 define)". The Vietnamese form has no plural suffix.
            grDefine.lbShortCut.Content = (vie ? "(Tổng: " : "(Total: ") + MyCommands.CurrentWDS.WDS.Count + (vie ? " mục" : " define") + (vie ? "" : MyCommands.CurrentWDS.WDS.Count > 1 ? "s" : "") + ")";
        }
        else
        {
            goals.Children.Clear();
            grDefine.lbShortCut.Content = "🆕";
        }
        MyCommands.GKAT_Save(false);
    }

    /// <summary>
    /// Moves a row one step and clamps it to the list ends. With three rows, moving the last one
    /// down gives i = 3, clamped to 2, so it stays last. The section list is then rebuilt from the
    /// panel order so the order persists. It is saved to the registry when a block name is set.
    /// </summary>
    private void ChangeOrder(DefineItem s3, int v, StackPanel AllLayouts, DefineItem T1Layouts)
    {
        int i = AllLayouts.Children.IndexOf(s3) + v;
        if (i < 0) i = 0;
        if (i > AllLayouts.Children.Count - 1) i = AllLayouts.Children.Count - 1;
        AllLayouts.Children.Remove(s3);
        AllLayouts.Children.Insert(i, s3);

        // Rem is applied to the header row's type and legend texts with the 🔺 and 🔻 markers.
        T1Layouts.Type.Content = T1Layouts.Type.Content.ToString().Rem("🔺", "🔻");
        T1Layouts.Legend.Text = T1Layouts.Legend.Text.ToString().Rem("🔺", "🔻");

        if (MyCommands.CurrentWDS == null) MyCommands.CurrentWDS = new();
        MyCommands.CurrentWDS.WDS = AllLayouts.Children.OfType<DefineItem>().Select(x => x.PT.WDRegion).ToList();

        if ((MyCommands.CurrentWDS != null) && (LastBlock.Value != null) && (LastBlock.Value != ""))
            MyCommands.CurrentWDS.SaveRegistry(LastBlock.Value);

        MyCommands.UpdateIfYouCan();
    }

    /// <summary>
    /// Clears the counted blocks before the regen, so they are collected again from scratch.
    /// </summary>
    private void cb_Regencmd_Click(object sender, System.Windows.RoutedEventArgs e)
    {
        MyCommands.CurrentBLS = new();
        Curs.Editor.Regen();
    }

    /// <summary>
    /// An empty list is seeded from the built-in sample. Otherwise a section named by position is
    /// appended: with two existing sections, the new one is "Mục 3".
    /// </summary>
    private void Add_DanhMuc_Click(object sender, System.Windows.RoutedEventArgs e)
    {
        if (MyCommands.CurrentWDS == null) MyCommands.CurrentWDS = new();
        if (MyCommands.CurrentWDS.WDS == null) MyCommands.CurrentWDS.WDS = new();

        if (MyCommands.CurrentWDS.WDS.Count == 0)
        {
            MyCommands.CurrentWDS = EVVEFEN.Properties.Resources.VNISampleDefines.ToObject<WDSave>();
            LoadDefines();
        }
        else
        {
            WDRegion wd = new() { Name = "Mục " + (1 + MyCommands.CurrentWDS.WDS.Count), Alignment = "A" };
            MyCommands.CurrentWDS.WDS.Add(wd);
            LoadDefines();
        }

        MyCommands.UpdateIfYouCan();
    }

    private void GKATDR_Click(object sender, System.Windows.RoutedEventArgs e)
    {
        // The command runs from a palette button rather than the command line, so the document is
        // locked around the drawing changes.
        using (Curs.Document.LockDocument())
        {
            lorlaVik.AutoCad.Debug.MarkupItem.ClearMarkup();
            MyCommands.GKATDR();
        }
    }

    private void GKMARKUP_Click(object sender, System.Windows.RoutedEventArgs e)
    {
        using (Curs.Document.LockDocument())
        {
            MyCommands.cmd_AT_Markup();
        }
    }

    private void Viewbox_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
        Files.Start("http://toc-help.example");
    }
}
